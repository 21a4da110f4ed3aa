' Turns one layout specification row and one grid row into display text, a background color and a
' stripe count for drawing. Assigning Data runs ComputeColor, which takes text from the cell or
' from constant data and cuts a substring out of it. It then translates month numbers through
' ProcessTextFlags, may match the text against _dictionary, and looks up a _colorMap row with a
' key chosen by the color type. The results sit in _parsedString, _backColor and _stripes and are
' exposed through the public properties. ElementBitMap hands the element itself to
' Drawing.DrawElement and caches the bitmap until the element's data column or row changes, so
' Data should be assigned before the bitmap is requested.
Option Explicit On

Imports MelteLio.ActiveX.Common
Imports System.windows.forms
Imports System.Data

''' <summary>
''' Represents a view element within a layout 
''' Manages and computes text display info
''' </summary>
''' <remarks>The element references a row of the geometric layout
''' table and the data grid row whose values it displays.</remarks>
Public Class element


    ''' <summary>
    ''' One Drawing instance per element; ElementBitMap passes it this element to render a new
    ''' bitmap.
    ''' </summary>
    Private drawing As New Drawing



    ''' <summary>
    ''' Layout row that supplies every setting read below (DataFieldNo, DataOffset, DataLength,
    ''' TextFlags, DictionaryType, color and stripe columns); it stays Nothing if the constructor
    ''' received Nothing.
    ''' </summary>
    Private _Spec As DataRow

    ''' <summary>
    ''' Result of the last DrawElement call, reused until ElementBitMap finds a reason to redraw.
    ''' </summary>
    Private _elementBitMap As System.Drawing.Bitmap
    Private _data As DataGridViewRow
    ''' <summary>
    ''' Set by ComputeColor to All, Month, Year, Number, Direct or Letter, which decides how the
    ''' _colorMap key is built.
    ''' </summary>
    Private _colorType As String
    Private _foreColor As System.Drawing.Color
    ''' <summary>
    ''' Starts White; ComputeColor replaces it with Transparent, White, Black or a color-map color.
    ''' </summary>
    Private _backColor As System.Drawing.Color = Color.White
    Private _font As System.Drawing.Font
    ''' <summary>
    ''' Stripe count from a dictionary match or from the color-map row; reset to 0 at the start of
    ''' each ComputeColor.
    ''' </summary>
    Private _stripes As Integer
    Private _parsedString As String = String.Empty
    Private _colorParsedString As String = String.Empty

    ''' <summary>
    ''' A Nothing row returns before anything is stored, which leaves both Spec and Font as Nothing.
    ''' </summary>
    Public Sub New(ByVal Spec As DataRow)
        If Spec Is Nothing Then Exit Sub
        _Spec = Spec
        _font = BuildFont(_Spec)
    End Sub
    Public ReadOnly Property Spec() As DataRow

        Get
            Return _Spec
        End Get
    End Property


    Public Property Data() As DataGridViewRow
        Get

            Return _data
        End Get
        Set(ByVal value As DataGridViewRow)
            _data = value
            ' Every assignment recomputes text, color and stripes for the new row.
            ComputeColor()
        End Set
    End Property

    ''' <summary>
    ''' Returns a Bitmap object for the element
    ''' If there is no stored bitmap, the changed column is the
    ''' element's data field or the row changed, compute it,
    ''' otherwise return its stored bitmap.
    ''' </summary>
    Default Public ReadOnly Property ElementBitMap(ByVal changedColIndex As Integer, ByVal rowChanged As Boolean) As System.Drawing.Bitmap
        Get

            ' With DataFieldNo 3, an edit in column 3 redraws, while an edit in column 5 with
            ' rowChanged False returns the cached bitmap.
            If _elementBitMap Is Nothing _
            Or changedColIndex = Spec("DataFieldNo") _
            Or rowChanged Then

                _elementBitMap = drawing.DrawElement(Me)

            End If
            Return _elementBitMap


        End Get

    End Property
    ''' <summary>
    ''' Cuts the field down to its month part and, for a known TextFlags code, replaces a month
    ''' number with that language's abbreviation, e.g. "3/2024" keeps "3" and TextFlags 2 turns it
    ''' into "MAR". Only a numeric remainder rewrites _parsedString; otherwise it keeps the value
    ''' ComputeColor gave it.
    ''' </summary>
    Private Sub ProcessTextFlags(ByVal inputstr As String)

        ' make sure TextFlags field is nonzero
        If Spec("TextFlags") = 0 Then Exit Sub

        ' process slash
        If InStr(inputstr, "/") > 0 Then

            ' get the char(s) before the slash
            inputstr = Mid(inputstr, 1, InStr(inputstr, "/") - 1)

        End If

        'Trim Off the Year
        If InStr(inputstr, "-") > 0 Then

            'get the char(s) before the dash
            inputstr = Mid(inputstr, 1, InStr(inputstr, "-") - 1)

        End If

        'Translate the month number per the text flags
        If IsNumeric(inputstr) Then
            ' The codes 2, 18, 34, 50, 66 and 82 each pick one language; any other nonzero code
            ' keeps the trimmed number unchanged.
            Select Case Spec("TextFlags")

                Case 2 'English
                    _parsedString = Choose(CInt(inputstr), "JAN", "FEB", "MAR", "APR", "MAY", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEC")

                Case 18 'French
                    _parsedString = Choose(CInt(inputstr), "JAN", "FÉV", "MAR", "AVR", "MAI", "JUI", "JUL", "AÔU", "SEP", "OCT", "NOV", "DÉC")

                Case 34 'Dutch
                    _parsedString = Choose(CInt(inputstr), "JAN", "FEB", "MAA", "APR", "MEI", "JUN", "JUL", "AUG", "SEP", "OKT", "NOV", "DEC")

                Case 50 'Spanish
                    _parsedString = Choose(CInt(inputstr), "ENE", "FEB", "MAR", "ABR", "MAY", "JUN", "JUL", "AGO", "SEP", "OCT", "NOV", "DIC")

                Case 66 'German
                    _parsedString = Choose(CInt(inputstr), "JAN", "FEB", "MRZ", "APR", "MAI", "JUN", "JUL", "AUG", "SEP", "OCT", "NOV", "DEZ")

                Case 82 'Italian
                    _parsedString = Choose(CInt(inputstr), "GEN", "FEB", "MAR", "APR", "MAG", "GIU", "LUG", "AG", "SET", "OTT", "NOV", "DIC")

                Case Else 'Default
                    _parsedString = inputstr

            End Select

        End If

        ' Choose yields Nothing for an index outside 1–12, such as "13" or "0", so the trimmed
        ' number is kept instead.
        If _parsedString Is Nothing Then _parsedString = inputstr


    End Sub
    ''' <summary>
    ''' Steps: pick the source text, cut it with DataOffset and DataLength, translate months,
    ''' optionally consult _dictionary, then look up a _colorMap row whose colors and stripes become
    ''' the result. When there is no data, no color map, or DataFieldNo lies beyond the row's cells,
    ''' the earlier results stay untouched.
    ''' </summary>
    Private Sub ComputeColor()

        If _data Is Nothing Then Exit Sub

        If _colorMap Is Nothing Then Exit Sub

        ' A row with 4 cells accepts DataFieldNo 0–3; a value of 4 exits here.
        If Spec("DataFieldNo") > _data.Cells.Count - 1 Then Exit Sub

        Dim sourceString As String = ""
        ' Both start as one-element arrays holding Nothing, which later lets the result step tell
        ' "no lookup ran" (one Nothing entry) from "lookup found nothing" (empty array).
        Dim rowArray(0) As DataRow
        Dim matchArray(0) As DataRow
        Dim iYear As Integer

        Dim tempString As String = ""

        _stripes = 0

        ' Non-empty ConstantData replaces the cell value, so the element shows fixed text whatever
        ' the row holds.
        If Spec("ConstantData").length > 0 Then

            sourceString = Spec("ConstantData")

        Else

            Try

                ' Combo cells are read through EditedFormattedValue and other cells are cast to
                ' text cells; any failure in the read leaves an empty source string.
                If _data.Cells(Spec("DataFieldNo")).gettype.ToString = "System.Windows.Forms.DataGridViewComboBoxCell" Then
                    sourceString = CType(_data.Cells(Spec("DataFieldNo")), DataGridViewComboBoxCell).EditedFormattedValue

                Else

                    sourceString = CType(_data.Cells(Spec("DataFieldNo")), DataGridViewTextBoxCell).Value

                End If

                If sourceString Is Nothing Then sourceString = ""


            Catch

                sourceString = ""

            End Try

        End If

        ' An empty source string makes the element transparent, with no text and no stripes.
        If sourceString.Length = 0 Then

            _backColor = Color.Transparent
            _stripes = 0
            _parsedString = ""
            Exit Sub

        End If


        ' Right-justified columns are right-aligned by padding to MaxInputLength, so offsets count
        ' from a fixed width. With width 6, "42" becomes "    42", and offset 4, length 2
        ' gives "42".
        If _data.DataGridView.Columns(Spec("DataFieldNo")).Tag = Design.TypeOfField.RightJustified Then

            sourceString = Microsoft.VisualBasic.Trim(sourceString).PadLeft(_data.DataGridView.Columns(Spec("DataFieldNo")).MaxInputLength, " ")
            'added to correct for blank position overrun

        End If

        'Remove quotes in case they arn't correctly stripped by TabTran
        sourceString = Replace(sourceString, "'", "")

        Select Case Spec("DictionaryType")

            Case 1

                'Exact Line Match

        End Select

        ' trim the input string to use only the parsed characters
        _parsedString = Mid(sourceString, Spec("DataOffset") + 1, Spec("DataLength"))


        ' process them for the TextFlag translation
        ProcessTextFlags(_parsedString)

        'compute the color field 
        If Spec("ColorLength") <> -1 Then _colorParsedString = Mid(_data.Cells(Spec("ColorFieldNo")).value, Spec("ColorOffset") + 1, Spec("ColorLength"))

        ' DictionaryType 1 treats each dictionary MatchString as a case-insensitive prefix of
        ' _parsedString and takes the first match, 2 needs an exact match, and any other value
        ' picks the color type from CodedRectFlags.
        Select Case Spec("DictionaryType")
            Case 1

                ' MatchString "ab" matches the parsed text "ABC12", because it is compared with
                ' the first two characters and both sides are upper-cased.
                For Each SearchStringRow As DataRow In _dictionary.Rows

                    If SearchStringRow("MatchString").ToString.ToUpper = Mid(_parsedString, 1, SearchStringRow("MatchString").ToString.Length).ToUpper Then

                        'Found search string match
                        _dictionaryShift = _parsedString.Length
                        matchArray(0) = SearchStringRow
                        Exit For

                    End If

                Next

                ' A matched row supplies the color index and stripes directly; without a match,
                ' numeric text such as "42" becomes a Direct index itself and anything else falls
                ' back to a Letter lookup.
                If Not (matchArray(0) Is Nothing) Then 'Found a match, use value as a foreground color for the cell

                    sourceString = matchArray(0)("ColorIndex")
                    _colorType = "Direct"
                    _stripes = matchArray(0)("Stripes")

                Else ' Not found, process element per normal then set element

                    'Direct color lookup for numeric data
                    sourceString = _parsedString
                    If Integer.TryParse(_parsedString, Nothing) Then
                        _colorType = "Direct"
                    Else
                        _colorType = "Letter"
                    End If

                End If

            Case 2
                ' The text is cut again here. Without a dictionary shift it starts at DataOffset +
                ' 1 as above; otherwise the shift replaces the +1, so offset 4 with shift 3 starts
                ' at character 7.
                If _dictionaryShift = 0 Then
                    _parsedString = Mid(sourceString, Spec("DataOffset") + 1, Spec("DataLength"))
                Else
                    _parsedString = Mid(sourceString, Spec("DataOffset") + _dictionaryShift, Spec("DataLength"))
                End If

                'Use ParseString as a filter for a search on SearchString field in the dictionary
                matchArray = _dictionary.Select("MatchString='" & _parsedString & "'")

                ' Only the first row returned by the filter is used.
                If matchArray.Length > 0 Then
                    sourceString = matchArray(0)("ColorIndex")
                    _colorType = "Direct"
                    _stripes = matchArray(0)("Stripes")
                Else
                    _colorType = "Letter"
                End If

            ' CodedRectFlags 0–6 map to All, Month, Year, Number, Direct, Letter and Letter;
            ' TextFlags 2 forces Month whatever the flag holds.
            Case Else
                'Process element per normal
                _colorType = Choose(Spec("CodedRectFlags") + 1, "All", "Month", "Year", "Number", "Direct", "Letter", "Letter")
                If Spec("TextFlags") = 2 Then
                    _colorType = "Month"
                End If
                sourceString = _parsedString

        End Select

        If sourceString = "'" Then sourceString = ""

        ' Each branch builds a different _colorMap key from the text; a branch that runs no Select
        ' leaves rowArray with its single Nothing entry.
        Select Case _colorType
            Case "All"
                tempString = Left(sourceString, 1)
                ' Matches on the first character only, with no ColorType filter; apostrophes were
                ' stripped from the source text earlier, before the filter literal is built.
                rowArray = _colorMap.Select("MatchString='" & tempString & "'")

            Case "Direct"
                tempString = sourceString
                If IsNumeric(tempString) Then
                    ' The index is shifted by one, so "5" looks up IndexValue 6 among the Direct
                    ' rows; non-numeric text runs no lookup.
                    rowArray = _colorMap.Select("IndexValue=" & CInt(tempString) + 1 & " AND [ColorType]='" & _colorType & "'")
                End If

            Case "Month"
                sourceString = Replace(sourceString, "/", "")
                sourceString = Replace(sourceString, "-", "")
                tempString = sourceString
                If IsNumeric(tempString) Then
                    ' Month colors start above 107: "3" gives IndexValue 110, and so does "MAR"
                    ' through GetMonth, while an unrecognized name gives 107.
                    rowArray = _colorMap.Select("IndexValue=" & CInt(tempString) + 107)
                Else
                    _parsedString = sourceString.ToUpper
                    rowArray = _colorMap.Select("IndexValue=" & GetMonth(_parsedString) + 107)
                End If

                sourceString = _parsedString

            Case "Year"
                If IsNumeric(sourceString) Then
                    iYear = CInt(sourceString)
                    ' Only the last digit of a numeric year is matched, so "1987" looks up
                    ' MatchString "7" among the Year rows; non-numeric text is matched whole.
                    tempString = Microsoft.VisualBasic.Right(iYear.ToString, 1)
                    rowArray = _colorMap.Select("MatchString='" & tempString & "' AND [ColorType]='" & _colorType & "'")

                Else
                    tempString = sourceString
                    rowArray = _colorMap.Select("MatchString='" & tempString & "' AND [ColorType]='" & _colorType & "'")

                End If

            Case Else
                ' Number, Letter and any unmapped type match the first character of _parsedString;
                ' when no row of that type exists, the Latin rows are tried.
                tempString = Left(_parsedString, 1)
                rowArray = _colorMap.Select("MatchString='" & tempString & "' AND [ColorType]='" & _colorType & "'")

                If rowArray.Length = 0 Then rowArray = _colorMap.Select("MatchString='" & tempString & "' AND [ColorType]='Latin'") 'fall back to the latin column

        End Select

        ' A count of 0 means a lookup ran and found nothing (transparent); a single Nothing entry
        ' means no lookup ran (white, no stripes).
        If rowArray.Count > 0 Then

            If Not rowArray(0) Is Nothing Then

                Select Case _colorType

                    Case Else
                        _backColor = Color.FromArgb(255, rowArray(0)("BackColorR"), rowArray(0)("BackColorG"), rowArray(0)("BackColorB"))
                        ' For a color built with FromArgb, Name is the lowercase ARGB hex, so this
                        ' test catches pure white, which a StripeFlag of -1 turns black.
                        If _backColor.Name = "ffffffff" Then 'white
                            If Spec("StripeFlag") = -1 Then _backColor = Color.Black
                        End If

                        ' Nonzero dictionary stripes win; otherwise the color-map row's count is
                        ' used.
                        If _stripes = 0 Then 'If not assigned by dictionary
                            _stripes = rowArray(0)("Stripes")
                        End If

                End Select

            Else

                _backColor = Color.White
                _stripes = 0

            End If

        Else

            _backColor = Color.Transparent
            _stripes = 0

        End If

    End Sub

    ''' <summary>
    ''' Accepts the abbreviations of every language that ProcessTextFlags writes, in any case.
    ''' Anything else returns 0.
    ''' </summary>
    Private Function GetMonth(ByVal month As String) As Integer

        ' The result, 1–12, feeds the month lookup in ComputeColor, which adds 107 to it.
        Select Case month.ToUpper
            Case "JAN", "ENE", "GEN"
                Return 1
            Case "FEB", "FÉV"
                Return 2
            Case "MAR", "MAA", "MRZ"
                Return 3
            Case "APR", "AVR", "ABR"
                Return 4
            Case "MAY", "MAI", "MEI", "MAG"
                Return 5
            Case "JUN", "JUI", "GIU"
                Return 6
            Case "JUL", "LUG"
                Return 7
            Case "AUG", "AÔU", "AGO", "AG"
                Return 8
            Case "SEP", "SET"
                Return 9
            Case "OCT", "OKT", "OTT"
                Return 10
            Case "NOV"
                Return 11
            Case "DEC", "DÉC", "DIC", "DEZ"
                Return 12
            Case Else
                Return 0
        End Select

    End Function


    Public Property ForeColor() As System.Drawing.Color
        Get
            ' Built on every read from Spec's TextColorR, TextColorG and TextColorB columns at
            ' full opacity.
            Return System.Drawing.Color.FromArgb(255, Spec("TextColorR"), Spec("TextColorG"), Spec("TextColorB"))
        End Get
        Set(ByVal value As System.Drawing.Color)
            _foreColor = value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color

        Get
            If Spec("ElementType") = "text" And _backColor = System.Drawing.Color.White Then
                Return Color.White
            Else
                ' Holds whatever the last ComputeColor left, or White if it never ran.
                Return _backColor
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            _backColor = value
        End Set

    End Property
    Private Sub SetElementColor()


    End Sub
    Public Property Font() As System.Drawing.Font
        Get
            Return _font
        End Get
        Set(ByVal value As System.Drawing.Font)
            _font = value
        End Set
    End Property

    Public Property Stripes() As Integer
        Get
            Return _stripes
        End Get
        Set(ByVal value As Integer)
            _stripes = value
        End Set
    End Property

    Public Property ParsedString() As String
        Get
            ' Non-empty ConstantData takes precedence over the text parsed from the cell.
            If Spec("ConstantData").ToString.Length > 0 Then
                Return Spec("ConstantData")

            Else
                Return _parsedString
            End If
        End Get
        Set(ByVal value As String)
            ' The assigned value is ignored; ComputeColor runs again against the current Data row.
            ComputeColor()
        End Set
    End Property

    Public Property ColorParsedString() As String
        Get
            If Spec("ConstantData").ToString.Length > 0 Then
                Return Spec("ConstantData")
            Else
                ' Text cut from the ColorFieldNo cell using ColorOffset and ColorLength, refreshed
                ' only when ColorLength is not -1; the setter reruns ComputeColor just as
                ' ParsedString's does.
                Return _colorParsedString
            End If
        End Get
        Set(ByVal value As String)
            ComputeColor()
        End Set
    End Property

End Class
