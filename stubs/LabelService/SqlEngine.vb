' Stand-in for the label service's SQL Server database, not the real server: the SQL the TQ7 import sends.
Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>An error the SQL listener answers with its number, as SQL Server would.</summary>
Public Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer

    Public Sub New(ByVal number As Integer, ByVal message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

''' <summary>What one statement gives back: its rows, if it selects, and the rows it touched.</summary>
Public Class SqlResult
    Public Table As DataTable
    Public Count As Integer
End Class

''' <summary>
''' Runs the statements of the TQ7 import on the shared DataSet: INSERT, UPDATE, DELETE and SELECT
''' with WHERE column = value [AND ...], where a value is a literal, a parameter or a scalar
''' subquery; SELECT @@IDENTITY; and EXEC SetupDesign. Anything else is an error.
''' </summary>
Public Class SqlSession
    Private Shared ReadOnly TokenPattern As New Regex("\[[^\]]*\]|'(?:[^']|'')*'|@@?\w+|-?\d+(?:\.\d+)?|\w+|\S")
    Private _identity As Object = DBNull.Value
    Private _tokens As List(Of String)
    Private _position As Integer
    Private _parameters As Dictionary(Of String, Object)

    Public Function Execute(ByVal sql As String, ByVal parameters As Dictionary(Of String, Object)) As List(Of SqlResult)
        _tokens = (From m As Match In TokenPattern.Matches(sql) Select m.Value).ToList
        _position = 0
        _parameters = New Dictionary(Of String, Object)(parameters, StringComparer.OrdinalIgnoreCase)
        Dim results As New List(Of SqlResult)
        SyncLock Data
            Try
                Do While _position < _tokens.Count
                    If Not Accept(";") Then results.Add(Statement())
                Loop
            Finally
                ' Changes made before an error are saved too, including rows an UPDATE changed
                ' before it failed on a later one. SQL Server undoes a failing statement as a
                ' whole.
                If Data.HasChanges Then Save()
            End Try
        End SyncLock
        Return results
    End Function

    Private Function Statement() As SqlResult
        Dim keyword As String = NextToken().ToUpper
        Select Case keyword
            Case "INSERT"
                Expect("INTO")
                Dim table As DataTable = TableName()
                Expect("(")
                Dim columns As New List(Of String)
                Do
                    columns.Add(Name())
                Loop While Accept(",")
                Expect(")")
                Expect("VALUES")
                Expect("(")
                Dim values As New List(Of Object)
                Do
                    values.Add(Value())
                Loop While Accept(",")
                Expect(")")
                ' Any count mismatch gives error 109 here, whereas SQL Server answers 110 when the
                ' column list is the shorter one.
                If values.Count <> columns.Count Then Throw New SqlError(109, "There are more columns in the INSERT statement than values specified in the VALUES clause.")
                Dim row As DataRow = table.NewRow()
                If table.ExtendedProperties.Contains("Identity") Then
                    _identity = NextID(table)
                    row(table.ExtendedProperties("Identity")) = _identity
                End If
                For i As Integer = 0 To columns.Count - 1
                    ' An identity column listed in the INSERT simply overwrites the numbered value
                    ' here, whereas SQL Server refuses an explicit identity value with error 544
                    ' unless IDENTITY_INSERT is on.
                    SetValue(row, columns(i), values(i))
                Next
                table.Rows.Add(row)
                Return New SqlResult With {.Count = 1}
            Case "UPDATE"
                Dim table As DataTable = TableName()
                Expect("SET")
                Dim assignments As New List(Of KeyValuePair(Of String, Object))
                Do
                    Dim column As String = Name()
                    Expect("=")
                    assignments.Add(New KeyValuePair(Of String, Object)(column, Value()))
                Loop While Accept(",")
                Dim rows As List(Of DataRow) = Where(table)
                For Each row As DataRow In rows
                    For Each assignment In assignments
                        SetValue(row, assignment.Key, assignment.Value)
                    Next
                Next
                Return New SqlResult With {.Count = rows.Count}
            Case "DELETE"
                Expect("FROM")
                Dim rows As List(Of DataRow) = Where(TableName())
                For Each row As DataRow In rows
                    row.Delete()
                Next
                Return New SqlResult With {.Count = rows.Count}
            Case "SELECT"
                Return SelectRows()
            Case "EXEC"
                Dim procedure As String = Name()
                If procedure.ToUpper <> "SETUPDESIGN" Then Throw New SqlError(2812, "Could not find stored procedure '" & procedure & "'.")
                Dim customerID As Object = Value()
                Expect(",")
                Dim designName As Object = Value()
                Dim design As DataRow = AddRow("Design", "CustomerID", customerID, "DesignName", designName)
                _identity = design("DesignID")
                Dim result As New DataTable("SetupDesign")
                result.Columns.Add("DesignID", GetType(Integer))
                result.Rows.Add(_identity)
                Return New SqlResult With {.Table = result, .Count = 1}
        End Select
        Throw New SqlError(156, "Incorrect syntax near the keyword '" & keyword & "'.")
    End Function

    Private Function SelectRows() As SqlResult
        Dim result As New DataTable("Result")
        If Accept("@@IDENTITY") Then
            ' @@IDENTITY comes back as int here, whereas SQL Server returns numeric(38,0), which
            ' SqlClient reads as Decimal.
            result.Columns.Add("", GetType(Integer))
            result.Rows.Add(_identity)
            Return New SqlResult With {.Table = result, .Count = 1}
        End If
        Dim names As New List(Of String)
        If Not Accept("*") Then
            Do
                names.Add(Name())
            Loop While Accept(",")
        End If
        Expect("FROM")
        Dim table As DataTable = TableName()
        Dim columns As List(Of DataColumn) = IIf(names.Count = 0, table.Columns.Cast(Of DataColumn).ToList, names.Select(Function(n) Column(table, n)).ToList)
        For Each c As DataColumn In columns
            result.Columns.Add(c.ColumnName, c.DataType)
        Next
        For Each row As DataRow In Where(table)
            result.Rows.Add(columns.Select(Function(c) row(c)).ToArray)
        Next
        Return New SqlResult With {.Table = result, .Count = result.Rows.Count}
    End Function

    Private Function Where(ByVal table As DataTable) As List(Of DataRow)
        Dim conditions As New List(Of KeyValuePair(Of DataColumn, Object))
        If Accept("WHERE") Then
            Do
                Dim c As DataColumn = Column(table, Name())
                Expect("=")
                conditions.Add(New KeyValuePair(Of DataColumn, Object)(c, Value()))
            Loop While Accept("AND")
        End If
        Return (From row As DataRow In table.Rows Where row.RowState <> DataRowState.Deleted AndAlso conditions.All(Function(condition) Equal(row(condition.Key), condition.Value, condition.Key.DataType))).ToList
    End Function

    Private Shared Function Equal(ByVal stored As Object, ByVal value As Object, ByVal type As Type) As Boolean
        If IsDBNull(stored) OrElse IsDBNull(value) Then Return False
        ' Trailing spaces count in this comparison, whereas SQL Server pads the shorter string
        ' with spaces before an = comparison, so 'a' matches 'a ' there.
        If type Is GetType(String) Then Return String.Equals(stored, CStr(value), StringComparison.OrdinalIgnoreCase)
        Return stored.Equals(ConvertTo(value, type))
    End Function

    Private Function Value() As Object
        Dim token As String = NextToken()
        If token = "(" Then
            Expect("SELECT")
            Dim inner As DataTable = SelectRows().Table
            Expect(")")
            If inner.Rows.Count = 0 Then Return DBNull.Value
            Return inner.Rows(0)(0)
        ElseIf token.StartsWith("'") Then
            Return token.Substring(1, token.Length - 2).Replace("''", "'")
        ElseIf token.StartsWith("@") Then
            If Not _parameters.ContainsKey(token) Then Throw New SqlError(137, "Must declare the scalar variable """ & token & """.")
            Return _parameters(token)
        ElseIf Char.IsDigit(token.Last) Then
            If token.Contains(".") Then Return Double.Parse(token, CultureInfo.InvariantCulture)
            Return Integer.Parse(token, CultureInfo.InvariantCulture)
        End If
        Throw New SqlError(102, "Incorrect syntax near '" & token & "'.")
    End Function

    Private Shared Sub SetValue(ByVal row As DataRow, ByVal name As String, ByVal value As Object)
        Dim c As DataColumn = Column(row.Table, name)
        row(c) = If(IsDBNull(value), DBNull.Value, ConvertTo(value, c.DataType))
    End Sub

    Private Shared Function ConvertTo(ByVal value As Object, ByVal type As Type) As Object
        If type Is GetType(Boolean) AndAlso Not TypeOf value Is Boolean Then Return CDbl(value) <> 0
        If type Is GetType(Byte()) Then Return value
        Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Column(ByVal table As DataTable, ByVal name As String) As DataColumn
        If Not table.Columns.Contains(name) Then Throw New SqlError(207, "Invalid column name '" & name & "'.")
        Return table.Columns(name)
    End Function

    Private Function TableName() As DataTable
        Dim name As String = Me.Name()
        If Not Data.Tables.Contains(name) Then Throw New SqlError(208, "Invalid object name '" & name & "'.")
        Return Data.Tables(name)
    End Function

    Private Function Name() As String
        Dim token As String = NextToken()
        If token.StartsWith("[") Then Return token.Substring(1, token.Length - 2)
        If Not Char.IsLetter(token(0)) AndAlso token(0) <> "_"c Then Throw New SqlError(102, "Incorrect syntax near '" & token & "'.")
        Return token
    End Function

    Private Function NextToken() As String
        If _position >= _tokens.Count Then Throw New SqlError(102, "Incorrect syntax near the end of the statement.")
        _position += 1
        Return _tokens(_position - 1)
    End Function

    Private Function Accept(ByVal token As String) As Boolean
        If _position < _tokens.Count AndAlso String.Equals(_tokens(_position), token, StringComparison.OrdinalIgnoreCase) Then
            _position += 1
            Return True
        End If
        Return False
    End Function

    Private Sub Expect(ByVal token As String)
        If Not Accept(token) Then Throw New SqlError(102, "Incorrect syntax near '" & IIf(_position < _tokens.Count, _tokens(Math.Min(_position, _tokens.Count - 1)), token) & "'.")
    End Sub
End Class
