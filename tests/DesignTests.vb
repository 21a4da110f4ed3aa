''' <summary>Jobs 2, 9, 10 and 12: staff's customer, opening a design, entering data, print rows.</summary>
Module DesignTests
    Friend Function Open(ByVal crumbs As Crumbs, ByVal designID As Integer) As Design
        Raise(SplashOf(crumbs).panLabels.Controls.Find(designID, False)(0), "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Enter))
        ' The design step must paint and settle, as it does in the host's message loop.
        Pump(300)
        Return crumbs.Controls.OfType(Of Design).Single
    End Function

    Public Sub StaffPickTheCustomerInTheCustomersDialog()
        Answer("OK")
        Dim crumbs As Crumbs = SignIn(4, 1003)
        Equal(1001, Common._customerID, "customer picked (the first listed)")
        Equal("Account: ACME-001 - Acme Medical Clinic", crumbs.lblInfoTwo.Text, "customer shown")
    End Sub

    Public Sub OpeningADesignBuildsTypedColumnsStockElementsAndPreview()
        Dim crumbs As Crumbs = SignIn(2, 1001)
        Dim design As Design = Open(crumbs, 1)
        Dim grid As DataGridView = design.DataGridView1
        Equal("Last Name,First Name,Chart No,Year,Visit,Department,Date", String.Join(",", grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name)), "columns")
        Equal("5,0,9,4,11,12,7", String.Join(",", grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) CInt(c.Tag))), "field types")
        Check(grid.Columns("Visit").ReadOnly, "auto increment is read-only")
        Equal(3, CType(grid.Columns("Department"), DataGridViewComboBoxColumn).DataSource.Length, "lookup items")
        Equal(160, grid.Columns("Last Name").Width, "width from MaxLength")
        Equal("6321-00-CLCOM", Common._stock("ModelNo"), "stock of a single design")
        Equal("Palette: Default TAB", Common.ReadSetting("PaletteName1", ""), "palette")
        Check(design.lblTotals.Text.StartsWith("Total Rows: 0  |  Selected for Print: 0  |  Available Label Prints Left: 0"), design.lblTotals.Text)
        crumbs.butCrumb1.PerformClick()
        Open(crumbs, 2)
        Equal("6380-00-CLCOM", Common._stock("ModelNo"), "stock of a multiple-label design")
    End Sub

    Public Sub EnteredDataIsFilteredFilledPreviewedSearchedSavedAndCleared()
        Dim design As Design = Open(SignIn(2, 1001), 1)
        Dim grid As DataGridView = design.DataGridView1
        Dim Type = Sub(column As String, text As String)
                       grid.CurrentCell = grid.Rows(0).Cells(column)
                       grid.BeginEdit(True)
                       grid.EditingControl.Text = text
                       grid.EndEdit()
                   End Sub
        grid.CurrentCell = grid.Rows(0).Cells("Year")
        grid.BeginEdit(True)
        Dim key As New KeyPressEventArgs("x"c)
        Raise(grid.EditingControl, "OnKeyPress", key)
        Equal(Chr(0), key.KeyChar, "letter in a numeric field")
        grid.CancelEdit()
        Type("Last Name", "JONES")
        Type("First Name", "Bob")
        Equal("00001", grid.Rows(0).Cells("Visit").Value, "auto increment")
        Type("Chart No", "42")
        Equal("00000042", grid.Rows(0).Cells("Chart No").Value, "zero fill")
        ' The angled first name starts at Left 590, baseline 170 (1180, 276 in print pixels).
        Dim label As Bitmap = design.LabelWorkSpace1.PrintSizeLabelBitmap
        Dim ink As Integer = (From x In Enumerable.Range(1180, 150), y In Enumerable.Range(276, 90) Where label.GetPixel(x, y).A > 0 AndAlso label.GetPixel(x, y).R < 100).Count
        Check(ink > 50, "preview shows the first name typed in the row")
        design.txtSearch.Text = "0000004"
        Raise(design.txtSearch, "OnKeyPress", New KeyPressEventArgs(Chr(13)))
        Equal(2, grid.CurrentCell.ColumnIndex, "search finds the chart number")
        design.butSave.PerformClick()
        Check(File.ReadAllText(Common._localDataPath & "1.dat").StartsWith("JONES~Bob~00000042~~00001~"), "saved row")
        Answer("Yes")
        design.btnClear.PerformClick()
        Equal(1, grid.RowCount, "rows after clear (the new row)")
    End Sub

    Public Sub RowHeaderClicksAndPrintAllSelectRowsAndCountCredits()
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllLines(Common._localDataPath & "5.dat", New String() {"ADAMS~1~J. Carter", "BAKER~2~A. Lopez", "CLARK~3~J. Carter"})
        Dim design As Design = Open(SignIn(5, 1002), 5)
        Dim grid As DataGridView = design.DataGridView1
        Dim click = Sub(row As Integer) Raise(grid, "OnRowHeaderMouseClick", New DataGridViewCellMouseEventArgs(-1, row, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)))
        click(1)
        Equal(1, design.CountRowsToPrint, "one row clicked")
        click(1)
        Equal(0, design.CountRowsToPrint, "clicked again")
        design.chkPrintAll.Checked = True
        Equal(3, design.CountRowsToPrint, "print all")
        Check(design.lblTotals.Text.Contains("Available Label Prints Left: 49"), design.lblTotals.Text)
        Equal(Color.Red, design.lblTotals.ForeColor, "few credits left")
    End Sub
End Module
