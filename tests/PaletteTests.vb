''' <summary>Job 14: the colour palette dialog.</summary>
Module PaletteTests
    Private Function Items(ByVal colors As Colors) As List(Of ColorItem)
        Return colors.panColors.Controls.OfType(Of ColorItem).ToList
    End Function

    Private Function OpenPalette() As Colors
        ' Contact 3 opens design 1 from "My Labels", so the palette dialog has a current design to
        ' work on.
        Dim crumbs As Crumbs = SignIn(3, 1001)
        SplashOf(crumbs).panCatalog.Controls.OfType(Of Button).First(Function(b) b.Text = "My Labels").PerformClick()
        DesignTests.Open(crumbs, 1)
        Dim dialog As New ColorDialog
        ' Show, not ShowDialog, keeps the test in control, so no answer has to be queued.
        dialog.Show()
        Return dialog.Colors1
    End Function

    Public Sub PaletteIsViewedByTypeAndEdited()
        Dim colors As Colors = OpenPalette()
        Equal(3, colors.cmbColorPalette.Items.Count, "brand palettes")
        Equal(10, Items(colors).Count, "Number colours shown first")
        colors.radLetter.Checked = True
        Equal("A", Items(colors)(0).lblMatchKey.Text, "Letter colours")
        Items(colors)(0).nupRed.Value = 17
        colors.radNumber.Checked = True
        ' Reading _colorMap after switching back to Number shows the edit was written to the
        ' shared table and not only to the control.
        Equal(17, Common._colorMap.Select("ColorType='Letter' AND MatchString='A'")(0)("BackColorR"), "edited colour kept")
    End Sub

    Public Sub BrandDefaultOrATq7ColFileReplacesThePalette()
        Dim colors As Colors = OpenPalette()
        ' The brand palette is picked by its exact text in the list, and the "Yes" that follows
        ' confirms the replacement.
        colors.cmbColorPalette.SelectedIndex = colors.cmbColorPalette.FindStringExact("DataFile (default)")
        Answer("Yes")
        colors.btnLoadDefault.PerformClick()
        Equal("Palette: Default DataFile", colors.lblStatus.Text, "brand default loaded")
        colors.OpenFileDialog1.FileName = Path.Combine(Root, "tests", "data", "Chart.col")
        Answer("Open")
        colors.btnImport.PerformClick()
        ' The status text is expected with its leading space, exactly.
        Equal(" Palette: Imported TQ7 Design Specific", colors.lblStatus.Text, "imported .col")
        ' The file's third colour has 255 red, the same colour the imported Chart design kept.
        Equal(255, Common._colorMap.Rows(2)("BackColorR"), "third colour of the file")
    End Sub

    Public Sub PublishedPaletteIsSharedWithTheDesign()
        Dim colors As Colors = OpenPalette()
        colors.btnPublish.PerformClick()
        Check(colors.chkSharedPalette.Checked, "shared palette in use")
        Check(Common._service.GetDesign(1).Rows(0)("Color").ToString <> "", "published to the design")
        Dim box As CheckBox = colors.chkSharedPalette
        ' The three clicks go shared, local, shared, local. The 17 made under the local palette
        ' must be gone under the shared one and come back with the local one.
        Click(box, New Point(5, 5))
        Items(colors)(0).nupRed.Value = 17
        colors.radLetter.Checked = True
        Click(box, New Point(5, 5))
        Check(Items(colors)(0).nupRed.Value <> 17, "the shared palette")
        Click(box, New Point(5, 5))
        Equal(17, CInt(Items(colors)(0).nupRed.Value), "the local palette again")
    End Sub
End Module
