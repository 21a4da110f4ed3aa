' Builds a SQL expression for one source column that reads the column by its field number in
' brackets and reformats it. SQL takes exactly one of three paths: social-number dashes, a date
' CONVERT, or casing followed by padding. Each result then passes through SetParsing, which wraps
' it in SUBSTRING when ParseLength is positive. The properties are plain stores that are read only
' when SQL is evaluated, so they may be set in any order. Column is stored here but never read by
' SQL.
Imports System.Data
''' <summary>
''' A class to hold information on how to transform a TXT, CSV or XLS file into
''' a SQL statement
''' </summary>
Public Class SQLWriter
    Private _parseStartingPoint As Integer
    Private _parseLength As Integer
    Private _fieldNum As Integer
    Private _dataColumn As DataColumn
    Private _casing As CasingEnum
    ''' <summary>
    ''' When true, SQL splits the field into three, two and four characters joined by dashes and
    ''' ignores the date, casing and padding settings.
    ''' </summary>
    Private _social As Boolean
    ''' <summary>
    ''' An empty string means no date conversion. It starts as "" so the Length check in SQL works
    ''' on a new instance.
    ''' </summary>
    Private _dateFormat As String = ""
    Private _padding As Padding
    Private _paddingChar As Char
    Private _paddingLength As Integer

    Public Property FieldNum() As Integer
        Get
            Return _fieldNum
        End Get
        Set(ByVal value As Integer)
            _fieldNum = value
        End Set
    End Property

    Public Property ParseStartingPoint() As Integer
        Get
            Return _parseStartingPoint
        End Get
        Set(ByVal value As Integer)
            _parseStartingPoint = value
        End Set
    End Property

    Public Property ParseLength() As Integer
        Get
            Return _parseLength
        End Get
        Set(ByVal value As Integer)
            _parseLength = value
        End Set
    End Property

    Public Property Column() As DataColumn
        Get
            Return _dataColumn
        End Get
        Set(ByVal value As DataColumn)
            _dataColumn = value
        End Set
    End Property

    Public Property Casing() As CasingEnum
        Get
            Return _casing
        End Get
        Set(ByVal value As CasingEnum)
            _casing = value
        End Set
    End Property

    Public Property Social() As Boolean
        Get
            Return _social
        End Get
        Set(ByVal value As Boolean)
            _social = value
        End Set
    End Property

    Public Property DateFormat() As String
        Get
            Return _dateFormat
        End Get
        Set(ByVal value As String)
            _dateFormat = value
        End Set
    End Property

    Public Property Padding() As Padding
        Get
            Return _padding
        End Get
        Set(ByVal value As Padding)
            _padding = value
        End Set
    End Property

    Public Property PaddingChar() As Char
        Get
            Return _paddingChar
        End Get
        Set(ByVal value As Char)
            _paddingChar = value
        End Set
    End Property

    Public Property PaddingLength() As Integer
        Get
            Return _paddingLength
        End Get
        Set(ByVal value As Integer)
            _paddingLength = value
        End Set
    End Property

    Public ReadOnly Property SQL() As String
        Get
            ' With FieldNum 3 this is "[3]", and every path below wraps that text further.
            Dim sqlText As String = "[" & _fieldNum.ToString & "]"
            If _social Then
                ' With FieldNum 3 a nine-character value 123456789 comes out as 123-45-6789.
                sqlText = String.Format("SUBSTRING({0}, 1, 3) + '-' + SUBSTRING({0}, 4, 2) + '-' + SUBSTRING({0}, 6,4)", sqlText)
                Return SetParsing(sqlText)
            ElseIf _dateFormat.Length > 0 Then
                ' Matching ignores case, and the slash and dash forms map to the same SQL Server
                ' CONVERT style. Each two-digit-year style is its four-digit style minus 100. A
                ' format that matches nothing leaves the bare column reference.
                Select Case _dateFormat.ToLower
                    Case "mm/dd/yyyy", "mm-dd-yyyy"
                        sqlText = String.Format("CONVERT(datetime,{0}, 101)", sqlText)
                    Case "dd/mm/yyyy", "dd-mm-yyyy"
                        sqlText = String.Format("CONVERT(datetime,{0}, 103)", sqlText)
                    Case "yyyy/mm/dd", "yyyy-mm-dd"
                        sqlText = String.Format("CONVERT(datetime,{0}, 111)", sqlText)
                    Case "mm/dd/yy", "mm-dd-yy"
                        sqlText = String.Format("CONVERT(datetime,{0}, 1)", sqlText)
                    Case "dd/mm/yy", "dd-mm-yy"
                        sqlText = String.Format("CONVERT(datetime,{0}, 3)", sqlText)
                    Case "yy/mm/dd", "yy-mm-dd"
                        sqlText = String.Format("CONVERT(datetime,{0}, 11)", sqlText)
                End Select
                Return SetParsing(sqlText)
            End If
            ' Casing is applied before padding, so the padding wraps the cased value.
            Select Case _casing
                Case CasingEnum.Lower
                    sqlText = String.Format("LOWER({0})", sqlText)
                Case CasingEnum.Upper
                    sqlText = String.Format("UPPER({0})", sqlText)
            End Select
            Select Case _padding
                Case Padding.Left
                    ' Prepends PaddingLength copies of PaddingChar to the field and keeps the
                    ' rightmost PaddingLength characters.
                    sqlText = String.Format("REPLICATE('{0}',{1})+", _paddingChar, _paddingLength) & sqlText
                    ' Left padding with '0' and length 5 on [2] gives
                    ' RIGHT(REPLICATE('0',5)+[2],5). So "42" becomes "00042", and a longer value
                    ' is cut to its rightmost 5 characters.
                    sqlText = String.Format("RIGHT({0},{1})", sqlText, _paddingLength)
                Case Padding.Right
                    ' Appends the copies and keeps the leftmost PaddingLength characters.
                    sqlText = String.Format(sqlText & "+REPLICATE('{0}',{1})", _paddingChar, _paddingLength)
                    ' Right padding with a space and length 4 on [2] gives LEFT([2]+REPLICATE('
                    ' ',4),4), which turns "ab" into "ab  ".
                    sqlText = String.Format("LEFT({0},{1})", sqlText, _paddingLength)
            End Select
            Return SetParsing(sqlText)
        End Get
    End Property
    ''' <summary>
    ''' Uses ParseStartingPoint as the SQL 1-based start. A length of zero or less returns the
    ''' expression unchanged, so parsing is off by default. For example, start 2 and length 3 give
    ''' SUBSTRING(expr,2,3), applied after any date, casing or padding step.
    ''' </summary>
    Private Function SetParsing(ByVal sql As String) As String
        If _parseLength > 0 Then
            Return String.Format("SUBSTRING({0},{1},{2})", sql, _parseStartingPoint, _parseLength)
        End If
        Return sql
    End Function
End Class
