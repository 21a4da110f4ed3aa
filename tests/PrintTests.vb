Imports System.Drawing.Printing

''' <summary>Job 15: the print step lays the selected rows out on sheets of the stock.</summary>
Module PrintTests
    ''' <summary>
    ''' Writes `rows` lines to the design's .dat file before signing in, so the design opens with
    ''' them. It then ticks print-all and goes to step 3 through the third crumb. For example, 2
    ''' rows gives "CLIENT1~1~J. Carter" and "CLIENT2~2~J. Carter".
    ''' </summary>
    Private Function PrintStep(ByVal contact As Integer, ByVal customer As Integer, ByVal designID As Integer, ByVal rows As Integer) As Crumbs
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllLines(Common._localDataPath & designID & ".dat", Enumerable.Range(1, rows).Select(Function(i) "CLIENT" & i & "~" & i & "~J. Carter").ToArray)
        Dim crumbs As Crumbs = SignIn(contact, customer)
        DesignTests.Open(crumbs, designID).chkPrintAll.Checked = True
        crumbs.butCrumb3.PerformClick()
        Return crumbs
    End Function

    Public Sub SelectedRowsPrintOnSheetsInsideTheLabelOutlines()
        Dim crumbs As Crumbs = PrintStep(5, 1002, 5, 9)
        Dim print As LabelPrint = crumbs.Controls.OfType(Of LabelPrint).Single
        Equal(9, Common._labelImages.Count, "label images")
        Equal("7", print.lblCount.Text, "labels per sheet of 6321-00-CLCOM")
        Dim sheets As New Sheets
        print._document.PrintController = sheets
        Dim heights As New List(Of Integer)
        ' At each page, this records the height of the private _activeSheet bitmap, read through
        ' reflection, so the two sheets can be compared.
        AddHandler print._document.PrintPage, Sub() heights.Add(CType(GetType(LabelPrint).GetField("_activeSheet", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(print), Bitmap).Height)
        print.PrintPages()
        ' 9 labels at 7 a sheet take 2 sheets: 7 on the first and 2 on the second.
        Equal(2, sheets.Pages.Count, "sheets for 9 labels")
        Equal(heights(0), heights(1), "height of the second sheet")
        ' In hundredths of an inch the outline of slot n is at 76, 52 + 109 n, 965 wide and 102 high.
        Dim slot = Function(x As Integer, y As Integer) Enumerable.Range(0, 7).Where(Function(n) New Rectangle(72, 48 + 109 * n, 973, 110).Contains(x, y)).DefaultIfEmpty(-1).First
        ' Samples every second pixel of the 1100 by 850 first page. A pixel counts as ink when it
        ' isn't transparent and R + G + B is under 600, so near-white is ignored.
        Dim ink = (From x In Enumerable.Range(0, 550), y In Enumerable.Range(0, 425) Let c = sheets.Pages(0).GetPixel(x * 2, y * 2)
                   Where c.A > 0 AndAlso CInt(c.R) + c.G + c.B < 600 Select slot(x * 2, y * 2)).ToList
        Check(ink.Contains(0) AndAlso ink.Contains(6), "labels in the first and the last slot")
        Check(Not ink.Contains(-1), "nothing printed outside the label outlines")
        ' Multi-label stock chosen here, for rows that were laid out without extra labels.
        print.cmbStock.Text = "6380-00-CLCOM"
        Answer("Yes")
        print.butLoadSettings.PerformClick()
        print._document.PrintController = New StandardPrintController
        Answer("OK", "Yes")
        print.Print()
        ' All 9 rows are logged as prints in the first row of the totals table.
        Equal(9, CInt(Common._printTotals.Rows(0)("Prints")), "printed labels logged against the credits")
        crumbs.butCrumb2.PerformClick()
        Check(print.IsDisposed, "back to step 2 closes the print step")
        crumbs.Controls.OfType(Of Design).Single.chkPrintAll.Checked = True
        crumbs.butCrumb3.PerformClick()
        ' Returning to step 2 and forward again rebuilds the print step, and the stock chosen
        ' above now gives 4 labels a sheet.
        Equal("4", crumbs.Controls.OfType(Of LabelPrint).Single.lblCount.Text, "the stock chosen, for a design outside a set")
    End Sub

    Public Sub MultipleLabelSheetsKeepTheOpenedDesign()
        ' Design 2 is opened with a single row, for contact 2 of customer 1001.
        Dim crumbs As Crumbs = PrintStep(2, 1001, 2, 1)
        Equal(1, Common._multiLabelImages.Count, "the sibling's label")
        Equal(2, Common._designID, "the design printed and logged")
        ' Printed on the PDF printer, where a freed sheet ends the program.
        crumbs.Controls.OfType(Of LabelPrint).Single.PrintPages()
        crumbs.butCrumb2.PerformClick()
        Equal("Design Name: Legal Folder", crumbs.lblInfoOne.Text, "back to the design")
        Equal("CLIENT1", crumbs.Controls.OfType(Of Design).Single.DataGridView1.Rows(0).Cells(0).Value, "with its own rows")
    End Sub

    Public Sub PrintStepNeedsPrintCredits()
        Answer("OK")
        ' 60 rows exceed the 52 credits the runner gives customer 1002, while the 9 rows of the
        ' first test fit. The OK is queued first because the message appears inside the step.
        Dim crumbs As Crumbs = PrintStep(5, 1002, 5, 60)
        Check(Seen.Last.StartsWith("You don't have enough print credits for this batch of labels."), Seen.Last)
        Check(Not crumbs.Controls.OfType(Of LabelPrint).Any, "no print step")
    End Sub

    Public Sub EveryPrintOfASessionIsOnThePrintersPaper()
        ' Two print steps in one session each must report letter paper, not only the first.
        For Each visit As Integer In {1, 2}
            Dim print As LabelPrint = PrintStep(5, 1002, 5, 1).Controls.OfType(Of LabelPrint).Single
            Dim sheets As New Sheets
            print._document.PrintController = sheets
            Answer("OK", "Yes")
            print.Print()
            ' The paper .ci/run gives the PDF printer.
            Equal(PaperKind.Letter, sheets.Paper.Kind, "paper of print " & visit)
        Next
    End Sub

    ''' <summary>Takes the printed pages as bitmaps of a letter sheet across, 100 pixels an inch.</summary>
    Private Class Sheets
        Inherits PrintController
        ''' <summary>
        ''' One bitmap per started page. Paper is overwritten at each page, so after printing it
        ''' holds the last page's paper size.
        ''' </summary>
        Public Pages As New List(Of Bitmap)
        Public Paper As PaperSize

        ''' <summary>
        ''' Draws each page into a new 1100 by 850 bitmap at 100 dpi, that is 11 by 8.5 inches. One
        ''' pixel is then one hundredth of an inch, the unit the slot rectangles use.
        ''' </summary>
        Public Overrides Function OnStartPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs) As Graphics
            Paper = e.PageSettings.PaperSize
            Pages.Add(New Bitmap(1100, 850))
            Pages.Last.SetResolution(100, 100)
            Return Graphics.FromImage(Pages.Last)
        End Function
    End Class
End Module
