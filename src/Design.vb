' Shows one label design as a grid of data rows beside a LabelWorkSpace1 preview, and turns the
' rows picked for printing into bitmap files. DesginMode must first set the customer, contact and
' country, because Design_Load and OpenDesign both stop while any of them is unset. OpenDesign
' then loads, in order, the palette, dictionary, grid columns, saved widths, stock, design and row
' data, keyed by _designID and the _storeType/_storePath pair. Each grid row's Tag holds its print
' choice (-1 selected, 0 not). DrawTotals compares that count with the customer's print credits
' and sets PrintStop. GenerateLabels writes one bitmap per selected row.
Imports System.IO

Public Class Design
    Private _bindingDataSource As New BindingSource()
    ''' <summary>
    ''' Dirty flag. Edits, row validation, Clear and Import set it; Save and Connect clear it.
    ''' Design_Leave saves the grid only while it is set.
    ''' </summary>
    Private _dataChanged As Boolean
    ''' <summary>
    ''' State of a shift-click range in the row headers: 0 none, 1 shift seen, 2 anchor row stored
    ''' in _shiftBegin and waiting for the end row.
    ''' </summary>
    Private _shift As Integer
    Private _shiftBegin As Integer
    ''' <summary>
    ''' Id of the open design. Settings names, file names and service calls are all keyed by it, so
    ''' OpenDesign sets it before any loader runs.
    ''' </summary>
    Private _designID As Integer
    Public Event LabelPanelClicked(ByVal element As element)
    Public Event DeletePressed()
    Private _designerMode As Boolean
    Private _printStop As Boolean
    Private _printCredits As Integer

    Public Property DesignerMode() As Boolean
        Get
            Return _designerMode
        End Get
        Set(ByVal value As Boolean)
            _designerMode = value
            If Not DesignerMode Then
                lblDataStatus.BackColor = Color.White
                lblDataStatus.ForeColor = Color.Black
            End If
        End Set
    End Property
    Private Sub Design_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _service = GetMelteLioService()
        ' A lookup cell's list asks for the BindingContext as its edit begins; when the page makes
        ' it then, Mono rebinds the grid and so ends that edit. It is made here instead.
        DataGridView1.BindingContext = Me.BindingContext

        ' With Integer, "= Nothing" is a test for 0, so a customer or contact id of 0 counts as
        ' unset. The country counts as unset only when it is Nothing; an empty string passes.
        If _customerID = Nothing Then
            Exit Sub
        End If

        If _contactID = Nothing Then
            Exit Sub
        End If

        If _country Is Nothing Then
            Exit Sub
        End If
        ' These widths are applied only once all three values set by DesginMode are present.
        DataGridView1.Width = 1000
        lblTotals.Width = 1000

        DataGridView1.RowHeadersWidth = 75
        LabelWorkSpace1.Width = 1000

    End Sub
    ''' <summary>
    ''' Only stores the three values. Design_Load and OpenDesign read them later, so this must run
    ''' before either of those can do their work.
    ''' </summary>
    Public Sub DesginMode(ByVal CustomerID As Integer, ByVal ContactID As Integer, ByVal Country As String)
        _customerID = CustomerID
        _contactID = ContactID
        _country = Country

    End Sub
    ''' <summary>
    ''' Rebuilds the preview from the row holding the first selected cell; the arguments are not
    ''' read. It needs at least one selected cell when the grid has rows.
    ''' </summary>
    Public Sub RefreshDesignData(ByVal designID As Integer, ByVal designData As DataTable, ByVal activeElementID As Integer)
        If DataGridView1.RowCount = 0 Then Exit Sub

        LabelWorkSpace1.LabelData(DataGridView1.SelectedCells(0).RowIndex, DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex))
        LabelWorkSpace1.CreateLabel()

    End Sub
    ''' <summary>
    ''' Rebuilds the label, then calls FindRegion, then redraws it. btnColor_Click calls this after
    ''' reloading the design.
    ''' </summary>
    Public Sub LayoutLabel()

        LabelWorkSpace1.CreateLabel()
        LabelWorkSpace1.FindRegion()
        LabelWorkSpace1.DrawDesignLabel(False)

    End Sub
    Private Sub Design_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

        ' An unset store type counts as local. Only a local store is saved here; a file store is
        ' read-only.
        If _storeType = "" Then _storeType = "Local"
        If _storeType <> "Local" Then
            Exit Sub
        End If

        If _dataChanged Then

            ' Focus is moved out of the grid before saving, so any cell still in edit leaves the
            ' grid before SaveDesignData reads it.
            txtSearch.Focus()
            Business.SaveDesignData(_designID, DataGridView1)
            _dataChanged = False

        End If
    End Sub
    ''' <summary>
    ''' Loads _colorMap from a cached XML file named after the design id. For design 17 that is
    ''' _localDataPath &amp; "17.color.xml". No separator is added, so _localDataPath must already
    ''' end with one.
    ''' </summary>
    Public Sub LoadColorMap()


        If Not System.IO.File.Exists(_localDataPath & _designID & ".color.xml") Then

            ' The folder is gone after Tools > Reset to Factory Settings.
            If Not System.IO.Directory.Exists(_localDataPath) Then
                System.IO.Directory.CreateDirectory(_localDataPath)
            End If

            ' The first row of the design's record is read, so the service must return at least
            ' one row. A non-empty "Color" value is the design's own published palette, stored as
            ' XML text.
            Dim data As DataTable = _service.GetDesign(_designID)
            Dim colorData As String = data.Rows(0)("Color").ToString

            If colorData.Length > 0 Then
                ' The published palette text is written to the cache first and then parsed from
                ' that file, so both runs and later opens read the same file.
                File.WriteAllText(_localDataPath & _designID & ".color.xml", colorData)
                _colorMap = New DataTable
                _colorMap.ReadXml(_localDataPath & _designID & ".color.xml")
                WriteSetting("PaletteName" & _designID, "Palette: Published Shared Design Specific")
            Else

                ' With no published palette, countries "au" and "ca" get the default DataFile
                ' palette and every other country gets the default TAB palette. The result is
                ' cached with its schema, so the ReadXml in the else branch can rebuild the table.
                If _country = "au" Or _country = "ca" Then
                    _colorMap = _service.GetColorMap("DataFile", "default")
                    WriteSetting("PaletteName" & _designID, "Palette: Default DataFile")
                Else
                    _colorMap = _service.GetColorMap("TAB", "default")
                    WriteSetting("PaletteName" & _designID, "Palette: Default TAB")
                End If

                _colorMap.WriteXml(_localDataPath & _designID & ".color.xml", System.Data.XmlWriteMode.WriteSchema)

            End If

        Else
            _colorMap = New DataTable
            _colorMap.ReadXml(_localDataPath & _designID & ".color.xml")

        End If

    End Sub
    Public Sub LoadDictionary()

        ' The service is created here if Design_Load has not yet run, so the dictionary can be
        ' loaded without the page having been shown.
        If _service Is Nothing Then
            _service = GetMelteLioService()
        End If

        _dictionary = _service.GetDictionary(_designID)
        _dictionaryText = _service.GetDictionaryText(_designID)

    End Sub
    ''' <summary>
    ''' A design id of 0 (Integer Nothing) is ignored, as are unset customer, contact and country.
    ''' The order below matters. LoadSchema must build the columns before LoadColumnWidths and
    ''' LoadData, because LoadData stops when there are no columns. The store settings must be read
    ''' before LoadData. _printTotals must be fetched before DrawTotals.
    ''' </summary>
    Public Sub OpenDesign(ByVal designID As Integer, ByVal designName As String, ByVal sampleData As Boolean)

        If designID = Nothing Then
            Exit Sub
        End If

        If _customerID = Nothing Then
            Exit Sub
        End If

        If _contactID = Nothing Then
            Exit Sub
        End If

        If _country Is Nothing Then
            Exit Sub
        End If

        _printTotals = _service.GetCustomerPrintTotals(_customerID)

        _designID = designID
        _designName = designName

        LoadColorMap()
        LoadDictionary()

        LoadSchema()
        LoadColumnWidths()


        LoadStock()
        LabelWorkSpace1.LoadDesign(designID)
        ' LoadData reads this design's data source.
        _storeType = ReadSetting("StoreType" & _designID.ToString, "Local")
        _storePath = ReadSetting("StorePath" & _designID.ToString, "")
        LoadData(sampleData)

        LabelWorkSpace1.CreateLabel()

        ' Remembers the design just opened, by id and name, in the settings.
        WriteSetting("LastOpenDesignID", _designID)
        WriteSetting("LastOpenDesignName", _designName)
        SetConnectButtonState()

        DrawTotals()

    End Sub
    ''' <summary>
    ''' Sets _stock to the stock row saved for this design. If the saved model number is unset or
    ''' unknown to the service, one of two fixed model numbers is chosen by GetMulID, saved, and the
    ''' printer type is set to "Laser".
    ''' </summary>
    Public Sub LoadStock()

        If _service Is Nothing Then
            _service = GetMelteLioService()
        End If

        ' Nothing is loaded during a conversion, so _stock keeps its earlier value.
        If _executingConversion Then
            Exit Sub
        End If

        ' The saved model number is looked up twice when found: once to test for rows and once to
        ' take the first row.
        If _service.GetStock(ReadSetting("Stock" & _designID.ToString, "")).Rows.Count = 0 Then
            If _service.GetMulID(_designID) Then
                _stock = _service.GetStock("6380-00-CLCOM").Rows(0)
                WriteSetting("Stock" & _designID.ToString, _stock.Item("ModelNo"))
                WriteSetting("PrinterType" & _designID.ToString, "Laser")
            Else
                _stock = _service.GetStock("6321-00-CLCOM").Rows(0)
                WriteSetting("Stock" & _designID.ToString, _stock.Item("ModelNo"))
                WriteSetting("PrinterType" & _designID.ToString, "Laser")
            End If
        Else
            _stock = _service.GetStock(ReadSetting("Stock" & _designID.ToString, "")).Rows(0)
        End If

    End Sub
    ''' <summary>
    ''' Reads the saved setting rather than _storeType, so the button text matches what will be
    ''' reloaded next time.
    ''' </summary>
    Private Sub SetConnectButtonState()

        If ReadSetting("StoreType" & _designID, "") = "File" Then
            butConnect.Text = "Unconnect"
        Else
            butConnect.Text = "Connect"
        End If

    End Sub
    ''' <summary>
    ''' Builds one grid column per schema row. The column's Tag holds the row's FormatCode as a
    ''' TypeOfField value, and CellEndEdit and HandleKeyStrokes later switch on it. When _labelData
    ''' is set, the grid is bound to that table and the schema is not read.
    ''' </summary>
    Public Sub LoadSchema()

        DataGridView1.Columns.Clear()

        If _labelData IsNot Nothing Then
            DataGridView1.DataSource = _labelData
            Exit Sub
        End If

        Dim fieldData As DataTable = _service.GetDesignSchema(_designID)

        For Each row As DataRow In fieldData.Rows

            Dim columnWidth As Integer
            ' The width follows the longer of the name or the data. With "Postcode" (8 characters)
            ' and MaxLength 4, 8 > 4 gives 8 × 12 = 96. With "Name" and MaxLength 30, 30 × 8 =
            ' 240.
            columnWidth = IIf(row("FieldName").ToString.Length > row("MaxLength"), (row("FieldName").ToString.Length * 12), row("MaxLength") * 8)

            Select Case CInt(row("FormatCode"))
                Case 0 '"Alpha-numeric"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.AlphaNumeric
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    ' Columns.Insert needs an index no greater than the current column count. The
                    ' schema rows must therefore come with FieldIDs in ascending order from 0, so
                    ' each insert lands at the end.
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 4 '"Numeric"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.NumericOnly
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 5 '"Upper case"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.UpperCase
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    ' Upper and lower case columns always hold strings, whatever DataType the
                    ' schema gives.
                    col.ValueType = Type.GetType("System.String")
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 6 '"Lower case"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.LowerCase
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType("System.String")
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 7 '"System enterd date"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.SystemDate
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 8 '"Date picker"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.DatePicker
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 9 '"Zero filled"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Tag = TypeOfField.ZeroFilled
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 11 '"Auto increment"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    ' Auto-increment columns are always read-only. Their value comes only from
                    ' SetIncrementValue.
                    col.ReadOnly = True
                    col.ValueType = Type.GetType(row("DataType"))
                    col.Tag = TypeOfField.Increment
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 12 '"Lookup"
                    Dim col As New DataGridViewComboBoxColumn
                    col.Tag = TypeOfField.Lookup
                    col.Name = row("FieldName")
                    col.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                    col.Width = columnWidth
                    col.FlatStyle = FlatStyle.Flat
                    Dim list() As String
                    ' A lookup's choices are the lines of its "Data" text, split on CR LF. The
                    ' column gets no MaxInputLength or ValueType.
                    list = Split(row("Data"), vbCrLf)
                    ' Items, not a bound DataSource: Mono's bound list opens on the item last
                    ' picked in any row instead of the cell's own value.
                    col.Items.AddRange(list)
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                Case 13 '"Right justified"
                    Dim col As New DataGridViewTextBoxColumn
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ValueType = Type.GetType(row("DataType"))
                    col.Tag = TypeOfField.RightJustified
                    DataGridView1.Columns.Insert(row("FieldID"), col)

                ' Codes with no case here, such as 1 to 3 or 10, get a plain text column with no
                ' Tag. CInt(Nothing) is 0, so later switches treat such a column as AlphaNumeric.
                Case Else

                    Dim col As New DataGridViewTextBoxColumn
                    col.Name = row("FieldName")
                    col.MaxInputLength = row("MaxLength")
                    col.Width = columnWidth
                    col.ReadOnly = row("ReadOnly")
                    col.ValueType = Type.GetType(row("DataType"))
                    DataGridView1.Columns.Insert(row("FieldID"), col)

            End Select

        Next

    End Sub
    ''' <summary>
    ''' The values equal the schema's FormatCode numbers, so a column Tag can be compared directly
    ''' with the codes in LoadSchema.
    ''' </summary>
    Public Enum TypeOfField
        AlphaNumeric = 0
        NumericOnly = 4
        UpperCase = 5
        LowerCase = 6
        SystemDate = 7
        DatePicker = 8
        ZeroFilled = 9
        Increment = 11
        Lookup = 12
        RightJustified = 13
    End Enum
    ' load data into schema
    Public Sub LoadData(ByVal sampleData As Boolean)

        ' A bound table is used as is, with its first row selected. Checking "Print All" tags
        ' every row for printing, but only if the box was not already checked, because
        ' CheckedChanged fires only on a change.
        If _labelData IsNot Nothing Then
            DataGridView1.DataSource = _labelData

            If _labelData.Rows.Count > 0 Then
                DataGridView1.Rows(0).Selected = True
            End If
            chkPrintAll.Checked = True

        Else

            If DataGridView1.ColumnCount = 0 Then Exit Sub
            ' A file store makes the grid read-only and hides Save. A local store leaves the grid
            ' editable.
            If _storeType = "File" Then
                DataGridView1.ReadOnly = True
                butSave.Visible = False
                lblDataStatus.Text = "Connected to Read-Only Data Source"
            Else
                DataGridView1.ReadOnly = False
                butSave.Visible = True
                lblDataStatus.Text = "Enter Label Data"
            End If

            ' The preview lets go of the old rows before they leave the grid.
            LabelWorkSpace1.LabelData(-1, Nothing)
            DataGridView1.Rows.Clear()

            Dim fieldData As List(Of String())

            ' Sample data and saved data both come back as rows of strings. Nothing means there is
            ' nothing to add.
            If sampleData Then
                fieldData = Business.GetDesignSampleData(_designID)
            Else
                fieldData = Business.GetDesignData(_designID)
            End If


            If fieldData IsNot Nothing Then
                For Each row As String() In fieldData
                    ' Each string array fills the columns in order; values past the last column, as
                    ' in rows saved while the design had more fields, are left out.
                    DataGridView1.Rows.Add(row.Take(DataGridView1.ColumnCount).ToArray)
                Next
            End If

        End If

        ' The preview is given row 0, or told there is no row when the grid is empty.
        If DataGridView1.Rows.Count > 0 Then
            LabelWorkSpace1.LabelData(0, DataGridView1.Rows(0))
            DataGridView1.Rows(0).Selected = True
        Else
            LabelWorkSpace1.LabelData(-1, Nothing)
        End If

    End Sub
    ''' <summary>
    ''' Hands the row holding the first selected cell to the preview. Any failure, such as no cell
    ''' being selected, is swallowed and the preview stays as it was.
    ''' </summary>
    Public Sub SetFirstCell()
        Try
            If DataGridView1.Rows.Count = 0 Then Exit Sub
            LabelWorkSpace1.LabelData(DataGridView1.SelectedCells(0).RowIndex, DataGridView1.Rows(DataGridView1.SelectedCells(0).RowIndex))
        Catch
        End Try
    End Sub
    Public Property PrintStop() As Boolean
        Get
            Return _printStop
        End Get

        Set(ByVal value As Boolean)
            _printStop = value
        End Set
    End Property
    ''' <summary>
    ''' Prints still available: Credits minus Prints from the first row of the customer's totals.
    ''' For example, 500 credits and 120 prints give 380.
    ''' </summary>
    Public ReadOnly Property PrintCredits As Integer
        Get
            Return CInt(_printTotals.Rows(0)("Credits")) - CInt(_printTotals.Rows(0)("Prints"))
        End Get
    End Property
    ''' <summary>
    ''' Counts rows whose Tag converts to True. A Tag of -1 counts, while 0 and Nothing do not.
    ''' </summary>
    Public ReadOnly Property PrintSelected As Integer
        Get
            Dim total As Integer
            For Each row As DataGridViewRow In DataGridView1.Rows
                If row.Tag Then total += 1
            Next
            Return total
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the status line and sets _printStop. For example, with 380 credits left: 400
    ''' selected gives -20 (red, printing stopped), 340 gives 40 (red, not stopped), and 100 gives
    ''' 280 (white).
    ''' </summary>
    Private Sub DrawTotals()

        Dim currentField As String = ""

        If DataGridView1.EditingControl IsNot Nothing Then
            ' The editing control is recognised by its full type name. Its MaxLength is the value
            ' copied from the column in EditingControlShowing.
            If DataGridView1.EditingControl.GetType().ToString = "System.Windows.Forms.DataGridViewTextBoxEditingControl" Then
                currentField = "  |  Current Field Length:" & CType(DataGridView1.EditingControl, TextBox).MaxLength
            Else
                currentField = "  |  Current Field Length: N/A"
            End If


        End If
        Dim rowsLeftForPrint As Integer = PrintCredits - PrintSelected

        If rowsLeftForPrint < 0 Then
            lblTotals.ForeColor = Color.Red
            _printStop = True
        ElseIf rowsLeftForPrint <= 50 Then
            lblTotals.ForeColor = Color.Red
            _printStop = False
        Else
            lblTotals.ForeColor = Color.White
            _printStop = False
        End If


        ' The new-row placeholder, which a read-only grid does not have, is left out. "Reprint
        ' Credits" is always shown as the literal 0. The field length part appears only while a
        ' text cell is being edited.
        lblTotals.Text = String.Format("Total Rows: {0}{4}  |  Selected for Print: {1}  |  Available Label Prints Left: {2}  |  Reprint Credits: {3}", _
                                       DataGridView1.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow), _
                                       CountRowsToPrint(), _
                                       PrintCredits - CountRowsToPrint(), _
                                       0, _
                                       currentField)
    End Sub
    ''' <summary>
    ''' Counts rows tagged exactly -1, the value that Print All and the header clicks set.
    ''' </summary>
    Public Function CountRowsToPrint() As Integer
        Dim total As Integer
        For Each row As DataGridViewRow In DataGridView1.Rows
            If row.Tag = -1 Then total += 1
        Next
        Return total
    End Function
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit


        ' Acts on the current cell rather than on e. A column without a Tag falls through as 0.
        Select Case CInt(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).Tag)
            Case TypeOfField.SystemDate
                If IsDate(DataGridView1.CurrentCell.Value) Then
                    ' A valid date is rewritten as the short date pattern of the current culture.
                    ' Text that is not a date is left as typed.
                    DataGridView1.CurrentCell.Value = CDate(DataGridView1.CurrentCell.Value).ToString("d")
                End If

            Case TypeOfField.DatePicker

            Case TypeOfField.ZeroFilled
                ' The value is padded to the column's MaxInputLength, for example "42" with length
                ' 6 becomes "000042". An empty cell stays empty.
                If DataGridView1.CurrentCell.Value & "" <> "" Then DataGridView1.CurrentCell.Value = DataGridView1.CurrentCell.Value.ToString.PadLeft(CType(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex), DataGridViewTextBoxColumn).MaxInputLength, "0")

            Case TypeOfField.Increment

        End Select

        ' Runs for every edit, so finishing any cell in a row can fill that row's empty increment
        ' cells.
        SetIncrementValue(e)
    End Sub
    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

        ' Tells the preview which column changed. CurrentCellChanged resets this to -1 when the
        ' row changes.
        LabelWorkSpace1.ChangedColIndex = e.ColumnIndex

        _dataChanged = True
        DrawTotals()

    End Sub
    ''' <summary>
    ''' Index of the row last handed to the preview, or -1 for none or the new-row placeholder.
    ''' </summary>
    Dim _lastRow As Integer = -1
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged

        If DataGridView1.CurrentCell Is Nothing Then
            Exit Sub
        End If

        If DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex).IsNewRow Then
            _lastRow = -1
            LabelWorkSpace1.LabelData(-1, Nothing)
        Else

            ' ChangedColIndex is reset only when the row itself changes. A move within the same
            ' row keeps the column last changed.
            If _lastRow <> DataGridView1.CurrentCell.RowIndex Then
                ' we just changed row
                _lastRow = DataGridView1.CurrentCell.RowIndex
                LabelWorkSpace1.ChangedColIndex = -1
                LabelWorkSpace1.LabelData(DataGridView1.CurrentCell.RowIndex, DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex))

            End If
        End If

        ' The current row is handed to the preview on every change of current cell, not only when
        ' the row changes.
        LabelWorkSpace1.LabelData(DataGridView1.CurrentCell.RowIndex, DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex))
        _lastRow = DataGridView1.CurrentCell.RowIndex


    End Sub
    ''' <summary>
    ''' Rebuilds _labelImages and _multiLabelImages from scratch on each run. For every
    ''' non-placeholder row whose Tag converts to True, the row is loaded into the preview and the
    ''' print-size bitmap is saved. Multi-label stock also gets a second, hidden workspace loaded
    ''' with the sibling design, and each row is rendered a second time through it.
    ''' </summary>
    Public Sub GenerateLabels()

        Me.Cursor = Cursors.WaitCursor

        _labelImages = New List(Of String)
        _multiLabelImages = New List(Of String)
        Dim multiPanel As LabelWorkSpace

        If CType(_stock.Item("Multiplelabel"), Boolean) Then
            multiPanel = New LabelWorkSpace
            multiPanel.Name = "multi"
            multiPanel.LoadDesign(_service.GetMulSiblingDesignID(_designID))
            ' LoadDesign makes the sibling the open design; the design opened stays so.
            Common._designID = _designID
        End If
        For Each row As DataGridViewRow In DataGridView1.Rows
            If Not row.IsNewRow And CType(row.Tag, Boolean) Then
                LabelWorkSpace1.LabelData(row.Index, DataGridView1.Rows(row.Index))
                ' Files are named by row index, for example row 3 becomes MELTELIOLABEL-3.BMP. A
                ' later run overwrites files with the same index.
                Dim labelImagePath As String = _localDataPath & "MELTELIOLABEL" & "-" & row.Index & ".BMP"

                LabelWorkSpace1.PrintSizeLabelBitmap.Save(labelImagePath)
                _labelImages.Add(labelImagePath)

                ' A design that is not part of a set, such as one given multi-label stock in the
                ' print step, has no sibling and so no extra labels.
                If CType(_stock.Item("Multiplelabel"), Boolean) AndAlso multiPanel.ElementTable IsNot Nothing Then

                    multiPanel.LabelData(row.Index, DataGridView1.Rows(row.Index))
                    Dim labelImagePath2 As String = _localDataPath & "MELTELIOMULTI" & "-" & row.Index & ".BMP"
                    multiPanel.PrintSizeLabelBitmap.Save(labelImagePath2)
                    _multiLabelImages.Add(labelImagePath2)

                End If
            End If
        Next

        ' The temporary sibling workspace is disposed once every row is rendered.
        If multiPanel IsNot Nothing Then multiPanel.Dispose()
        multiPanel = Nothing

        Me.Cursor = Cursors.Arrow

    End Sub
    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        ' After the colour dialog closes, the parent's first control named "lblInfoTwo" shows the
        ' saved palette name, or "Local Design Palette" when none is saved. The design is then
        ' reloaded and laid out so the new colours show.
        ColorDialog.ShowDialog(Me)
        ColorDialog.Dispose()
        CType(Me.Parent.Controls.Find("lblInfoTwo", True)(0), Label).Text = ReadSetting("PaletteName" & _designID, "Local Design Palette")
        LabelWorkSpace1.LoadDesign(_designID)
        LayoutLabel()
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        ' The default button is No, so pressing Enter does not clear the rows.
        If MessageBox.Show("Clear all rows?", _
                                    "Clear Data", _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Question, _
                                    MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then

            ' Clearing also drops any file connection and saves the store settings as local.
            ' _dataChanged is set so that leaving the page saves the now empty grid.
            _storePath = ""
            _storeType = "Local"
            DataGridView1.Rows.Clear()
            _dataChanged = True
            DataGridView1.ReadOnly = False
            butSave.Visible = True
            lblDataStatus.Text = "Enter Label Data"

            WriteSetting("StoreType" & _designID.ToString, _storeType)
            WriteSetting("StorePath" & _designID.ToString, _storePath)

        End If


    End Sub
    Private Sub butConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butConnect.Click

        ' The button's text is the connection state: "Connect" while local, "Unconnect" while
        ' linked to a file.
        Select Case butConnect.Text
            Case "Connect"
                ' connect to a file
                If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                    If File.Exists(OpenFileDialog1.FileName) Then
                        _storePath = OpenFileDialog1.FileName
                        ' _storeType must be "File" before LoadData, so the rows come from the
                        ' chosen file. _dataChanged is cleared because file data is never saved
                        ' back.
                        _storeType = "File"
                        LoadData(False)
                        _dataChanged = False

                        DataGridView1.ReadOnly = True
                        butSave.Visible = False

                        WriteSetting("StoreType" & _designID.ToString, _storeType)
                        WriteSetting("StorePath" & _designID.ToString, _storePath)
                        butConnect.Text = "Unconnect"
                        lblDataStatus.Text = "Connected to Read-Only Data Source"
                    Else
                        MessageBox.Show("Can't find file")
                    End If

                End If

            Case "Unconnect"
                ' The settings and _storeType go back to local and the grid is emptied. The
                ' preview is then given row 0.
                WriteSetting("StoreType" & _designID.ToString, "Local")
                WriteSetting("StorePath" & _designID.ToString, "")
                _storeType = "Local"
                DataGridView1.Rows.Clear()
                DataGridView1.ReadOnly = False
                butSave.Visible = True
                butConnect.Text = "Connect"
                lblDataStatus.Text = "Enter Label Data"
                SetFirstCell()
                LabelWorkSpace1.LabelData(0, DataGridView1.Rows(0))

        End Select

    End Sub
    Private Sub butImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImport.Click


        ' Import reads the file the way Connect does: _storeType is "File" only for the LoadData
        ' call. It is then set back to "Local", so the rows become editable local data and, being
        ' marked changed, are saved when the page is left.
        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If File.Exists(OpenFileDialog1.FileName) Then
                _storePath = OpenFileDialog1.FileName
                _storeType = "File"
                LoadData(False)
                _storeType = "Local"
                _dataChanged = True

                DataGridView1.ReadOnly = False
                butSave.Visible = True

                lblDataStatus.Text = "Working with Imported Data"

                WriteSetting("StoreType" & _designID.ToString, _storeType)
                WriteSetting("StorePath" & _designID.ToString, _storePath)

            Else
                MessageBox.Show("Can't find file")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Having a handler stops the grid from showing its own error dialog for a cell value it cannot
    ''' convert. The error is ignored.
    ''' </summary>
    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
    End Sub
    Private Sub DataGridView1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGridView1.Paint

        If _customerID = Nothing Then
            Exit Sub
        End If


    End Sub
    Private Sub DataGridView1_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowLeave

        ' A row left with uncommitted edits marks the data as changed.
        If DataGridView1.IsCurrentRowDirty Then _dataChanged = True

    End Sub

    Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click

        Me.Cursor = Cursors.WaitCursor

        Business.SaveDesignData(_designID, DataGridView1)
        _dataChanged = False

        Me.Cursor = Cursors.Default

    End Sub
    Private Sub DataGridView1_RowValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowValidated
        ' Any row that passes validation marks the data as changed, even one that was only
        ' visited.
        _dataChanged = True
    End Sub
    ''' <summary>
    ''' Case-insensitive substring search over every cell of every real row. Each cell's selection
    ''' is reset, and every match is selected. The first match in row-then-column order becomes the
    ''' current cell, which also moves the preview to that row. For example, "smi" matches "Smith".
    ''' </summary>
    Private Sub Search()

        DataGridView1.CurrentCell = Nothing

        For Each row As DataGridViewRow In DataGridView1.Rows
            For Each col As DataGridViewColumn In DataGridView1.Columns
                If row.IsNewRow Then
                    Exit For
                Else
                    row.Cells(col.Index).Selected = False
                    If InStr(Convert.ToString(row.Cells(col.Index).Value), txtSearch.Text, CompareMethod.Text) Then
                        If DataGridView1.CurrentCell Is Nothing Then
                            DataGridView1.CurrentCell = row.Cells(col.Index)
                        End If
                        row.Cells(col.Index).Selected = True

                    End If
                End If
            Next

        Next

    End Sub
    Private Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress

        ' The Enter key is replaced by a null character so the box does not process it further,
        ' and the search runs instead.
        If e.KeyChar = ControlChars.Cr Then
            e.KeyChar = ControlChars.NullChar
            Search()
        End If

    End Sub
    ''' <summary>
    ''' Each time the page is shown again, the preview is refreshed from the selected row.
    ''' </summary>
    Private Sub Design_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        SetFirstCell()
    End Sub
    ''' <summary>
    ''' For each auto-increment column, an empty cell in the edited row gets the service's next
    ''' number for this design and column, padded with zeros to MaxInputLength. For example, 7 with
    ''' length 4 becomes "0007". This happens only once the row's first cell has a value, and a cell
    ''' that already has a number is left alone.
    ''' </summary>
    Private Sub SetIncrementValue(ByVal e As Object)

        For Each column As DataGridViewColumn In DataGridView1.Columns
            If column.Tag = TypeOfField.Increment Then
                If DataGridView1.Rows(e.RowIndex).Cells(column.Name).Value Is Nothing Then
                    If Not DataGridView1.Rows(e.RowIndex).Cells(0).Value Is Nothing Then
                        Dim maxLen As Integer = CType(column, DataGridViewTextBoxColumn).MaxInputLength
                        DataGridView1.Rows(e.RowIndex).Cells(column.Name).Value = _service.GetNextIncrement(_designID, column.Index).ToString.PadLeft(maxLen, "0")
                    End If

                End If

            End If
        Next

    End Sub
    Private Sub chkPrintAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPrintAll.CheckedChanged
        ' Any half-made shift range is dropped when Print All changes.
        _shift = 0
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' CInt(True) is -1 in VB, so checking "Print All" tags every data row -1 (selected)
            ' and unchecking tags it 0; the new-row placeholder is not a label. Row.Tag = -1 is the
            ' print-selection marker that CountRowsToPrint, RowPostPaint and the header clicks all
            ' test for.
            If Not row.IsNewRow Then row.Tag = CInt(chkPrintAll.Checked)
        Next
        DataGridView1.Invalidate()
        DrawTotals()
    End Sub
    ''' <summary>
    ''' Toggles a row's print tag on a plain click. A shift-click stores an anchor. The next click
    ''' while the anchor is waiting tags every row from the anchor to that row, in either direction,
    ''' and then resets the state. For example, shift-click row 2 then row 5 tags rows 2 to 5.
    ''' Ranges only ever set tags, never clear them.
    ''' </summary>
    Private Sub DataGridView1_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

        ' The click's own row selection is removed, because the print choice is kept in Tag, not
        ' in the grid selection.
        DataGridView1.Rows(e.RowIndex).Selected = False

        ' ModifierKeys is the shared Control property, read here through the late-bound sender.
        If sender.ModifierKeys = Keys.Shift Then
            If _shift = 0 Then
                _shift = 1
            End If
        End If

        Select Case _shift

            Case 1
                _shift = 2
                _shiftBegin = e.RowIndex
                DataGridView1.Rows(e.RowIndex).Tag = -1
                ' Invalidate repaints the rows so RowPostPaint draws or removes the print icons.
                DataGridView1.Invalidate()


            Case 2
                If _shiftBegin > e.RowIndex Then
                    ' shift moved up
                    For i = _shiftBegin To e.RowIndex Step -1
                        DataGridView1.Rows(i).Tag = -1
                    Next

                Else
                    ' shift moved down
                    For i = _shiftBegin To e.RowIndex
                        DataGridView1.Rows(i).Tag = -1
                    Next

                End If

                DataGridView1.Invalidate()
                _shift = 0

            Case Else
                If DataGridView1.Rows(e.RowIndex).Tag = -1 Then
                    DataGridView1.Rows(e.RowIndex).Tag = 0
                Else
                    DataGridView1.Rows(e.RowIndex).Tag = -1
                End If
                _shift = 0

        End Select
        DrawTotals()
    End Sub
    Private Sub DataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseClick
        ' Mono gives the page its focus back after a dialog only through a window manager, and a
        ' click in a grid of an unfocused page does not focus it, so typed keys would go nowhere.
        If Not DataGridView1.ContainsFocus Then DataGridView1.Focus()
        ' A row-header click raises MouseClick, and on .NET RowHeaderMouseClick as well (Mono never
        ' raises that one), so it reaches the header handler from here alone.
        Dim hit As DataGridView.HitTestInfo = DataGridView1.HitTest(e.X, e.Y)
        ' The made-up event args carry column -1, the row-header column.
        If hit.Type = DataGridViewHitTestType.RowHeader Then DataGridView1_RowHeaderMouseClick(sender, New DataGridViewCellMouseEventArgs(-1, hit.RowIndex, e.X, e.Y, e))
    End Sub
    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint


        ' The new-row placeholder gets no print icon or number.
        If DataGridView1.Rows(e.RowIndex).IsNewRow Then
            Exit Sub
        End If

        ' The print icon is drawn at offset 20 for rows tagged -1. The 1-based row number is drawn
        ' at offset 40 (row index 0 shows "1").
        If DataGridView1.Rows(e.RowIndex).Tag = -1 Then
            e.Graphics.DrawImage(My.Resources.Print, New Point(e.RowBounds.X + 20, e.RowBounds.Y + 5))
        End If

        Using brush As New System.Drawing.SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)
            e.Graphics.DrawString((e.RowIndex + 1), DataGridView1.DefaultCellStyle.Font, brush, e.RowBounds.Location.X + 40, e.RowBounds.Location.Y + 4)

        End Using

    End Sub
    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing

        ' The grid reuses its editing control across edits, so the handler is removed before it is
        ' added again to keep exactly one attached.
        RemoveHandler DataGridView1.EditingControl.KeyPress, AddressOf HandleKeyStrokes
        AddHandler DataGridView1.EditingControl.KeyPress, AddressOf HandleKeyStrokes
        ' Mono does not hand the column's MaxInputLength to the editing TextBox.
        If TypeOf e.Control Is TextBox Then CType(e.Control, TextBox).MaxLength = CType(DataGridView1.CurrentCell.OwningColumn, DataGridViewTextBoxColumn).MaxInputLength

    End Sub
    ''' <summary>
    ''' Filters typed characters by the current column's Tag: digits only, or forced to upper or
    ''' lower case. Backspace always passes, so text can be deleted in any column.
    ''' </summary>
    Private Sub HandleKeyStrokes(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        If e.KeyChar = ControlChars.Back Then Exit Sub

        Select Case CInt(DataGridView1.Columns(DataGridView1.CurrentCell.ColumnIndex).Tag)
            Case TypeOfField.NumericOnly
                ' A key that is not a digit is replaced with a null character.
                If Not IsNumeric(e.KeyChar) Then e.KeyChar = ControlChars.NullChar
            Case TypeOfField.UpperCase
                e.KeyChar = UCase(e.KeyChar)
            Case TypeOfField.LowerCase
                e.KeyChar = LCase(e.KeyChar)
        End Select

    End Sub

    ''' <summary>
    ''' Passes the workspace's click on a label element up to whatever hosts this page.
    ''' </summary>
    Private Sub LabelWorkSpace1_LabelPanelClicked(ByVal element As element) Handles LabelWorkSpace1.LabelPanelClicked
        RaiseEvent LabelPanelClicked(element)
    End Sub

    ''' <summary>
    ''' Passes the workspace's Delete key up to whatever hosts this page.
    ''' </summary>
    Private Sub LabelWorkSpace1_DeletePressed() Handles LabelWorkSpace1.DeletePressed
        RaiseEvent DeletePressed()

    End Sub

    ''' <summary>
    ''' Saves every column's width, in column order, as one comma-separated setting per design, for
    ''' example "120,96,240". LoadColumnWidths reads it back by position.
    ''' </summary>
    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged

        Dim columnData As New List(Of String)
        For Each col As DataGridViewColumn In DataGridView1.Columns
            columnData.Add(col.Width)
        Next

        WriteSetting("ColumnWidths" & _designID, String.Join(",", columnData.ToArray))

    End Sub
    Private Sub LoadColumnWidths()

        Dim i As Integer
        ' An unsaved setting gives "", which splits to one empty entry that is skipped, so the
        ' widths from LoadSchema stay.
        Dim widths As String = ReadSetting("ColumnWidths" & _designID, "")

        For Each width As String In widths.Split(",")
            If width = "" Then Continue For
            ' A saved list can hold more entries than the design now has columns.
            If i >= DataGridView1.Columns.Count Then Exit For

            ' Entries are applied by position. Each assignment raises ColumnWidthChanged, which
            ' rewrites the setting with the current widths.
            DataGridView1.Columns(i).Width = width
            i += 1

        Next

    End Sub
End Class
