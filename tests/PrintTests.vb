Imports System.Drawing.Printing

''' <summary>Job 15: the print step lays the selected rows out on sheets of the stock.</summary>
Module PrintTests
    Public Sub SelectedRowsPrintOnSheetsOfLabelsPerPage()
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllLines(Common._localDataPath & "5.dat", Enumerable.Range(1, 9).Select(Function(i) "CLIENT" & i & "~" & i & "~J. Carter").ToArray)
        Dim crumbs As Crumbs = SignIn(5, 1002)
        Dim design As Design = DesignTests.Open(crumbs, 5)
        design.chkPrintAll.Checked = True
        crumbs.butCrumb3.PerformClick()
        Dim print As LabelPrint = crumbs.Controls.OfType(Of LabelPrint).Single
        Equal(9, Common._labelImages.Count, "label images")
        Equal("7", print.lblCount.Text, "labels per sheet of 6321-00-CLCOM")
        Dim sheets As New Sheets
        print._document.PrintController = sheets
        print.PrintPages()
        Equal(2, sheets.Pages, "sheets for 9 labels")
        print._document.PrintController = New StandardPrintController
        Answer("OK", "Yes")
        print.Print()
        Equal(9, CInt(Common._printTotals.Rows(0)("Prints")), "printed labels logged against the credits")
        crumbs.butCrumb2.PerformClick()
        Check(print.IsDisposed, "back to step 2 closes the print step")
    End Sub

    ''' <summary>Takes the printed pages as bitmaps; no printer is needed.</summary>
    Private Class Sheets
        Inherits PrintController
        Public Pages As Integer

        Public Overrides Function OnStartPage(ByVal document As PrintDocument, ByVal e As PrintPageEventArgs) As Graphics
            Pages += 1
            Return Graphics.FromImage(New Bitmap(1100, 850))
        End Function
    End Class
End Module
