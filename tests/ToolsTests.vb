''' <summary>Job 8: the Tools menu's refresh, reveal and reset; job 11: connecting to and importing data files.</summary>
Module ToolsTests
    Public Sub RefreshRedrawsTheThumbnails()
        Dim splash As LabelSplash = SplashOf(SignIn(3, 1001))
        Dim thumbnail As String = Common._localDataPath & "1.splash.bmp"
        ' The file time is set back a day, so a time within the last minute afterwards shows the
        ' refresh rewrote the thumbnail.
        File.SetLastWriteTime(thumbnail, Now.AddDays(-1))
        splash.RefreshLabelCacheToolStripMenuItem.PerformClick()
        Check(File.GetLastWriteTime(thumbnail) > Now.AddMinutes(-1), "thumbnail redrawn")
    End Sub

    Public Sub RevealShowsTheStoragePath()
        Dim splash As LabelSplash = SplashOf(SignIn(3, 1001))
        ' Mono starts explorer.exe from the current folder.
        Environment.CurrentDirectory = Path.Combine(Root, "stubs", "bin")
        Answer("Yes")
        splash.RevealStoragePathToolStripMenuItem.PerformClick()
        ' The expected message is the data path, a blank line and the question.
        Equal(Common._localDataPath & vbNewLine & vbNewLine & "Open storage path?", Seen.Last, "storage path")
    End Sub

    Public Sub ResetClearsEverythingAndAPublishedPaletteStillOpens()
        Dim crumbs As Crumbs = SignIn(3, 1001)
        ' The default TAB palette is written with its schema and published for design 1 before the
        ' reset, so it must come back from the service afterwards.
        Dim palette As New StringWriter
        Common._service.GetColorMap("TAB", "default").WriteXml(palette, XmlWriteMode.WriteSchema)
        Common._service.PublishDesignColor(1, palette.ToString)
        ' Yes confirms the reset and OK closes its result message.
        Answer("Yes", "OK")
        SplashOf(crumbs).ResetToFactorySettingsToolStripMenuItem.PerformClick()
        Check(Not Directory.Exists(Common._localDataPath), "data folder deleted")
        ' With the settings gone, ReadSetting returns the given default "none".
        Equal("none", Common.ReadSetting("Stock1", "none"), "settings deleted")
        Answer("Yes", "OK")
        ' A second reset, with the data folder already deleted, must still end with the success
        ' message.
        SplashOf(crumbs).ResetToFactorySettingsToolStripMenuItem.PerformClick()
        Equal("Factory settings reset.", Seen.Last, "a second reset")
        ' Opening design 1 creates a new data folder and writes PaletteName1 from the published
        ' palette.
        DesignTests.Open(crumbs, 1)
        Equal("Palette: Published Shared Design Specific", Common.ReadSetting("PaletteName1", ""), "the published palette, written to a new data folder")
    End Sub

    ''' <summary>
    ''' Ann's first name is quoted because it contains a comma, which the import must keep inside
    ''' one cell.
    ''' </summary>
    Private Function Charts() As String
        Dim csv As String = Path.Combine(Path.GetTempPath, "charts.csv")
        File.WriteAllLines(csv, {"Last Name,First Name,Chart No,Year,Visit,Department,Date", "ADAMS,""Ann, Jr."",00000001,2026,00001,Oncology,12/15/2026", "BAKER,Bo,00000002,2026,00002,Oncology,12/15/2026"})
        Return csv
    End Function

    Public Sub DataFileIsConnectedReadOnlyFromAnyRowAndUnconnectedForTyping()
        Directory.CreateDirectory(Common._localDataPath)
        ' Three local rows with ~ between fields, so the connected file's rows can be told apart
        ' from them.
        File.WriteAllLines(Common._localDataPath & "1.dat", {"SMITH~John", "JONES~Bob", "ZIMMER~Zoe"})
        Dim design As Design = DesignTests.Open(SignIn(2, 1001), 1)
        Dim grid As DataGridView = design.DataGridView1
        ' A cell other than the first is selected before connecting, so the file's rows are still
        ' expected to fill from the top.
        Click(grid, DesignTests.Cell(grid, 1, 2))
        design.OpenFileDialog1.FileName = Charts()
        Answer("Open", "Yes")
        design.butConnect.PerformClick()
        Equal("Ann, Jr.", grid.Rows(0).Cells(1).Value, "quoted comma kept")
        Equal(3, grid.RowCount, "header row skipped")
        Check(grid.ReadOnly AndAlso design.butConnect.Text = "Unconnect", "connected read-only")
        ' Looks up the Letter palette row for one character and returns its back colour as ARGB.
        ' FromArgb with three values gives full alpha, as GetPixel returns.
        Dim letterColor = Function(c As String) Common._colorMap.Select("ColorType='Letter' AND MatchString='" & c & "'").Select(Function(r) Color.FromArgb(r("BackColorR"), r("BackColorG"), r("BackColorB")).ToArgb).First
        ' The file's first row is ADAMS, so the first letter box takes the colour of "A".
        Equal(letterColor("A"), design.LabelWorkSpace1.PrintSizeLabelBitmap.GetPixel(80, 300).ToArgb, "preview of the file's first row")
        ' The file dialog has left the page without focus.
        design.butConnect.PerformClick()
        Click(grid, DesignTests.Cell(grid, 0, 0))
        Press(grid.FindForm, Keys.W)
        Type(grid.FindForm, "west")
        ' Clicking another cell ends the edit, so the typed value is committed before it is read.
        Click(grid, DesignTests.Cell(grid, 1, 0))
        Equal("WEST", grid.Rows(0).Cells(0).Value, "typed after Unconnect")
        Equal(letterColor("W"), design.LabelWorkSpace1.PrintSizeLabelBitmap.GetPixel(80, 300).ToArgb, "preview of the typed row, not the file's")
    End Sub

    Public Sub ConnectedFileBelongsToItsDesign()
        ' Design 1 is set to connect to the CSV file, while design 2 gets a local .dat row below.
        Common.WriteSetting("StoreType1", "File")
        Common.WriteSetting("StorePath1", Charts())
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllLines(Common._localDataPath & "2.dat", {"LEGAL~1"})
        Dim crumbs As Crumbs = SignIn(2, 1001)
        Answer("Yes")
        Equal("ADAMS", DesignTests.Open(crumbs, 1).DataGridView1.Rows(0).Cells(0).Value, "the file on opening its design")
        ' The first crumb goes back to the design list before the second design opens.
        crumbs.butCrumb1.PerformClick()
        Dim design As Design = DesignTests.Open(crumbs, 2)
        Check(Not design.DataGridView1.ReadOnly AndAlso design.DataGridView1.Rows(0).Cells(0).Value = "LEGAL", "another design keeps its own rows")
    End Sub

    Public Sub ImportedDataFileCanBeEdited()
        Dim folder As String = Path.Combine(Path.GetTempPath, "datafiles")
        Directory.CreateDirectory(folder)
        ' One line holding a tab and a pipe, which the import must split into three cells.
        File.WriteAllLines(Path.Combine(folder, "clients.txt"), {"CLARK" & vbTab & "3|J. Carter"})
        Dim design As Design = DesignTests.Open(SignIn(5, 1002), 5)
        design.OpenFileDialog1.FileName = Path.Combine(folder, "clients.txt")
        Answer("Open")
        design.butImport.PerformClick()
        Equal("CLARK,3,J. Carter", String.Join(",", design.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)), "tab and pipe separated")
        Check(Not design.DataGridView1.ReadOnly, "imported rows can be edited")
        Dim dialog As New ImportDialog
        dialog.Show()
        dialog.radFile.Checked = True
        dialog.Cancel_Button.PerformClick()
        ' A new ImportDialog with the file option checked and then cancelled must leave the store
        ' type Local.
        Equal("Local", Common._storeType, "storage choice cancelled")
    End Sub
End Module
