' Parses whitespace-separated text lines into field/value pairs, and models one label design
' element that renders itself as a SQL INSERT into the Element table. FieldValueType splits a line
' into a leading field name and everything after it as the value. ConversionElement keeps an
' element's geometry, font, colour, barcode, stripe and bitmap settings in public fields with
' defaults, and a few properties normalize input when set. InsertStatement reads those fields,
' fills some zero fields from others, and writes column and value lists in matching order. It adds
' a Bitmap column bound to a @Picture parameter only when the bitmap file exists.
Imports System.Text
Imports System.Globalization

''' <summary>
''' Splits one line at its first run of whitespace. For example, "Top   120  mm" gives Field "Top"
''' and Value "120 mm". DataType is always left empty by this constructor.
''' </summary>
Public Class FieldValueType
    Public Field, Value, DataType As String

    Public Sub New(ByVal data As String)
        Dim words() As String
        Dim i As Integer

        Field = ""
        Value = ""
        DataType = ""

        ' Empty input keeps all three fields as empty strings.
        If data.Length = 0 Then
            Exit Sub
        Else
            data = Trim(data)
        End If

        ' Each pass halves runs of spaces and turns tabs into spaces, so repeated passes shrink
        ' ordinary whitespace runs to single spaces before the split.
        i = 1
        Do While i <= 20
            data = Replace(data, "  ", " ")
            data = Replace(data, vbTab, " ")
            i = i + 1
        Loop

        data = Trim(data)
        ' Only the first space becomes a tab, so the split gives at most two parts and any later
        ' spaces stay inside Value.
        data = Replace(data, " ", vbTab, 1, 1)

        words = Split(data, vbTab)

        ' A single word with no inner whitespace gives one part, so Field and Value stay empty.
        If words.Count <> 2 Then Exit Sub

        Me.Field = words(0)
        Me.Value = words(1)

    End Sub

End Class

''' <summary>
''' Holds every column value for one Element row. Fields keep their defaults until set, and
''' InsertStatement turns them into SQL text.
''' </summary>
Public Class ConversionElement
    Public DesignID As Integer = 0
    Public PaletteID As Integer = 15
    Public ColorTypeID As Integer = 0
    Public ElementType As String = "unknown"
    Public Top As Integer = 0
    Public Left As Integer = 0
    Public Width As Integer = 0
    Public Height As Integer = 0
    Public Rounding As Integer = 0
    Public TextAlignment As Integer = 0
    Public TextFlags As Integer = 0
    Public TextWidth As Integer = 0
    Private _fontName As String = "Arial"
    Public FontHeight As Integer = 0
    Public FontWeight As Integer = 500
    Public FontItalic As Boolean = False
    Public ext1, ext2, ext3, ext4 As Integer
    Public DictType As Integer = 0
    Public FontUnderline As Boolean = False
    Public FontWidth As Integer = 0
    ''' <summary>
    ''' ZOrder and ComboRowFlag are strings initialised from 0, so they start as "0".
    ''' InsertStatement passes them through NumericLiteral, so they must hold text that parses as a
    ''' number.
    ''' </summary>
    Public ZOrder As String = 0
    Public Rotation As Integer = 0
    Public DataFieldNo As Integer = 0
    Public DataOffset As Integer = 0
    Public DataLength As Integer = 0
    Public ColorFieldNo As Integer = -1
    Public ColorOffset As Integer = -1
    Public ColorLength As Integer = -1
    Public ConstantData As String = ""
    Public TextColorR As Integer = 0
    Public TextColorG As Integer = 0
    Public TextColorB As Integer = 0
    Public Highlighted As Boolean = False
    Public ComboRowFlag As String = 0
    Public BorderWidth As Integer = 0
    Public BarCodeType As Integer = 0
    Public BackGroundFlags As Integer = 0
    Public BackGroundRed As Integer = 255
    Public BackGroundGreen As Integer = 255
    Public BackGroundBlue As Integer = 255
    Public BorderExtend As Integer = 0
    Public BorderFlag As Integer = 0
    Public BorderSide As Integer = 0
    Private _comment As String = ""
    Public NarrowBarWidth, WideBarWidth As Integer
    Public CodedRectFlags As Integer
    Public StripeBorder As Integer
    Public StripeHeight, StripeLength As Integer
    Public StripeRed As Integer = 255
    Public StripeGreen As Integer = 255
    Public StripeBlue As Integer = 255
    Public StripeFlag As Integer
    Public Angle As Integer
    Private _bitmapPath As String = ""
    Public Sub New(ByVal designId As Integer)
        Me.DesignID = designId
    End Sub
    ''' <summary>
    ''' The getter returns the stored name as is, so the default "Arial" keeps its capital until a
    ''' value is assigned. InsertStatement lowercases it anyway.
    ''' </summary>
    Public Property FontName() As String
        Get
            If _fontName Is Nothing Then
                Return "arial"
            Else
                Return _fontName
            End If
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic an empty string also equals Nothing, so both "" and Nothing fall
            ' back to "arial". The stored name is then lowercased, trimmed and stripped of the
            ' bold variants.
            If Value = Nothing Then Value = "arial"
            _fontName = Value.ToLower.Trim
            _fontName = Replace(_fontName, "arial narrow bold", "arial narrow")
            _fontName = Replace(_fontName, "arial bold", "arial")
            _fontName = Replace(_fontName, "arrial narrow", "arial narrow")
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return _comment
        End Get
        Set(ByVal Value As String)
            ' The setter stores the value with each single quote already doubled, so the getter
            ' returns SQL-ready text. InsertStatement appends it without escaping it again.
            _comment = Replace(Value, "'", "''")
        End Set
    End Property

    Public Property BitmapPath() As String
        Get
            Return _bitmapPath
        End Get
        Set(ByVal Value As String)
            ' Either keyword is matched case-insensitively and maps to one fixed bitmap path. Any
            ' other value is stored unchanged.
            If Value.ToLower = "logo" Or Value.ToLower = "tqlabel.bmp" Then
                _bitmapPath = "c:\meltelio\tqlabel.bmp"
            Else
                _bitmapPath = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the statement by concatenation, so each value position must match its column
    ''' position. The getter also writes back into DataLength and Width, and later reads see those
    ''' filled values.
    ''' </summary>
    Public ReadOnly Property InsertStatement() As String
        Get
            Dim str As New StringBuilder

            str.Append("INSERT INTO [Element] (")

            str.Append("[DesignID],")
            str.Append("[PaletteID],")
            str.Append("[ColorTypeID],")
            str.Append("[ElementType],")
            str.Append("[DictionaryType],")
            str.Append("[Top],")
            str.Append("[Left],")
            str.Append("[Width],")
            str.Append("[Height],")
            str.Append("[Rounding],")
            str.Append("[TextAlignment],")
            str.Append("[TextFlags],")
            str.Append("[TextWidth],")
            str.Append("[FontName],")
            str.Append("[FontHeight],")
            str.Append("[FontWeight],")
            str.Append("[FontItalic],")
            str.Append("[FontUnderline],")
            str.Append("[FontWidth],")
            str.Append("[ZOrder],")
            str.Append("[Rotation],")
            str.Append("[DataFieldNo],")
            str.Append("[DataOffset],")
            str.Append("[DataLength],")
            str.Append("[ColorFieldNo],")
            str.Append("[ColorOffset],")
            str.Append("[ColorLength],")
            str.Append("[ConstantData],")
            str.Append("[TextColorR],")
            str.Append("[TextColorG],")
            str.Append("[TextColorB],")
            str.Append("[Angle],")
            str.Append("[Highlighted],")
            str.Append("[ComboRowFlag],")
            str.Append("[BorderWidth],")
            str.Append("[BarCodeType],")
            str.Append("[BackGroundFlags],")
            str.Append("[BackGroundRed],")
            str.Append("[BackGroundGreen],")
            str.Append("[BackGroundBlue],")
            str.Append("[BorderExtend],")
            str.Append("[BorderSide],")
            str.Append("[Comment],")
            str.Append("[NarrowBarWidth],")
            str.Append("[WideBarWidth],")
            str.Append("[BorderFlag],")
            str.Append("[ExtendSide1],")
            str.Append("[ExtendSide2],")
            str.Append("[ExtendSide3],")
            str.Append("[ExtendSide4],")
            str.Append("[StripeFlag],")
            str.Append("[StripeHeight],")
            str.Append("[StripeLength],")
            str.Append("[StripeRed],")
            str.Append("[StripeGreen],")
            str.Append("[StripeBlue],")
            str.Append("[StripeBorder],")

            ' The Bitmap column is listed only when the file exists. The check before the value
            ' list must give the same answer so the column and value counts agree.
            If IO.File.Exists(Me.BitmapPath) Then
                str.Append("[CodedRectFlags],")
                str.Append("[Bitmap]")
            Else
                str.Append("[CodedRectFlags]")
            End If

            str.Append(") VALUES (")

            str.Append(Me.DesignID).Append(",")
            str.Append(Me.PaletteID).Append(",")
            str.Append(Me.ColorTypeID).Append(",")
            str.Append("'" & Replace(Me.ElementType, "'", "''")).Append("',")
            str.Append(Me.DictType).Append(",")

            ' A zero DataLength takes the constant text's length, and a zero Width takes
            ' TextWidth. For example, ConstantData "ABCDE" with DataLength 0 gives 5.
            If Me.DataLength = 0 Then Me.DataLength = Me.ConstantData.Length
            If Me.Width = 0 Then Me.Width = Me.TextWidth

            Select Case Me.ElementType.ToLower
                Case "text"
                    str.Append(Me.Top).Append(",")
                    str.Append(Me.Left).Append(",")
                    ' For text, Width acts as a per-character width. DataLength 5 with Width 12
                    ' writes a width of 60.
                    str.Append(Me.DataLength * Me.Width).Append(",")
                    str.Append(Me.Height).Append(",")
                Case "barcode"
                    str.Append(Me.Top).Append(",")
                    str.Append(Me.Left).Append(",")
                    ' Each character is sized as five narrow bars plus four wide bars. Narrow 2
                    ' and wide 5 give 30 per character, so 6 characters write 180.
                    str.Append(Me.DataLength * ((Me.NarrowBarWidth * 5) + (Me.WideBarWidth * 4))).Append(",")
                    str.Append(Me.Height).Append(",")
                Case "bitmap"
                    str.Append(Me.Top).Append(",")
                    str.Append(Me.Left).Append(",")
                    ' Bitmaps write zero width and height whatever the fields hold.
                    str.Append(0).Append(",")
                    str.Append(0).Append(",")
                Case Else
                    ' Other shapes read Width and Height as right and bottom coordinates. Top 10,
                    ' Left 20, Width 120 and Height 60 give width 100 and height 50. When Width is
                    ' below Left, the edges swap: Width is written as the left and Left - Width as
                    ' the width. A Height below Top gives a negative height.
                    str.Append(Me.Top).Append(",")
                    If (Me.Width - Me.Left) < 0 Then
                        str.Append(Me.Width).Append(",")
                        str.Append(Me.Left - Me.Width).Append(",")
                    Else
                        str.Append(Me.Left).Append(",")
                        str.Append(Me.Width - Me.Left).Append(",")
                    End If
                    str.Append(Me.Height - Me.Top).Append(",")
            End Select

            str.Append(Me.Rounding).Append(",")
            str.Append(Me.TextAlignment).Append(",")
            str.Append(Me.TextFlags).Append(",")
            ' The TextWidth column receives Width, which may itself have just been copied from
            ' TextWidth.
            str.Append(Me.Width).Append(",")

            str.Append("'" & Replace(Me.FontName.ToLower, "'", "''")).Append("',")
            str.Append(Me.FontHeight).Append(",")
            str.Append(Me.FontWeight).Append(",")
            ' CInt of a Boolean gives -1 for True and 0 for False, so these flag columns hold -1
            ' or 0.
            str.Append(CInt(Me.FontItalic)).Append(",")
            str.Append(CInt(Me.FontUnderline)).Append(",")
            str.Append(Me.FontWidth).Append(",")
            ' Goes through NumericLiteral so the number is written with a period as the decimal
            ' separator whatever the current culture is.
            str.Append(NumericLiteral(Me.ZOrder)).Append(",")
            str.Append(Me.Rotation).Append(",")
            str.Append(Me.DataFieldNo).Append(",")
            str.Append(Me.DataOffset).Append(",")
            str.Append(Me.DataLength).Append(",")
            str.Append(Me.ColorFieldNo).Append(",")
            str.Append(Me.ColorOffset).Append(",")
            str.Append(Me.ColorLength).Append(",")
            str.Append("'" & Replace(Me.ConstantData, "'", "''")).Append("',")
            str.Append(Me.TextColorR).Append(",")
            str.Append(Me.TextColorG).Append(",")
            str.Append(Me.TextColorB).Append(",")
            str.Append(Me.Angle).Append(",")
            str.Append(CInt(Me.Highlighted)).Append(",")
            str.Append(NumericLiteral(Me.ComboRowFlag)).Append(",")
            str.Append(Me.BorderWidth).Append(",")
            str.Append(Me.BarCodeType).Append(",")
            str.Append(Me.BackGroundFlags).Append(",")
            str.Append(Me.BackGroundRed).Append(",")
            str.Append(Me.BackGroundGreen).Append(",")
            str.Append(Me.BackGroundBlue).Append(",")
            str.Append(Me.BorderExtend).Append(",")
            str.Append(Me.BorderSide).Append(",")
            ' Not escaped here because the Comment setter has already doubled the quotes.
            str.Append("'" & Me.Comment).Append("',")
            str.Append(Me.NarrowBarWidth).Append(",")
            str.Append(Me.WideBarWidth).Append(",")
            str.Append(Me.BorderFlag).Append(",")
            ' ext1 to ext4 fill the ExtendSide1 to ExtendSide4 columns in that order.
            str.Append(Me.ext1).Append(",")
            str.Append(Me.ext2).Append(",")
            str.Append(Me.ext3).Append(",")
            str.Append(Me.ext4).Append(",")
            str.Append(Me.StripeFlag).Append(",")
            str.Append(Me.StripeHeight).Append(",")
            str.Append(Me.StripeLength).Append(",")
            str.Append(Me.StripeRed).Append(",")
            str.Append(Me.StripeGreen).Append(",")
            str.Append(Me.StripeBlue).Append(",")
            str.Append(Me.StripeBorder).Append(",")

            If IO.File.Exists(Me.BitmapPath) Then
                str.Append(Me.CodedRectFlags).Append(",")
                ' @Picture is a named parameter, so the command that runs this statement must
                ' supply the image data under that name.
                str.Append("@Picture")
            Else
                str.Append(Me.CodedRectFlags)
            End If

            str.Append(")")

            Return str.ToString
        End Get
    End Property

    ''' <summary>
    ''' Parses with the invariant culture and re-emits the number in canonical form. " 1.50 " gives
    ''' "1.5", and "1e2" gives "100". Text that is not a number throws a FormatException, so the
    ''' whole statement fails instead of containing invalid SQL.
    ''' </summary>
    Private Shared Function NumericLiteral(ByVal value As String) As String
        Dim number As Double = Double.Parse(Trim(value), NumberStyles.Float, CultureInfo.InvariantCulture)
        Return number.ToString(CultureInfo.InvariantCulture)
    End Function
End Class
