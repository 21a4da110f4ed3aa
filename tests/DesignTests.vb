''' <summary>Jobs 2, 9, 10 and 12: staff's customer, opening a design, entering data, print rows.</summary>
Module DesignTests
    Friend Function Open(ByVal crumbs As Crumbs, ByVal designID As Integer) As Design
        ' Controls.Find takes the integer ID as the thumbnail's name.
        Raise(SplashOf(crumbs).panLabels.Controls.Find(designID, False)(0), "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Enter))
        ' The design step must paint and settle, as it does in the host's message loop.
        Pump(300)
        ' Single throws if opening added no Design, or more than one, so a failed open shows up
        ' here rather than as a later null reference.
        Return crumbs.Controls.OfType(Of Design).Single
    End Function

    ''' <summary>The middle of a grid cell; column -1 is the row header.</summary>
    Friend Function Cell(ByVal grid As DataGridView, ByVal column As Integer, ByVal row As Integer) As Point
        ' For column -1 the whole row's rectangle is used, and an x offset of 10 lands in its row
        ' header. For a cell the point is its centre: a cell at X 100, Y 22, 80 wide and 20 high
        ' gives (140, 32). A cell that is not displayed has an empty rectangle, which gives
        ' roughly (0, 0).
        Dim bounds As Rectangle = If(column < 0, grid.GetRowDisplayRectangle(row, False), grid.GetCellDisplayRectangle(column, row, False))
        Return New Point(bounds.X + If(column < 0, 10, bounds.Width \ 2), bounds.Y + bounds.Height \ 2)
    End Function

    Friend Function OpenChart() As Design
        ' The folder is created first because WriteAllText fails when it is missing. The one
        ' tilde-separated row fills design 1's seven fields in column order, so the opened grid
        ' starts with data.
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllText(Common._localDataPath & "1.dat", "SMITH~John~00012345~2026~00001~Oncology~12/15/2026")
        Return Open(SignIn(2, 1001), 1)
    End Function

    Public Sub StaffPickTheCustomerInTheCustomersDialog()
        ' A window-close request first, as Alt+F4 or a window manager's close sends it.
        Dim request As New Timer With {.Interval = 100}
        ' The timer is started before SignIn, so it is already polling every 100 ms while SignIn
        ' shows the Customers dialog.
        AddHandler request.Tick, Sub()
                                     Dim dialog As Customers = Application.OpenForms.OfType(Of Customers).SingleOrDefault
                                     ' Ticks that come before the dialog exists, or while it is
                                     ' hidden, do nothing and leave the timer running.
                                     ' SingleOrDefault throws if two Customers forms are open.
                                     If dialog Is Nothing OrElse Not dialog.Visible Then Exit Sub
                                     request.Stop()
                                     dialog.Close()
                                     ' "OK" is queued only after the close, so it is held for the
                                     ' window that follows the Customers dialog.
                                     Answer("OK")
                                 End Sub
        request.Start()
        Dim crumbs As Crumbs = SignIn(4, 1003)
        ' Closing the dialog without a choice has to leave the first listed customer, 1001,
        ' picked.
        Equal(1001, Common._customerID, "customer picked (the first listed)")
        Equal("Account: ACME-001 - Acme Medical Clinic", crumbs.lblInfoTwo.Text, "customer shown")
    End Sub

    Public Sub OpeningADesignBuildsTypedColumnsStockElementsAndPreview()
        Dim crumbs As Crumbs = SignIn(2, 1001)
        Dim design As Design = Open(crumbs, 1)
        Dim grid As DataGridView = design.DataGridView1
        Equal("Last Name,First Name,Chart No,Year,Visit,Department,Date", String.Join(",", grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name)), "columns")
        ' Tag holds each field's type as an integer, in the same column order as the names above.
        Equal("5,0,9,4,11,12,7", String.Join(",", grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) CInt(c.Tag))), "field types")
        Check(grid.Columns("Visit").ReadOnly, "auto increment is read-only")
        Equal(3, CType(grid.Columns("Department"), DataGridViewComboBoxColumn).Items.Count, "lookup items")
        ' 160 pixels is the width expected for Last Name, whose length limit is the 20 letters
        ' checked in TypedKeysFollowTheFieldTypeAndLength.
        Equal(160, grid.Columns("Last Name").Width, "width from MaxLength")
        Equal("6321-00-CLCOM", Common._stock("ModelNo"), "stock of a single design")
        Equal(15, design.LabelWorkSpace1.ElementTable.Rows.Count, "elements")
        Check(design.LabelWorkSpace1.lblNewRow.Visible, "the empty preview's text")
        Equal("Palette: Default TAB", Common.ReadSetting("PaletteName1", ""), "palette")
        ' StartsWith is used because the totals text continues after the credits, for example with
        ' the current field length.
        Check(design.lblTotals.Text.StartsWith("Total Rows: 0  |  Selected for Print: 0  |  Available Label Prints Left: 500"), design.lblTotals.Text)
        ' The first crumb goes back to the catalog, which is needed before design 2's thumbnail
        ' can be found. Opening design 2 must then replace the stock set by design 1.
        crumbs.butCrumb1.PerformClick()
        Open(crumbs, 2)
        Equal("6380-00-CLCOM", Common._stock("ModelNo"), "stock of a multiple-label design")
    End Sub

    Public Sub EnteredRowIsFilledPreviewedAndSaved()
        Dim design As Design = Open(SignIn(2, 1001), 1)
        Dim grid As DataGridView = design.DataGridView1
        ' Each entry makes the cell current, starts an edit, writes into the editing control and
        ' ends the edit, so the grid's end-of-edit handling runs as it would for typed text.
        Dim enter = Sub(column As String, text As String)
                        grid.CurrentCell = grid.Rows(0).Cells(column)
                        grid.BeginEdit(True)
                        grid.EditingControl.Text = text
                        grid.EndEdit()
                    End Sub
        enter("Last Name", "JONES")
        enter("First Name", "Bob")
        ' Visit is read-only, yet it is filled as soon as the new row gets data: the first row's
        ' auto-increment value is 00001.
        Equal("00001", grid.Rows(0).Cells("Visit").Value, "auto increment")
        grid.CurrentCell = grid.Rows(0).Cells("Chart No")
        ' Starting and ending an edit with no text must leave Chart No empty, because zero fill
        ' only pads a value that exists.
        grid.BeginEdit(True)
        grid.EndEdit()
        Equal("", CStr(grid.Rows(0).Cells("Chart No").Value), "zero fill left without a value")
        enter("Chart No", "42")
        ' 42 is padded on the left with zeros to 8 characters, giving 00000042.
        Equal("00000042", grid.Rows(0).Cells("Chart No").Value, "zero fill")
        ' The angled first name starts at Left 590, baseline 170 (1180, 276 in print pixels).
        Dim label As Bitmap = design.LabelWorkSpace1.PrintSizeLabelBitmap
        ' The loop counts dark pixels in a 150 by 90 box from (1180, 276): not fully transparent
        ' and with red below 100. More than 50 of them means text was drawn there.
        Dim ink As Integer = (From x In Enumerable.Range(1180, 150), y In Enumerable.Range(276, 90) Where label.GetPixel(x, y).A > 0 AndAlso label.GetPixel(x, y).R < 100).Count
        Check(ink > 50, "preview shows the first name typed in the row")
        design.butSave.PerformClick()
        ' Year was never entered, so it saves as an empty field between the two tildes. StartsWith
        ' is used because Department and Date are not checked.
        Check(File.ReadAllText(Common._localDataPath & "1.dat").StartsWith("JONES~Bob~00000042~~00001~"), "saved row")
    End Sub

    Public Sub TypedKeysFollowTheFieldTypeAndLength()
        Dim design As Design = OpenChart()
        Dim grid As DataGridView = design.DataGridView1
        ' Year (column 3) gets the keys first, then Last Name (column 0), with the same keystrokes
        ' each time.
        For Each column As Integer In {3, 0}
            ' The first click makes the cell current, the second edits it.
            Click(grid, Cell(grid, column, 0))
            Click(grid, Cell(grid, column, 0))
            ' In the numeric Year field only "2" and "0" are kept, giving 20. In Last Name the
            ' first three characters are not compared. After them must come exactly the first 17
            ' letters, in upper case, for 20 characters in all.
            Type(grid.FindForm, "2x0abcdefghijklmnopqrstuvwxyz")
            grid.EndEdit()
        Next
        Equal("20", CStr(grid.Rows(0).Cells("Year").Value), "only digits in a numeric field")
        Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZ".Substring(0, 17), CStr(grid.Rows(0).Cells("Last Name").Value).Substring(3), "upper case, no more than the 20 letters of Last Name")
        ' Last Name is still the current cell after the loop, so the totals show its length limit.
        Check(design.lblTotals.Text.Contains("Current Field Length:20"), design.lblTotals.Text)
    End Sub

    Public Sub LookupValueIsPickedFromItsList()
        Dim design As Design = OpenChart()
        Dim grid As DataGridView = design.DataGridView1
        Dim department As Integer = grid.Columns("Department").Index
        Click(grid, Cell(grid, department, 0))
        Click(grid, Cell(grid, department, 0))
        ' The two clicks have opened the cell's combo box, and the item is picked on it directly.
        CType(grid.EditingControl, ComboBox).SelectedItem = "Cardiology"
        grid.EndEdit()
        ' Moving to another cell takes the focus away from the lookup cell, which checks that the
        ' pick is kept when the cell is left.
        Click(grid, Cell(grid, 0, 0))
        Equal("Cardiology", grid.Rows(0).Cells(department).Value, "picked value kept in the row")
        ' The stacked department text (Left 1150, baseline 120) takes the dictionary's CAR colour.
        Dim label As Bitmap = design.LabelWorkSpace1.PrintSizeLabelBitmap
        ' Print pixels are twice the design's coordinates (Left 1150 becomes x 2300). The check
        ' asks for at least one pixel that exactly matches the colour in the searched box.
        Check((From x In Enumerable.Range(2300, 150), y In Enumerable.Range(150, 100) Where label.GetPixel(x, y).ToArgb = Color.FromArgb(200, 0, 0).ToArgb).Any, "department in its colour")
    End Sub

    Public Sub LookupCellLeftWithoutAPickKeepsItsValue()
        Directory.CreateDirectory(Common._localDataPath)
        ' Design 5 has three fields, and the third field of the row for CLARK is empty.
        File.WriteAllLines(Common._localDataPath & "5.dat", New String() {"ADAMS~1~J. Carter", "BAKER~2~A. Lopez", "CLARK~3~"})
        Dim grid As DataGridView = Open(SignIn(5, 1002), 5).DataGridView1
        ' For rows 1 and 2, two clicks open the lookup cell and a click on cell (0, 0) leaves it
        ' with no pick. The existing value must survive, and the empty one must stay empty.
        For Each row As Integer In {1, 2}
            Click(grid, Cell(grid, 2, row))
            Click(grid, Cell(grid, 2, row))
            Click(grid, Cell(grid, 0, 0))
        Next
        Equal("A. Lopez", grid.Rows(1).Cells(2).Value, "a cell's own value")
        Equal("", CStr(grid.Rows(2).Cells(2).Value), "an empty cell")
    End Sub

    Public Sub RowsAndWidthsSavedWithAFieldMoreOpenInTheColumnsThereAre()
        Directory.CreateDirectory(Common._localDataPath)
        ' Both the file's row and the saved widths have one entry more than design 5's three
        ' columns.
        File.WriteAllText(Common._localDataPath & "5.dat", "ADAMS~1~J. Carter~Room 4")
        Common.WriteSetting("ColumnWidths5", "100,60,120,80")
        Dim grid As DataGridView = Open(SignIn(5, 1002), 5).DataGridView1
        ' The fourth field is dropped, so the row holds only the first three values.
        Equal("ADAMS,1,J. Carter", String.Join(",", grid.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)), "row")
        ' Widths are applied by position: column 2 gets 120 and the fourth width, 80, is left
        ' unused.
        Equal(120, grid.Columns(2).Width, "width of the last column")
    End Sub

    Public Sub SearchMakesTheFirstMatchCurrent()
        Dim design As Design = OpenChart()
        ' "0001234" matches inside the chart number 00012345, which sits in column 2.
        design.txtSearch.Text = "0001234"
        ' Chr(13) is Enter, and it starts the search.
        Raise(design.txtSearch, "OnKeyPress", New KeyPressEventArgs(Chr(13)))
        Equal(2, design.DataGridView1.CurrentCell.ColumnIndex, "search finds the chart number")
    End Sub

    Public Sub ClearEmptiesTheGridWhenConfirmed()
        Dim design As Design = OpenChart()
        ' The answer is queued before the click because the confirmation appears during the click.
        Answer("Yes")
        design.btnClear.PerformClick()
        ' Only the grid's new row is left, so RowCount is 1.
        Equal(1, design.DataGridView1.RowCount, "rows after clear (the new row)")
    End Sub

    Public Sub RowHeaderClicksAndPrintAllSelectRowsAndCountCredits()
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllLines(Common._localDataPath & "5.dat", New String() {"ADAMS~1~J. Carter", "BAKER~2~A. Lopez", "CLARK~3~J. Carter"})
        Dim design As Design = Open(SignIn(5, 1002), 5)
        Dim grid As DataGridView = design.DataGridView1
        ' Column -1 places the click in row 1's header. That marks the row by setting its Tag to
        ' -1 and updates the totals; the second click clears the mark again.
        Click(grid, Cell(grid, -1, 1))
        Equal(-1, grid.Rows(1).Tag, "clicked row marked for print")
        Check(design.lblTotals.Text.Contains("Selected for Print: 1"), design.lblTotals.Text)
        Click(grid, Cell(grid, -1, 1))
        Equal(0, design.CountRowsToPrint, "clicked again")
        design.chkPrintAll.Checked = True
        ' With Print All checked, all three rows count, whatever their marks.
        Equal(3, design.CountRowsToPrint, "print all")
        Check(design.lblTotals.Text.Contains("Available Label Prints Left: 49"), design.lblTotals.Text)
        ' After three rows are counted, 49 credits are left, and the totals are shown in red.
        Equal(Color.Red, design.lblTotals.ForeColor, "few credits left")
    End Sub
End Module
