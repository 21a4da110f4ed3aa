' Moves design data between a grid, local files, a remote service and external data files, always
' as rows of string arrays. SaveDesignData writes grid rows as "~"-separated lines to a local .dat
' file, and GetDesignData reads that same format back when _storeType is "Local". When _storeType
' is "File", GetDesignData instead parses the file at _storePath by extension, from a spreadsheet,
' CSV or delimited text. The sample-data methods send XML to _service and read a "~"-separated
' sample line back from it.
Imports System.Data
Imports System.IO
Imports System.ServiceModel

Public Class Business

    Public Shared Sub SaveDesignData(ByVal designID As Integer, ByVal data As DataGridView)
        'Saves data to text file for DEXT

        'Local Storage
        If data Is Nothing Then Exit Sub
        ' One file per design, named by designID with a .dat extension; CreateText overwrites any
        ' earlier file.
        Dim dext As StreamWriter = File.CreateText(_localDataPath & designID.ToString & ".dat")
        ' Local variable for line of text
        Dim sLine As String

        For Each row As DataGridViewRow In data.Rows
            ' The grid's blank entry row comes last, so leaving the loop here skips only that
            ' placeholder.
            If row.IsNewRow Then Exit For
            sLine = ""
            For Each column As DataGridViewColumn In data.Columns
                ' Every cell is followed by "~"; an empty cell (Nothing) concatenates as an empty
                ' string, so field positions stay aligned.
                sLine = sLine & row.Cells.Item(column.Index).Value & "~"
            Next
            ' Drops the trailing "~": cells a, b, c give "a~b~c~" and then "a~b~c".
            sLine = Microsoft.VisualBasic.Left(sLine, sLine.Length - 1)
            dext.WriteLine(sLine)
        Next

        ' Close DEXT
        dext.Close()
    End Sub
    Private Shared Sub SaveDesignSampleData(ByVal designID As Integer, ByVal designData As DataTable)
        If designData Is Nothing Then Exit Sub
        ' Write designData as XML data to local storage
        designData.WriteXml(_localDataPath & designID & ".sample.xml", XmlWriteMode.WriteSchema, True)
        designData.WriteXml(_localDataPath & designID & ".data.xml", XmlWriteMode.WriteSchema, True)

        ' store data on server
        Dim xmlString As String = File.ReadAllText(_localDataPath & designID & ".sample.xml")

        _service.SaveSampleData(designID, xmlString)
    End Sub
    Friend Shared Function GetDesignSampleData(ByVal designID As Integer) As List(Of String())
        Dim rowList As New List(Of String())
        Dim sampleLine As String()
        ' The service's sample string is split on "~", so the result always holds exactly one row.
        sampleLine = Strings.Split(_service.GetSampleDat(designID), "~")
        rowList.Add(sampleLine)
        Return rowList
    End Function
    Public Shared Function GetDesignData(ByVal designID As Integer) As List(Of String())
        Dim data As New List(Of String())
        Dim DataStream As StreamReader
        Dim DataString As String
        If _storeType = "Local" Then
            If File.Exists(_localDataPath & designID & ".dat") Then
                DataStream = My.Computer.FileSystem.OpenTextFileReader(_localDataPath & designID & ".dat")
                Do While Not DataStream.EndOfStream
                    DataString = DataStream.ReadLine()
                    DataString = Strings.Trim(DataString)
                    If DataString.Length > 0 Then
                        ' Blank or whitespace-only lines are skipped; the others split back into
                        ' the fields SaveDesignData wrote.
                        data.Add(Strings.Split(DataString, "~"))
                    End If
                Loop
                DataStream.Close()
            End If
        ElseIf _storeType = "File" Then
            Dim ext As String = Path.GetExtension(_storePath)
            Dim dt As New DataTable
            Select Case ext.ToLower
                Case ".xlsx", ".xls"
                    If SheetSelector.ShowDialog = Windows.Forms.DialogResult.OK Then
                        dt = SheetSelector.Data
                    Else
                        ' Cancelling the sheet picker returns Nothing rather than an empty list,
                        ' so callers must check for it.
                        Return Nothing
                    End If
                Case ".csv"
                    Dim firstRowColumnHeaders As Boolean
                    Select Case MessageBox.Show("Does the first row contain column names?", "Column Headers", MessageBoxButtons.YesNoCancel)
                        Case Windows.Forms.DialogResult.Cancel
                            Return Nothing
                        Case Windows.Forms.DialogResult.Yes
                            firstRowColumnHeaders = True
                        Case Windows.Forms.DialogResult.No
                            firstRowColumnHeaders = False
                    End Select
                    Dim counter As Integer = 0
                    Dim contents As String() = File.ReadAllLines(_storePath)
                    For Each line As String In contents
                        ' Clearing the flag means only the first line is skipped as headers;
                        ' counter is always 0 here because it is reset for every data line.
                        If firstRowColumnHeaders And counter = 0 Then
                            firstRowColumnHeaders = False
                        Else
                            counter = 0
                            'Replace commas inside quotes
                            Dim quote As Boolean = False
                            Dim row As String = line
                            ' Tracks whether the scan is inside double quotes; each quote toggles
                            ' the state.
                            For Each c As Char In row
                                If c = ControlChars.Quote Then
                                    If quote = True Then
                                        quote = False
                                    Else
                                        quote = True
                                    End If
                                End If
                                If quote Then
                                    If c = "," Then
                                        ' Mid uses 1-based positions, hence counter + 1; Chr(255)
                                        ' temporarily holds commas that sit inside quotes so they
                                        ' survive the split.
                                        Mid(row, counter + 1, 1) = Chr(255)
                                    End If
                                End If
                                counter += 1
                            Next c
                            ' For the line a,"b,c",d the inner comma is held aside, the others
                            ' become "~", and after restoring it and removing quotes the row is
                            ' a~b,c~d, which splits into a, b,c and d.
                            row = Replace(row, ",", "~")
                            row = Replace(row, Chr(255), ",")
                            row = Replace(row, ControlChars.Quote, "")
                            If Not row Is Nothing Then
                                data.Add(row.Split("~"))
                            End If
                        End If
                    Next line
                Case ".txt", ".dat"
                    Dim contents As String() = File.ReadAllLines(_storePath)
                    For Each line As String In contents
                        ' Tabs and pipes are both treated as field separators.
                        line = Replace(line, vbTab, "~")
                        line = Replace(line, "|", "~")
                        line = Replace(line, ControlChars.Quote, "")
                        If Not line Is Nothing Then
                            data.Add(line.Split("~"))
                        End If
                    Next line
                Case Else
                    ' For an unrecognised extension only the message is shown, and the empty list
                    ' is returned.
                    MessageBox.Show("Unable to open datasource.", "Open Datasource", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
            ' dt is filled only by the spreadsheet branch, so for CSV and text files this loop
            ' adds nothing.
            For Each row As DataRow In dt.Rows
                Dim sLine As String = ""
                For Each column As DataColumn In dt.Columns
                    If IsDate(row(column.ColumnName).ToString) Then
                        sLine = sLine & row(column.ColumnName).ToString & "~"
                    Else
                        sLine = sLine & row(column.ColumnName).ToString & "~"
                    End If
                Next
                ' Rows are rebuilt as "~"-joined text and split again, so every value ends up as a
                ' string.
                Dim rowValues As String() = Strings.Split(Strings.Left(sLine, sLine.Length - 1), "~")
                data.Add(rowValues)
            Next
        End If
        Return data
    End Function
End Class
