''' <summary>Job 8: the Tools menu's refresh, reveal and reset; job 11: connecting to and importing data files.</summary>
Module ToolsTests
    Public Sub RefreshRedrawsThumbnailsRevealShowsTheFolderResetClearsEverything()
        Dim crumbs As Crumbs = SignIn(3, 1001)
        Dim splash As LabelSplash = SplashOf(crumbs)
        Dim thumbnail As String = Common._localDataPath & "1.splash.bmp"
        File.SetLastWriteTime(thumbnail, Now.AddDays(-1))
        splash.RefreshLabelCacheToolStripMenuItem.PerformClick()
        Check(File.GetLastWriteTime(thumbnail) > Now.AddMinutes(-1), "thumbnail redrawn")
        ' Mono starts explorer.exe from the current folder.
        Environment.CurrentDirectory = Path.Combine(Root, "stubs", "bin")
        Answer("Yes")
        splash.RevealStoragePathToolStripMenuItem.PerformClick()
        Equal(Common._localDataPath & vbNewLine & vbNewLine & "Open storage path?", Seen.Last, "storage path")
        Answer("Yes", "OK")
        splash.ResetToFactorySettingsToolStripMenuItem.PerformClick()
        Check(Not Directory.Exists(Common._localDataPath), "data folder deleted")
        Equal("none", Common.ReadSetting("Stock1", "none"), "settings deleted")
        DesignTests.Open(crumbs, 1)
        Equal("Design Name: Patient Chart", crumbs.lblInfoOne.Text, "a design opens from the service after the reset")
    End Sub

    Public Sub DataFilesAreConnectedReadOnlyOrImportedForEditing()
        Dim folder As String = Path.Combine(Path.GetTempPath, "datafiles")
        Directory.CreateDirectory(folder)
        File.WriteAllLines(Path.Combine(folder, "clients.csv"), {"Client,Matter,Attorney", "ADAMS,1,""Carter, J.""", "BAKER,2,A. Lopez"})
        File.WriteAllLines(Path.Combine(folder, "clients.txt"), {"CLARK" & vbTab & "3|J. Carter"})
        Dim design As Design = DesignTests.Open(SignIn(5, 1002), 5)
        design.OpenFileDialog1.FileName = Path.Combine(folder, "clients.csv")
        Answer("Open", "Yes")
        design.butConnect.PerformClick()
        Equal("Carter, J.", design.DataGridView1.Rows(0).Cells(2).Value, "quoted comma kept")
        Equal(3, design.DataGridView1.RowCount, "header row skipped")
        Check(design.DataGridView1.ReadOnly AndAlso design.butConnect.Text = "Unconnect", "connected read-only")
        design.butConnect.PerformClick()
        design.OpenFileDialog1.FileName = Path.Combine(folder, "clients.txt")
        Answer("Open")
        design.butImport.PerformClick()
        Equal("CLARK,3,J. Carter", String.Join(",", design.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value)), "tab and pipe separated")
        Check(Not design.DataGridView1.ReadOnly, "imported rows can be edited")
    End Sub
End Module
