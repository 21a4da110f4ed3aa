''' <summary>Jobs 3 to 5: catalogs, thumbnails, select and open, description, delete.</summary>
Module CatalogTests
    ''' <summary>
    ''' The names come back in panel order, joined by commas, and an empty panel gives "". Each
    ''' thumbnail is named by its design ID, which is why the tests compare against lists such as
    ''' "1,2,3" and look thumbnails up with Controls.Find on the ID.
    ''' </summary>
    Private Function Thumbnails(ByVal splash As LabelSplash) As String
        Return String.Join(",", splash.panLabels.Controls.OfType(Of PictureBox).Select(Function(p) p.Name))
    End Function

    ''' <summary>
    ''' The steps depend on each other: the three own designs show first, the button tagged 3968
    ''' swaps them for the one Medical design, and "My Labels" must be clicked again before design
    ''' 2's thumbnail can be found in panLabels.
    ''' </summary>
    Public Sub CatalogShowsCachedThumbnailsAndOpensTheSelectedDesign()
        Dim crumbs As Crumbs = SignIn(2, 1001)
        Dim splash As LabelSplash = SplashOf(crumbs)
        Equal("1,2,3", Thumbnails(splash), "My Labels")
        ' The cache is checked on disk under _localDataPath as "<designID>.splash.bmp", so drawing
        ' the catalog has to write the file as well as fill the panel.
        Check(File.Exists(Common._localDataPath & "2.splash.bmp"), "thumbnail cached")
        Dim medical As Button = splash.panCatalog.Controls.OfType(Of Button).First(Function(b) b.Tag = 3968)
        medical.PerformClick()
        Equal("4", Thumbnails(splash), "Medical catalog")
        splash.panCatalog.Controls.OfType(Of Button).First(Function(b) b.Text = "My Labels").PerformClick()
        Dim legal As PictureBox = splash.panLabels.Controls.Find("2", False)(0)
        ' A single left click at (5,5) goes straight to the thumbnail and must only select it. The
        ' design is not opened until Enter arrives below.
        Raise(legal, "OnClick", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Equal(2, Common._designID, "selected design")
        ' Opening is confirmed through the crumb bar's first info label, which must then name
        ' design 2.
        Raise(legal, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Enter))
        Equal("Design Name: Legal Folder", crumbs.lblInfoOne.Text, "opened design")
        SignOut(crumbs)
    End Sub

    Public Sub CanadaGetsItsOwnCatalogs()
        Dim crumbs As Crumbs = SignIn(2, 1001, 2)
        ' CInt turns each button's Tag into an integer so Contains compares numbers; a Tag that is
        ' not numeric throws here. The check needs 4314 present and 3971 absent under the third
        ' SignIn argument.
        Dim tags = SplashOf(crumbs).panCatalog.Controls.OfType(Of Button).Select(Function(b) CInt(b.Tag)).ToList
        Check(tags.Contains(4314) AndAlso Not tags.Contains(3971), "Canadian industry catalogs")
        SignOut(crumbs)
    End Sub

    Public Sub DescriptionIsSavedForUsersButNotForTheDemoAccount()
        ' Each call is a whole session for one contact: sign in, edit design 1's description box,
        ' sign out. It then reads the stored text back from the service, so the result is what was
        ' saved rather than what was typed.
        Dim edit = Function(contact As Integer) As String
                       Dim crumbs As Crumbs = SignIn(contact, 1001)
                       Dim box As TextBox = SplashOf(crumbs).panLabels.Controls.Find("txt1", False)(0)
                       box.Text = "Edited by contact " & contact
                       ' The save is tied to the lost-focus event, which is raised directly here
                       ' because focus never actually moves away from the box.
                       Raise(box, "OnLostFocus", EventArgs.Empty)
                       SignOut(crumbs)
                       Return Common._service.GetDesignList(1001).Select("DesignID=1")(0)("Description")
                   End Function
        ' The demo account runs first. If contact 2 ran first, its saved text would already be in
        ' the store and the demo check would see it.
        Equal("Colour-coded patient chart end tab", edit(1), "the demo account's description")
        Equal("Edited by contact 2", edit(2), "a user's description")
    End Sub

    Public Sub DeleteKeyDeletesOnlyFromSecurityLevelTwo()
        Dim user As Crumbs = SignIn(2, 1001)
        Dim splash As LabelSplash = SplashOf(user)
        splash.panCatalog.Controls.OfType(Of Button).First(Function(b) b.Tag = 3968).PerformClick()
        ' "Yes" answers the delete confirmation. "OK" then closes the refusal message, and that
        ' message becomes the last entry in Seen.
        Answer("Yes", "OK")
        Raise(splash.panLabels.Controls.Find("4", False)(0), "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Delete))
        Equal("See your manager to delete designs.", Seen.Last, "user's answer")
        SignOut(user)
        Dim manager As Crumbs = SignIn(3, 1001)
        splash = SplashOf(manager)
        splash.panCatalog.Controls.OfType(Of Button).First(Function(b) b.Tag = 3968).PerformClick()
        ' The manager gets only the confirmation. After it, the Medical panel must be empty, and
        ' the service must list no designs under 3968, so the delete reached the store and not
        ' just the panel.
        Answer("Yes")
        Raise(splash.panLabels.Controls.Find("4", False)(0), "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Delete))
        Equal("", Thumbnails(splash), "thumbnail removed")
        Equal(0, Common._service.GetDesignList(3968).Rows.Count, "designs left in the catalog")
        SignOut(manager)
    End Sub
End Module
