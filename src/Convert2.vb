' Imports legacy label design files from one folder into SQL Server tables, either one design at a
' time or as a multi-label set. Convert takes the design name from the file name and gets or
' creates its Design row. It then clears rows left by an earlier import and reads the .def, .col,
' .fld, .dat and .dct files that share that name, writing rows and local data files keyed by the
' design ID. ConvertMul reads a .mul list, creates a Mul row, runs a fresh Convert2 for selected
' label entries and links each resulting design to the set. The helpers share state through the
' instance fields set at the start of Convert, so they only work after those fields are set and in
' Convert's order. Each database step opens the shared connection, runs its command and closes it,
' so one step must close it before the next opens it.
Imports System.IO
Imports System.Data.SqlClient

Public Class Convert2
    ''' <summary>
    ''' The connection string comes from the ConnectionString app setting, or from a built-in string
    ''' when that setting is absent. Every method shares this single connection.
    ''' </summary>
    Private _cn As New SqlClient.SqlConnection(If(System.Configuration.ConfigurationManager.AppSettings("ConnectionString"), "Data Source=203.0.113.10;Initial Catalog=MelteLio;User ID=<db-user>;Password=<db-password>;"))
    ''' <summary>
    ''' Source folder. Convert stores it with a trailing backslash so helpers can append "name.ext"
    ''' directly; ConvertMul stores it without one and adds the separator itself.
    ''' </summary>
    Private _path As String
    ''' <summary>
    ''' Set once per Convert call and read by every helper. The design name has .def and .mul
    ''' removed and is the stem of every companion file the helpers open.
    ''' </summary>
    Private _convertDesignID As Integer
    Private _convertDesignName As String
    Private _convertCustomerID As Integer

    ''' <summary>
    ''' Creates one Mul row for the customer, then converts the label designs named on the file's
    ''' ".labelpos=" lines and links them to that row. A design that converts to 0 is skipped.
    ''' </summary>
    Sub ConvertMul(ByVal customerID As Integer, ByVal filepath As String)
        _path = System.IO.Path.GetDirectoryName(filepath)
        Dim mulLines() As String = System.IO.File.ReadAllLines(filepath)

        Dim cmd As SqlCommand = New SqlClient.SqlCommand
        ' The batch inserts the row and selects @@IDENTITY, the last identity value made on this
        ' connection, so ExecuteScalar returns the new Mul ID.
        cmd.CommandText = "INSERT INTO Mul (CustomerID) VALUES (@CustomerID);SELECT @@IDENTITY;"
        cmd.Parameters.AddWithValue("@CustomerID", customerID)
        cmd.Connection = _cn
        _cn.Open()
        Dim mulID As Integer = cmd.ExecuteScalar
        _cn.Close()

        For Each mulLine As String In mulLines
            ' The length test guards Substring(0, 10), which would throw on a shorter line. The
            ' prefix match ignores case.
            If mulLine.Length > 10 Then
                If mulLine.Substring(0, 10).ToLower = ".labelpos=" Then
                    ' Declared without an initializer inside the loop, lpcount keeps its value
                    ' from one iteration to the next in VB, so it counts ".labelpos=" lines across
                    ' the whole file. With six such lines, only the first and fifth are converted.
                    Dim lpcount As Integer
                    lpcount = lpcount + 1
                    If lpcount = 1 Or lpcount = 5 Then
                        Dim lineParts() As String = mulLine.Split(",")
                        ' The fifth comma-separated field holds a design path, but only its file
                        ' name is kept and looked up in the .mul file's folder. For example,
                        ' "...,D:\old\Box.def" becomes "<folder>\Box.def".
                        Dim designFileName As String = Path.GetFileName(lineParts(4))

                        ' A separate instance converts each design, so that conversion's _path and
                        ' design fields do not overwrite the _path this method still uses for
                        ' later lines.
                        Dim designConverter As New Convert2
                        Dim cid As Integer = designConverter.Convert(customerID, _path & "\" & designFileName)
                        ' A design missing from the folder is not converted and joins no set.
                        If cid = 0 Then Continue For

                        ' Only the first label entry gets the fixed default stock, both in the
                        ' Design row and in a setting keyed "Stock" plus the design ID.
                        If lpcount = 1 Then
                            Dim cmdStock As SqlCommand = New SqlClient.SqlCommand
                            cmdStock.CommandText = "UPDATE Design SET DefaultStock='6380-00-CLCOM' WHERE DesignID=@DesignID"
                            cmdStock.Parameters.AddWithValue("@DesignID", cid)
                            cmdStock.Connection = _cn
                            _cn.Open()
                            cmdStock.ExecuteNonQuery()
                            _cn.Close()

                            WriteSetting("Stock" & cid.ToString, "6380-00-CLCOM")

                        End If


                        ' Both the first and the fifth converted entries are linked to the set
                        ' through MulLabel.
                        Dim cmdMulLabel As SqlCommand = New SqlClient.SqlCommand
                        cmdMulLabel.CommandText = "INSERT INTO MulLabel ([MulID], [DesignID]) VALUES (@MulID, @DesignID)"
                        cmdMulLabel.Parameters.AddWithValue("@MulID", mulID)
                        cmdMulLabel.Parameters.AddWithValue("@DesignID", cid)
                        cmdMulLabel.Connection = _cn
                        _cn.Open()
                        cmdMulLabel.ExecuteNonQuery()
                        _cn.Close()

                        ' The fifth entry is also flagged as a child design of the set.
                        If lpcount = 5 Then
                            Dim cmdMulChild As SqlCommand = New SqlClient.SqlCommand
                            cmdMulChild.CommandText = "UPDATE Design SET IsMulChild=1 WHERE DesignID=@DesignID"
                            cmdMulChild.Parameters.AddWithValue("@DesignID", cid)
                            cmdMulChild.Connection = _cn
                            _cn.Open()
                            cmdMulChild.ExecuteNonQuery()
                            _cn.Close()
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Converts one design and returns its DesignID, or 0 when the file is missing or no name is
    ''' left after the extensions are stripped. The .def and .fld files are opened without an
    ''' existence check, so a design without them raises an exception partway through.
    ''' </summary>
    Function Convert(ByVal customerID As Integer, ByVal filePath As String) As Integer
        If Not File.Exists(filePath) Then Return 0

        ' Text comparison strips the extensions case-insensitively and wherever they occur in the
        ' name, so "Box.DEF" gives "Box".
        _convertDesignName = Replace(System.IO.Path.GetFileName(filePath), ".def", "", , , CompareMethod.Text)
        _convertDesignName = Replace(_convertDesignName, ".mul", "", , , CompareMethod.Text)
        ' A file named only ".def" leaves an empty name, and the method returns 0 before touching
        ' the database.
        If _convertDesignName.Length = 0 Then Return 0
        _path = Path.GetDirectoryName(filePath) & "\"
        _convertCustomerID = customerID

        ' The ID must come first because every later step keys rows and files on it. CleanUpData
        ' must run before the imports so that a re-import does not add to the old rows.
        _convertDesignID = GetNewDesignID()
        CleanUpData()
        ProcessDefinitionFile()
        ImportColors()
        ConvertFieldFile()
        CollectSampleData()
        ProcessDatFile()
        ConvertDictionary()
        ' The preview runs last because it opens the design from the rows the earlier steps wrote.
        CreateSampleLabelBitmap()

        Return _convertDesignID
    End Function

    ''' <summary>
    ''' Overwrites the default TAB color map row by row with the colors in the design's .col file,
    ''' saves the result as a per-design XML file and reloads it as the current map.
    ''' </summary>
    Public Sub ImportColors()
        If Not File.Exists(_path & _convertDesignName & ".col") Then Return
        ' Row order matters: the Nth accepted .col line overwrites row N-1 of this table.
        Dim colorMap As DataTable = _service.GetColorMap("TAB", "Default")
        Dim lines() As String = System.IO.File.ReadAllLines(_path & _convertDesignName & ".col")
        Dim rowNum As Integer
        For Each line As String In lines
            ' Lines containing "*" are skipped entirely.
            If Not line.Contains("*") Then
                ' Each pass turns double spaces into single ones, so a run of 8 spaces becomes 4,
                ' 2 and then 1. Ten passes flatten any realistic gap to a single separator.
                For i As Integer = 1 To 10
                    line = Trim(Replace(line, vbTab, " "))
                    line = Replace(line, "  ", " ")
                Next
                If Not line Is Nothing Then
                    Dim lineParts() As String = line.Split(" ")
                    ' Only lines with at least five tokens change a row, and the first four fill
                    ' it. Shorter lines do not advance rowNum.
                    If lineParts.Count >= 5 Then
                        colorMap.Rows(rowNum).Item("Brand") = "Import"
                        colorMap.Rows(rowNum).Item("Printer") = ""
                        ' A mismatched index only shows a message; the row is still overwritten.
                        If colorMap.Rows(rowNum).Item("IndexValue") <> rowNum + 1 Then
                            MsgBox("Error matching color indexes")
                        End If
                        colorMap.Rows(rowNum).Item("BackColorR") = lineParts(0)
                        colorMap.Rows(rowNum).Item("BackColorG") = lineParts(1)
                        colorMap.Rows(rowNum).Item("BackColorB") = lineParts(2)
                        colorMap.Rows(rowNum).Item("Stripes") = lineParts(3)

                        rowNum = rowNum + 1
                    End If
                End If
            End If
        Next
        ' After AcceptChanges, the table is written with its schema and read back, so _colorMap
        ' matches the saved file exactly.
        colorMap.AcceptChanges()
        colorMap.WriteXml(_localDataPath & CStr(_convertDesignID) & ".color.xml", XmlWriteMode.WriteSchema)
        _colorMap = New DataTable()
        _colorMap.ReadXml(_localDataPath & CStr(_convertDesignID) & ".color.xml")
        ' Records the palette label under a setting keyed by the design ID.
        WriteSetting("PaletteName" & CStr(_convertDesignID), " Palette: Imported TQ7 Design Specific")

    End Sub

    ''' <summary>
    ''' Opening the design with its workspace hidden renders the preview image. Any exception is
    ''' swallowed, so a failed preview never fails the import; the design is disposed either way.
    ''' </summary>
    Private Sub CreateSampleLabelBitmap()
        Try
            Using d As New Design
                d.LabelWorkSpace1.Visible = False
                d.OpenDesign(_convertDesignID, _convertDesignName, True)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads the .dct file into two tables. Lines with "*" become color and stripe rules; lines
    ''' with "@" and no "*" become RGB text color rules.
    ''' </summary>
    Private Sub ConvertDictionary()
        If Not File.Exists(_path & _convertDesignName & ".dct") Then Return
        Dim dictLines As String() = System.IO.File.ReadAllLines(_path & _convertDesignName & ".dct")
        For Each line As String In dictLines
            ' For star lines, tabs become spaces and repeated spaces are collapsed before
            ' splitting.
            If line.Contains("*") Then
                line = Replace(line, vbTab, " ")
                For i As Integer = 1 To 10
                    line = Replace(line, "  ", " ")
                Next
                Dim lineParts() As String = Split(line, " ")
                ' Exactly three tokens are required. For example, "RED* 4 1" stores MatchString
                ' "RED", ColorIndex 4 and Stripes 1, and a trailing space adds an empty fourth
                ' token, so that line is skipped.
                If lineParts.Count = 3 Then
                    Dim cmd As SqlCommand = New SqlClient.SqlCommand
                    cmd.Connection = _cn
                    cmd.CommandText = "INSERT INTO [DesignDictionary] ([DesignID], [MatchString], [ColorIndex], [Stripes]) VALUES (@DesignID, @MatchString, @ColorIndex, @Stripes)"
                    cmd.Parameters.AddWithValue("@DesignID", _convertDesignID)
                    cmd.Parameters.AddWithValue("@MatchString", Replace(lineParts(0), "*", ""))
                    ' CInt throws on a non-numeric token and stops the whole conversion.
                    cmd.Parameters.AddWithValue("@ColorIndex", CInt(lineParts(1)))
                    cmd.Parameters.AddWithValue("@Stripes", CInt(lineParts(2)))
                    _cn.Open()
                    cmd.ExecuteNonQuery()
                    _cn.Close()

                End If
            ElseIf line.Contains("@") Then
                ' "@" lines are split on single spaces with no tab replacement or collapsing, so
                ' their tokens must be separated by exactly one space. For example, "@HOT 255 0 0
                ' x" stores "HOT" with 255, 0, 0; the fifth token is required but not stored.
                Dim lineParts() As String = Split(line, " ")
                If lineParts.Count = 5 Then
                    Dim cmd As SqlCommand = New SqlClient.SqlCommand
                    cmd.Connection = _cn
                    cmd.CommandText = "INSERT INTO [DesignDictionaryText] ([DesignID], [MatchString], [Red], [Green], [Blue]) VALUES (@DesignID, @MatchString, @Red, @Green, @Blue)"
                    cmd.Parameters.AddWithValue("@DesignID", _convertDesignID)
                    cmd.Parameters.AddWithValue("@MatchString", Replace(lineParts(0), "@", ""))
                    cmd.Parameters.AddWithValue("@Red", CInt(lineParts(1)))
                    cmd.Parameters.AddWithValue("@Green", CInt(lineParts(2)))
                    cmd.Parameters.AddWithValue("@Blue", CInt(lineParts(3)))
                    _cn.Open()
                    cmd.ExecuteNonQuery()
                    _cn.Close()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the elements, schema and dictionary rows of any earlier import with the same
    ''' customer and design name, so a re-import does not duplicate them. A design that
    ''' GetNewDesignID has just set up has no such rows, and then nothing is deleted.
    ''' </summary>
    Private Sub CleanUpData()
        _cn.Open()
        Dim cmd As SqlCommand = New SqlClient.SqlCommand
        cmd.Connection = _cn
        cmd.CommandText = "DELETE FROM [Element] WHERE [DesignID] = (SELECT DesignID FROM Design WHERE [DesignName]=@DesignName AND [CustomerID]=@CustomerID)"
        cmd.Parameters.AddWithValue("@DesignName", _convertDesignName)
        cmd.Parameters.AddWithValue("@CustomerID", _convertCustomerID)
        cmd.ExecuteNonQuery()
        ' The same command and parameters are reused, so all four deletes target the Design row
        ' matched by name and customer.
        cmd.CommandText = "DELETE FROM [DesignSchema] WHERE [DesignID] = (SELECT DesignID FROM Design WHERE [DesignName]=@DesignName AND [CustomerID]=@CustomerID)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "DELETE FROM [DesignDictionary] WHERE [DesignID] = (SELECT DesignID FROM Design WHERE [DesignName]=@DesignName AND [CustomerID]=@CustomerID)"
        cmd.ExecuteNonQuery()
        cmd.CommandText = "DELETE FROM [DesignDictionaryText] WHERE [DesignID] = (SELECT DesignID FROM Design WHERE [DesignName]=@DesignName AND [CustomerID]=@CustomerID)"
        cmd.ExecuteNonQuery()
        _cn.Close()
        ' File.Delete does not throw when the file is absent, so a first import passes this line.
        File.Delete(_localDataPath & CStr(_convertDesignID) & ".splash.bmp")
    End Sub

    ''' <summary>
    ''' Gives the design a local .dat copy named by its ID. It prefers the design's own .dat and
    ''' otherwise uses web.dat from the same folder.
    ''' </summary>
    Private Sub ProcessDatFile()
        ' An existing local copy is kept, so a re-import does not replace its data.
        If File.Exists(_localDataPath & CStr(_convertDesignID) & ".dat") Then
            Return
        End If
        If File.Exists(_path & _convertDesignName & ".dat") Then
            ' File.Copy does not overwrite and throws if neither source file exists.
            File.Copy(_path & _convertDesignName & ".dat", _localDataPath & CStr(_convertDesignID) & ".dat")
        Else
            File.Copy(_path & "web.dat", _localDataPath & CStr(_convertDesignID) & ".dat")
        End If
    End Sub

    ''' <summary>
    ''' Stores only the first line of the design's .dat file in Design.SampleDat. A missing file, an
    ''' empty file or an empty first line leaves the column unchanged.
    ''' </summary>
    Private Sub CollectSampleData()
        If Not File.Exists(_path & _convertDesignName & ".dat") Then Return
        Dim t As TextReader
        t = File.OpenText(_path & _convertDesignName & ".dat")
        Dim sampleDat As String = t.ReadLine()
        t.Close()
        If sampleDat Is Nothing OrElse sampleDat.Length = 0 Then Exit Sub
        Dim dcmd As SqlCommand = New SqlClient.SqlCommand
        dcmd.Connection = _cn
        dcmd.CommandText = "UPDATE [Design] SET [SampleDat]=@SampleDat WHERE DesignID=@DesignID"
        dcmd.Parameters.AddWithValue("@SampleDat", sampleDat)
        dcmd.Parameters.AddWithValue("@DesignID", _convertDesignID)
        _cn.Open()
        dcmd.ExecuteNonQuery()
        _cn.Close()

    End Sub

    ''' <summary>
    ''' Turns a raw field label into a column name. For example, " Lot.No (A)" trims to "Lot.No
    ''' (A)", becomes "Lot No (A)", is cut before "(" at position 8 to "Lot No " and trims to "Lot
    ''' No".
    ''' </summary>
    Private Function CleanColumnName(ByVal name As String) As String
        name = Trim(name)
        name = Replace(name, ".", " ")
        Dim i As Integer = InStr(name, "(", CompareMethod.Text)
        If i > 0 Then
            name = Left(name, i - 1)
        End If
        name = Trim(name)
        Return name
    End Function

    ''' <summary>
    ''' Reads the fixed-column .fld file and writes one DesignSchema row per field line. Columns
    ''' 1–19 hold the name, 21–22 the format code, 23–24 the maximum length, 25–26 an editable flag
    ''' and 33 onward the default value.
    ''' </summary>
    Private Sub ConvertFieldFile()
        Dim reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(_path & _convertDesignName & ".fld")
        Dim fieldCount As Integer


        Do While Not reader.EndOfStream
            Dim l As String = reader.ReadLine()
            l = Replace(l, vbTab, " ")
            Dim data As String = ""
            Dim dataType As String = "System.String"
            Dim columnName As String
            columnName = CleanColumnName(Mid(l, 1, 19))

            ' Lines of 10 characters or fewer are skipped and get no FieldID.
            If Not l Is Nothing AndAlso l.Length > 10 Then
                ' Codes 0–3, 5, 6, 9 and 10 map to String, 4 to Int32 and 7–8 to DateTime. An
                ' unlisted code such as 11 keeps the String default, and CInt throws if the
                ' columns are blank.
                Select Case CInt(Mid(l, 21, 2))
                    Case 0, 1, 2, 3, 5, 6, 9, 10
                        dataType = "System.String"
                    Case 12
                        dataType = "System.String"
                        ' Code 12 loads a lookup file named by the design and the field's index.
                        ' For design "Box", the third counted field reads "Box2.LUT".
                        data = System.IO.File.ReadAllText(_path & _convertDesignName & CStr(fieldCount) & ".LUT")
                    Case 4
                        dataType = "System.Int32"
                    Case 7, 8
                        dataType = "System.DateTime"
                End Select

                Dim cmd As SqlCommand = New SqlClient.SqlCommand
                cmd.CommandText = "INSERT INTO [DesignSchema] (DesignID, FieldID, Data, FormatCode, FieldName, MaxLength, DataType, ReadOnly, DefaultValue) VALUES (@DesignID, @FieldID, @Data, @FormatCode, @FieldName, @MaxLength, @DataType, @ReadOnly, @DefaultValue)"
                cmd.Parameters.AddWithValue("@DesignID", _convertDesignID)
                cmd.Parameters.AddWithValue("@FieldID", fieldCount)
                cmd.Parameters.AddWithValue("@Data", data)
                cmd.Parameters.AddWithValue("@FormatCode", Mid(l, 21, 2))
                cmd.Parameters.AddWithValue("@FieldName", columnName)
                ' The two-digit length is parsed as a number and then stored as text, so "08" is
                ' saved as "8".
                cmd.Parameters.AddWithValue("@MaxLength", CInt(Mid(l, 23, 2)).ToString)
                cmd.Parameters.AddWithValue("@DataType", dataType)
                ' The flag is inverted: "1" gives ReadOnly False, and "0" gives ReadOnly True.
                cmd.Parameters.AddWithValue("@ReadOnly", Not CBool(Mid(l, 25, 2)))
                ' The default value starts at column 33 and is cut to at most 100 characters.
                If l.Length >= 33 Then
                    cmd.Parameters.AddWithValue("@DefaultValue", Mid(l, 33, 100))
                Else
                    cmd.Parameters.AddWithValue("@DefaultValue", "")
                End If

                cmd.Connection = _cn
                _cn.Open()
                cmd.ExecuteNonQuery()
                _cn.Close()
                ' Counting only accepted lines keeps FieldID a zero-based index that matches the
                ' LUT file suffix.
                fieldCount = fieldCount + 1
            End If

        Loop
        reader.Close()

    End Sub

    ''' <summary>
    ''' Builds column SQL from a .fld-style field line and writes it to every Element of this design
    ''' bound to the column's ordinal. It reads columns 21–22 (format code), 23–24 (padding length)
    ''' and 29–30 (a selector for date format and padding).
    ''' </summary>
    Private Sub SetElementSQL(ByVal data As String, ByVal col As DataColumn)
        Dim sqlWrite As New SQLWriter
        ' Code 10 sets the Social option, and code 9 sets zero padding.
        sqlWrite.Social = CInt(Mid(data, 21, 2)) = 10
        If col.DataType.ToString = "System.DateTime" Then
            ' Columns 29–30 set both the date format (for DateTime columns) and the padding below.
            ' For example, 2 gives "yyyy/mm/dd" and left padding.
            Select Case CInt(Mid(data, 29, 2))
                Case 0
                    sqlWrite.DateFormat = "mm/dd/yyyy"
                Case 1
                    sqlWrite.DateFormat = "dd/mm/yyyy"
                Case 2
                    sqlWrite.DateFormat = "yyyy/mm/dd"
                Case 3
                    sqlWrite.DateFormat = "mm/dd/yy"
                Case 4
                    sqlWrite.DateFormat = "dd/mm/yy"
                Case 5
                    sqlWrite.DateFormat = "yy/mm/dd"
            End Select
        End If
        Select Case CInt(Mid(data, 21, 2))
            Case 0, 3, 4, 7, 8, 9, 10, 11, 12
                sqlWrite.Casing = CasingEnum.None
            Case 1, 5
                sqlWrite.Casing = CasingEnum.Upper
            Case 2, 6
                sqlWrite.Casing = CasingEnum.Lower
        End Select

        sqlWrite.FieldNum = col.Ordinal
        If CInt(Mid(data, 21, 2)) = 9 Then
            sqlWrite.PaddingChar = "0"c
        Else
            sqlWrite.PaddingChar = " "c
        End If
        Select Case CInt(Mid(data, 29, 2))
            Case 0, 1
                sqlWrite.Padding = Padding.None
            Case 2, 4
                sqlWrite.Padding = Padding.Left
            Case 3, 5
                sqlWrite.Padding = Padding.Right
        End Select
        ' The padding length reuses the max-length columns of the field line.
        sqlWrite.PaddingLength = CInt(Mid(data, 23, 2))

        ' The connection stays open across the Fill and all the updates, so each update runs on it
        ' directly.
        _cn.Open()
        Dim elemCmd As SqlCommand = New SqlClient.SqlCommand
        elemCmd.Connection = _cn
        elemCmd.CommandText = "SELECT * FROM [Element] WHERE [DesignID]=@DesignID AND [DataFieldNo]=@FieldNum"
        elemCmd.Parameters.AddWithValue("@DesignID", _convertDesignID)
        elemCmd.Parameters.AddWithValue("@FieldNum", col.Ordinal)

        Dim da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter
        Dim dt As DataTable = New DataTable
        da.SelectCommand = elemCmd
        da.Fill(dt)

        For Each r As DataRow In dt.Rows
            ' The element's offset is stored zero-based and is passed on one-based, so offset 0
            ' becomes starting point 1.
            sqlWrite.ParseStartingPoint = r.Item("DataOffSet") + 1
            sqlWrite.ParseLength = r.Item("DataLength")
            Dim cmdUpdate As New SqlClient.SqlCommand
            cmdUpdate.Connection = _cn
            cmdUpdate.CommandText = "UPDATE Element SET ColumnSQL=@SQL WHERE [DesignID]=@DesignID AND [ElementID]=@ElementID"
            cmdUpdate.Parameters.AddWithValue("@DesignID", _convertDesignID)
            cmdUpdate.Parameters.AddWithValue("@ElementID", r.Item("ElementID"))
            cmdUpdate.Parameters.AddWithValue("@SQL", sqlWrite.SQL)
            cmdUpdate.ExecuteNonQuery()
        Next
        _cn.Close()

    End Sub

    ''' <summary>
    ''' Returns the DesignID for the current customer and name, creating the design through
    ''' SetupDesign when none exists.
    ''' </summary>
    Private Function GetNewDesignID() As Integer
        _cn.Open()
        Dim cmd As SqlCommand = New SqlClient.SqlCommand
        cmd.Connection = _cn
        cmd.CommandText = "SELECT DesignID FROM Design WHERE [CustomerID] = @CustomerID AND [DesignName]=@DesignName"
        cmd.Parameters.AddWithValue("@DesignName", _convertDesignName)
        cmd.Parameters.AddWithValue("@CustomerID", _convertCustomerID)
        ' When no row matches, ExecuteScalar returns Nothing, which converts to 0 here and
        ' triggers creation.
        Dim designID As Integer = cmd.ExecuteScalar
        If designID = 0 Then
            ' The procedure reuses both parameters, and the first column of its first row is taken
            ' as the new ID.
            cmd.CommandText = "EXEC SetupDesign @CustomerID, @DesignName"
            designID = cmd.ExecuteScalar
        End If
        _cn.Close()
        Return designID
    End Function

    ''' <summary>
    ''' Parses the .def file with a line-by-line state machine into a list of elements, then inserts
    ''' each one with its own SQL. Section lines start or relabel elements, "*" lines hold comments,
    ''' and other lines are Field=Value pairs applied to the current element.
    ''' </summary>
    Private Sub ProcessDefinitionFile()
        Dim baseToken As String = ""
        Dim comment As String = ""
        Dim reader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(_path & _convertDesignName & ".def")
        ' Set by ".codedrectangle" so that the next ".rectangle" fills the same box instead of
        ' starting another. Any ".rectangle" clears it.
        Dim lastRectanglesType As Boolean
        Dim codedRectFlags As Integer
        Dim conversionElements = New List(Of ConversionElement)()
        ' Properties read before the first element marker go to this initial element, which is
        ' also inserted.
        Dim conversionElement As New ConversionElement(_convertDesignID)
        ' "side" persists across elements and chooses which extended slot (1–4) later "extended"
        ' lines fill. Other values are ignored.
        Dim side As Integer = 0
        Do While Not reader.EndOfStream
            Dim line As String = Replace(reader.ReadLine(), vbTab, " ")
            If Not line Is Nothing AndAlso line.Length > 0 Then
                ' Every dot line first clears the key prefix. Element markers push the current
                ' element and start a new one, while ".page", ".label" and ".control" only relabel
                ' the current element.
                If Mid(line, 1, 1) = "." Then
                    baseToken = ""
                    Select Case Trim(line.ToLower)
                        Case ".page"
                            conversionElement.ElementType = "page"
                        Case ".label"
                            conversionElement.ElementType = "label"
                        Case ".control"
                            conversionElement.ElementType = "control"
                        Case ".text"
                            conversionElements.Add(conversionElement)
                            conversionElement = New ConversionElement(_convertDesignID)
                            conversionElement.ElementType = "text"
                            conversionElement.CodedRectFlags = codedRectFlags
                            conversionElement.Comment = comment
                            comment = ""
                        Case ".bitmap"
                            baseToken = "bitmap"
                            conversionElements.Add(conversionElement)
                            conversionElement = New ConversionElement(_convertDesignID)
                            conversionElement.ElementType = "bitmap"
                            conversionElement.Comment = comment
                            comment = ""
                        Case ".line"
                            baseToken = "line"
                            conversionElements.Add(conversionElement)
                            conversionElement = New ConversionElement(_convertDesignID)
                            conversionElement.ElementType = "line"
                            conversionElement.Comment = comment
                            comment = ""
                        Case ".codedrectangle"
                            conversionElements.Add(conversionElement)
                            conversionElement = New ConversionElement(_convertDesignID)
                            conversionElement.ElementType = "box"
                            conversionElement.Comment = comment
                            conversionElement.TextAlignment = 1
                            comment = ""
                            baseToken = ""
                            lastRectanglesType = True
                        Case ".rectangle"
                            If Not lastRectanglesType Then
                                conversionElements.Add(conversionElement)
                                conversionElement = New ConversionElement(_convertDesignID)
                                conversionElement.ElementType = "box"
                                conversionElement.Comment = comment
                                conversionElement.TextAlignment = 1
                                comment = ""
                                baseToken = ""
                            End If
                            lastRectanglesType = False
                        ' These markers only set a prefix that keeps same-named keys apart in the
                        ' Select below.
                        Case ".border"
                            baseToken = "border"
                        Case ".font"
                            baseToken = "font"
                        Case ".colorvariabledata"
                            baseToken = "textcolor"
                        Case ".variabledata"
                            baseToken = "data"
                        Case ".barcode"
                            baseToken = "barcode"
                            conversionElements.Add(conversionElement)
                            conversionElement = New ConversionElement(_convertDesignID)
                            conversionElement.ElementType = "barcode"
                            conversionElement.Comment = comment
                            conversionElement.TextAlignment = 1
                            comment = ""
                    End Select
                ElseIf Mid(line, 1, 1) = "*" Then
                    ' The comment is held until the next new element takes it, and then it is
                    ' cleared.
                    comment = Replace(line, "*", "").Trim
                ElseIf Mid(line, 1, 4).ToLower = "side" Then
                    Dim f As New FieldValueType(line)
                    side = CInt(f.Value.ToLower)
                ElseIf Mid(line, 1, 8).ToLower = "extended" Then
                    Dim f As New FieldValueType(line)
                    Select Case side
                        Case 1
                            conversionElement.ext1 = f.Value.ToLower
                        Case 2
                            conversionElement.ext2 = f.Value.ToLower
                        Case 3
                            conversionElement.ext3 = f.Value.ToLower
                        Case 4
                            conversionElement.ext4 = f.Value.ToLower
                    End Select
                Else
                    Dim field As New FieldValueType(line)

                    ' The key is the section prefix plus the lower-cased field name. For example,
                    ' "Height=12" under ".font" becomes "fontheight" and sets both Height and
                    ' FontHeight to 12. Unknown keys are ignored.
                    Select Case baseToken & field.Field.ToLower
                        Case "fontangle"
                            conversionElement.Angle = CInt(field.Value.ToLower)
                        Case "rgbred"
                            conversionElement.BackGroundRed = CInt(field.Value.ToLower)
                        Case "rgbgreen"
                            conversionElement.BackGroundGreen = CInt(field.Value.ToLower)
                        Case "rgbblue"
                            conversionElement.BackGroundBlue = CInt(field.Value.ToLower)
                        Case "barcoderotation"
                            ' A rotation index of 0–3 maps to degrees through Choose, so 2 gives
                            ' 180.
                            conversionElement.Rotation = Choose(field.Value + 1, 0, 90, 180, 270)
                        Case "linebeginx"
                            conversionElement.Left = CInt(field.Value.ToLower)
                        Case "linebeginy"
                            conversionElement.Top = CInt(field.Value.ToLower)
                        Case "lineendx"
                            conversionElement.Width = CInt(field.Value.ToLower)
                        Case "lineendy"
                            conversionElement.Height = CInt(field.Value.ToLower)
                        Case "linethickness"
                            conversionElement.BorderWidth = CInt(field.Value.ToLower)
                        Case "datatype"
                            conversionElement.DictType = CInt(field.Value.ToLower)
                        Case "fontitalic"
                            conversionElement.FontItalic = CBool(field.Value.ToLower)
                        Case "fontunderline"
                            conversionElement.FontUnderline = CBool(field.Value.ToLower)

                        Case "bitmapfilename"
                            conversionElement.BitmapPath = field.Value.ToLower
                        Case "codedrectflags"
                            conversionElement.CodedRectFlags = CInt(field.Value.ToLower)
                        Case "stripeflag"
                            conversionElement.StripeFlag = CInt(field.Value.ToLower)
                        Case "stripeheight"
                            ' A stripe height of zero clears the stripe by setting StripeFlag to
                            ' -1 and leaves StripeHeight unchanged.
                            If CDbl(field.Value.ToLower) = 0 Then
                                conversionElement.StripeFlag = -1
                            Else
                                conversionElement.StripeHeight = CInt(field.Value.ToLower)
                            End If
                        Case "stripelength"
                            conversionElement.StripeLength = CInt(field.Value.ToLower)
                        Case "stripergbred"
                            conversionElement.StripeRed = CInt(field.Value.ToLower)
                        Case "stripergbgreen"
                            conversionElement.StripeGreen = CInt(field.Value.ToLower)
                        Case "stripergbblue"
                            conversionElement.StripeBlue = CInt(field.Value.ToLower)
                        Case "stripeborder"
                            conversionElement.StripeBorder = CInt(field.Value.ToLower)

                        Case "datalength"
                            conversionElement.DataLength = CInt(field.Value.ToLower)
                        Case "backgroundflags"
                            conversionElement.BackGroundFlags = CInt(field.Value.ToLower)
                        Case "backgroundrgbred"
                            conversionElement.BackGroundRed = CInt(field.Value.ToLower)
                        Case "backgroundrgbgreen"
                            conversionElement.BackGroundGreen = CInt(field.Value.ToLower)
                        Case "backgroundrgbblue"
                            conversionElement.BackGroundBlue = CInt(field.Value.ToLower)

                        Case "borderextended"
                            conversionElement.BorderExtend = CInt(field.Value.ToLower)
                        Case "borderside"
                            conversionElement.BorderSide = CInt(field.Value.ToLower)
                        Case "borderthickness", "roundedborder"
                            conversionElement.BorderWidth = CInt(field.Value.ToLower)
                        Case "datafield"
                            conversionElement.DataFieldNo = CInt(field.Value.ToLower)
                        Case "datalength"
                            conversionElement.DataLength = CInt(field.Value.ToLower)
                        Case "dataoffset"
                            conversionElement.DataOffset = CInt(field.Value.ToLower)
                        Case "textcolorfield"
                            conversionElement.ColorFieldNo = CInt(field.Value.ToLower)
                        Case "textcolorlength"
                            conversionElement.ColorLength = CInt(field.Value.ToLower)
                        Case "textcoloroffset"
                            conversionElement.ColorOffset = CInt(field.Value.ToLower)
                        Case "fontheight", "barcodeheight"
                            conversionElement.Height = CInt(field.Value.ToLower)
                            conversionElement.FontHeight = CInt(field.Value.ToLower)
                        Case "fontwidth", "barcodewidth"
                            conversionElement.Width = CInt(field.Value.ToLower)
                            conversionElement.FontWidth = CInt(field.Value.ToLower)
                        Case "fontfacename"
                            conversionElement.FontName = field.Value.ToLower
                        Case "fontweight"
                            conversionElement.FontWeight = CInt(field.Value.ToLower)
                        Case "barcodenarrowbarwidth"
                            conversionElement.NarrowBarWidth = CInt(field.Value.ToLower)
                        Case "barcodewidebarwidth"
                            conversionElement.WideBarWidth = CInt(field.Value.ToLower)
                        Case "barcodetype"
                            conversionElement.BarCodeType = CInt(field.Value.ToLower)
                        Case "bottom"
                            conversionElement.Height = CInt(field.Value.ToLower)
                        Case "bitmapbottom"
                            conversionElement.Top = CInt(field.Value.ToLower)
                        Case "height"
                            conversionElement.Height = CInt(field.Value.ToLower)
                        Case "left", "bitmapleft"
                            conversionElement.Left = CInt(field.Value.ToLower)
                        Case "originx", "barcodeleftedge"
                            conversionElement.Left = CInt(field.Value.ToLower)
                        Case "fontrotation"
                            ' Font rotation is stored in tenths of a degree, so 900 becomes 90.
                            conversionElement.Rotation = CInt((field.Value.ToLower / 10))
                        Case "roundedcorners"
                            conversionElement.Rounding = CInt(field.Value.ToLower)
                        Case "alignment"
                            conversionElement.TextAlignment = CInt(field.Value.ToLower)
                        Case "textrgbblue"
                            conversionElement.TextColorB = CInt(field.Value.ToLower)
                        Case "textrgbgreen"
                            conversionElement.TextColorG = CInt(field.Value.ToLower)
                        Case "textrgbred"
                            conversionElement.TextColorR = CInt(field.Value.ToLower)
                        Case "textflags"
                            conversionElement.TextFlags = CInt(field.Value.ToLower)
                        Case "borderflag"
                            conversionElement.BorderFlag = CInt(field.Value.ToLower)
                        Case "originy", "barcodetopedge"
                            conversionElement.Top = CInt(field.Value.ToLower)
                        Case "top", "bitmaptop", "bitmapbottom"
                            conversionElement.Top = CInt(field.Value.ToLower)
                        Case "right"
                            conversionElement.Width = CInt(field.Value.ToLower)
                        Case "data"
                            conversionElement.ConstantData = field.Value
                    End Select
                End If
            End If
        Loop
        reader.Close()
        ' The element being filled when the file ends is added here, because only a new marker
        ' adds the previous element.
        conversionElements.Add(conversionElement)
        For Each fEl As ConversionElement In conversionElements
            Dim cmd As New SqlCommand
            cmd.Connection = _cn
            cmd.CommandText = fEl.InsertStatement
            ' The picture parameter is supplied only when the element's bitmap file exists.
            If File.Exists(fEl.BitmapPath) Then
                Dim rawBitmap() As Byte = GetElementBitMap(fEl.BitmapPath)
                cmd.Parameters.AddWithValue("@Picture", rawBitmap)
            End If
            _cn.Open()
            cmd.ExecuteNonQuery()
            _cn.Close()
        Next
    End Sub

    Private Function GetElementBitMap(ByVal path As String) As Byte()
        Return File.ReadAllBytes(path)
    End Function


End Class
