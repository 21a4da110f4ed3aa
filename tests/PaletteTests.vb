''' <summary>Job 14: the colour palette dialog.</summary>
Module PaletteTests
    Private Function Items(ByVal colors As Colors) As List(Of ColorItem)
        Return colors.panColors.Controls.OfType(Of ColorItem).ToList
    End Function

    Public Sub PaletteIsViewedEditedReloadedImportedAndPublished()
        Dim crumbs As Crumbs = SignIn(3, 1001)
        SplashOf(crumbs).panCatalog.Controls.OfType(Of Button).First(Function(b) b.Text = "My Labels").PerformClick()
        DesignTests.Open(crumbs, 1)
        Dim dialog As New ColorDialog
        dialog.Show()
        Dim colors As Colors = dialog.Colors1
        Equal(3, colors.cmbColorPalette.Items.Count, "brand palettes")
        Equal(10, Items(colors).Count, "Number colours shown first")
        colors.radLetter.Checked = True
        Equal("A", Items(colors)(0).lblMatchKey.Text, "Letter colours")
        Items(colors)(0).nupRed.Value = 17
        colors.radNumber.Checked = True
        Equal(17, Common._colorMap.Select("ColorType='Letter' AND MatchString='A'")(0)("BackColorR"), "edited colour kept")

        colors.cmbColorPalette.SelectedIndex = colors.cmbColorPalette.FindStringExact("DataFile (default)")
        Answer("Yes")
        colors.btnLoadDefault.PerformClick()
        Equal("Palette: Default DataFile", colors.lblStatus.Text, "brand default loaded")

        colors.OpenFileDialog1.FileName = Path.Combine(Root, "tests", "data", "Chart.col")
        Answer("Open")
        colors.btnImport.PerformClick()
        Equal(" Palette: Imported TQ7 Design Specific", colors.lblStatus.Text, "imported .col")
        Equal(255, Common._colorMap.Rows(2)("BackColorR"), "third colour of the file")

        colors.btnPublish.PerformClick()
        Check(colors.chkSharedPalette.Checked, "shared palette in use")
        Check(Common._service.GetDesign(1).Rows(0)("Color").ToString.Contains("Import"), "published to the design")

        Raise(dialog.lnkDownloadRainbow, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(dialog.lnkDownloadRainbow.Links(0)))
    End Sub
End Module
