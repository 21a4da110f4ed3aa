''' <summary>
''' Shows a splash screen where the user picks a label design: a left panel lists catalogs, and the
''' main panel shows a row of thumbnails, captions and description boxes for the chosen catalog. On
''' load, LoadSplash shows the form first, then adds the toolbox button, the catalog entries and the
''' thumbnails for _customerID; clicking a catalog button reloads the thumbnails for the id in its
''' Tag. Thumbnails come from bitmaps in _localDataPath, which are redrawn through a Design instance
''' when missing or older than 30 days. Clicking a thumbnail moves the shared _picHighLight frame
''' and records _designID and _designName; double-click or Enter raises DesignSelected, and Delete
''' removes the design on the service, on disk and from the panel.
''' </summary>
Public Class LabelSplash
    'When the user selects a design, the parent component is notified
    Public Event DesignSelected(ByVal designID As Integer, ByVal designName As String)
    ''' <summary>
    ''' Single highlight frame shared by the thumbnail row: LoadCachedLabels replaces it on each
    ''' reload, SetDesignFocus sizes it and moves it behind the clicked thumbnail, and DeleteDesign
    ''' hides it.
    ''' </summary>
    Private WithEvents _picHighLight As Control

    Private Sub LabelSplash_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs the whole build each time the form loads; ImportDesign calls LoadSplash again after
        ' converting a file.
        LoadSplash()
    End Sub

    Private Sub LoadSplash()
        'Purpose: Load splash screen including catalog and cached labels
        Me.Show()
        Application.DoEvents()
        LoadOtherControls()
        LoadCatalog()
        ' Loads the account's own designs at start, the same id the My Labels entry carries; a
        ' customer id of zero loads nothing.
        LoadCachedLabels(_customerID)
    End Sub

    Private Sub LoadHelpDude()
        'Purpose: Display the help dude

        'Display the help dude
        Dim helpDude As New HelpDude()
        helpDude.Location = New Point(10, 270)
        Me.Controls.Add(helpDude)

        ' Placed near the left edge, 270 pixels down; BringToFront keeps it drawn above controls
        ' added earlier.
        helpDude.BringToFront()
    End Sub

    Private Sub LoadCatalog()
        'Purpose: Display the available catalogs
        If _fromFusion Then
        Else
            ' Each entry is "name,id"; for buttons the id becomes the Tag that is passed to
            ' LoadCachedLabels when clicked.
            Dim catalogs As New List(Of String)
            ' Only au, ca and us add a Label Library entry; any other country starts the list with
            ' My Labels.
            Select Case _country
                Case "au"
                    catalogs.Add("Label Library,4015")
                Case "ca"
                    catalogs.Add("Label Library,4014")
                Case "us"
                    catalogs.Add("Label Library,3939")
            End Select


            ' My Labels carries the account's own customer id, so clicking it reloads the same
            ' designs shown at start.
            catalogs.Add("My Labels," & _customerID)
            catalogs.Add("Samples,0")

            ' Industry catalogs: ca and au get their own ids, and every other country, us
            ' included, takes the Case Else set.
            Select Case _country
                Case "ca"
                    catalogs.Add("Accounting, 4314")
                    catalogs.Add("Banking, 4315")
                    catalogs.Add("Education, 4316")
                    catalogs.Add("Government, 4317")
                    catalogs.Add("Human Resources, 4318")
                    catalogs.Add("Insurance, 4319")
                    catalogs.Add("Legal, 4320")
                    catalogs.Add("Medical, 4321")
                    catalogs.Add("Oil and Gas, 4322")
                    catalogs.Add("Pharmaceutical,4592")
                Case "au"
                    catalogs.Add("Accounting,4326")
                    catalogs.Add("Banking,4327")
                    catalogs.Add("Education,4328")
                    catalogs.Add("Government,4329")
                    catalogs.Add("Human Resources,4330")
                    catalogs.Add("Insurance,4331")
                    catalogs.Add("Legal,4332")
                    catalogs.Add("Medical,4333")
                    catalogs.Add("Oil and Gas,4334")
                    catalogs.Add("Pharmaceutical,4593")
                Case Else
                    catalogs.Add("Accounting,3971")
                    catalogs.Add("Banking,3973")
                    catalogs.Add("Education,3972")
                    catalogs.Add("Government,3969")
                    catalogs.Add("Human Resources,3970")
                    catalogs.Add("Insurance,3974")
                    catalogs.Add("Legal,3975")
                    catalogs.Add("Medical,3968")
                    catalogs.Add("Oil and Gas,4313")
                    catalogs.Add("Pharmaceutical,4591")
            End Select


            Dim mainLabelFont As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
            Dim subLabelFont As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            Dim boldSubLabelFont As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
            Dim i As Integer
            For Each item In catalogs
                Dim catalogParts As String()
                catalogParts = item.Split(",")
                Dim itemName As String = catalogParts(0)
                ' The text after the comma is converted implicitly to Integer; the space after the
                ' comma in some ca entries is ignored by that conversion.
                Dim itemID As Integer = catalogParts(1)
                i += 1
                ' Style is chosen by position, not by name: with a Label Library entry, item 1
                ' (Label Library) and item 3 (Samples) become plain white headings, item 2 (My
                ' Labels) a bold button, and items 4 onward regular buttons. Without that entry
                ' every item moves up one place, so My Labels becomes a heading and Samples the
                ' bold button.
                Select Case i
                    Case 1, 3
                        Dim lbl As New Label
                        lbl.Text = itemName
                        lbl.Font = mainLabelFont
                        lbl.Width = 140
                        lbl.Height = 30
                        lbl.ForeColor = Color.White
                        lbl.TextAlign = ContentAlignment.MiddleLeft
                        ' Rows are 31 pixels apart for 30-pixel controls, leaving a one-pixel gap;
                        ' item 4 sits at 124.
                        lbl.Top = i * 31
                        lbl.Left = 10
                        panCatalog.Controls.Add(lbl)
                    Case 2
                        Dim btnSub As New Button
                        btnSub.Text = itemName
                        ' Tag holds the catalog id that HandleCatalogClick passes to
                        ' LoadCachedLabels.
                        btnSub.Tag = itemID
                        btnSub.Font = boldSubLabelFont
                        btnSub.Width = 140
                        btnSub.Height = 30
                        btnSub.TextAlign = ContentAlignment.MiddleLeft
                        btnSub.Top = i * 31
                        btnSub.Left = 10
                        panCatalog.Controls.Add(btnSub)
                        AddHandler btnSub.Click, AddressOf HandleCatalogClick
                    Case Else
                        Dim btnSub As New Button
                        btnSub.Text = itemName
                        btnSub.Tag = itemID
                        btnSub.Font = subLabelFont
                        btnSub.Width = 140
                        btnSub.Height = 30
                        btnSub.TextAlign = ContentAlignment.MiddleLeft
                        btnSub.Top = i * 31
                        btnSub.Left = 10
                        panCatalog.Controls.Add(btnSub)
                        ' Headings get no handler, so only the buttons react to clicks.
                        AddHandler btnSub.Click, AddressOf HandleCatalogClick
                End Select
            Next
        End If
    End Sub

    Private Sub HandleCatalogClick(ByVal sender As Button, ByVal e As EventArgs)
        'Purpose: Show the labels of the selected catalog
        Dim subLabelFont As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
        Dim boldSubLabelFont As New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
        ' _isMyLabels is true only when the clicked button's text is exactly My Labels.
        _isMyLabels = (sender.Text = "My Labels")
        'reset all fonts
        For Each itm As Object In panCatalog.Controls
            ' The exact type-name match picks out the Button controls and skips the heading
            ' labels, so every catalog button returns to the regular font before the clicked one
            ' is made bold.
            If itm.GetType.ToString = "System.Windows.Forms.Button" Then
                CType(itm, Button).Font = subLabelFont
            End If
        Next
        'Set clicked control font to bold
        sender.Font = boldSubLabelFont
        ' A Tag of 0 makes LoadCachedLabels return at once, leaving the current thumbnails in
        ' place.
        LoadCachedLabels(CInt(sender.Tag))
    End Sub

    Private Sub LoadOtherControls()
        '--------------------------Setup top right tool box ------------------------------------------
        If _contactInfo("SecurityLevel") > 0 Then
            Dim toolButton As New Button
            toolButton.Image = My.Resources.Tools
            toolButton.Size = New Size(40, 40)
            toolButton.BackColor = Color.Transparent
            toolButton.FlatStyle = FlatStyle.Flat
            ' A 40-pixel button with a 6-pixel margin from the right edge and the top; the form
            ' width at this moment decides where it lands.
            toolButton.Location = New Point(Me.Width - 46, 6)
            toolButton.FlatAppearance.BorderSize = 0
            toolButton.FlatAppearance.MouseOverBackColor = Color.Transparent
            toolButton.Cursor = Cursors.Hand
            Me.Controls.Add(toolButton)
            AddHandler toolButton.Click, AddressOf ToolBox_Click
            toolButton.BringToFront()
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Opens the menTools menu 40 pixels down, just under the 40-pixel button, and shifted 142
    ''' pixels to the left of it.
    ''' </summary>
    Private Sub ToolBox_Click(ByVal sender As Button, ByVal e As EventArgs)
        'Purpose:
        'Bring up the tool box
        menTools.Show(sender, -142, 40)
    End Sub

    Public Sub ChangeUserPassword()
        'Purpose: Change the password for this user account
    End Sub

    ''' <summary>Load the cached label splash screens</summary>
    ''' <param name="customerID">The customer account that this workspace is currently working with</param>
    ''' <remarks></remarks>
    Private Sub LoadCachedLabels(ByVal customerID As Integer)
        'Purpose:
        'Load the design id, design name, and splash image for this customer account
        If customerID = 0 Then
            ' Zero leaves the current panel untouched; the Samples entry carries 0.
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        Dim xPos As Integer = 0
        panLabels.Top = 0
        panLabels.Height = Me.Height
        ' The panel is hidden while it is rebuilt, so it is not repainted for each control added,
        ' and shown again after the loop.
        panLabels.Visible = False
        ' The old thumbnails, captions and text boxes are disposed, with the thumbnails' bitmaps.
        For Each old As Control In panLabels.Controls.Cast(Of Control).ToArray
            If TypeOf old Is PictureBox AndAlso CType(old, PictureBox).Image IsNot Nothing Then CType(old, PictureBox).Image.Dispose()
            old.Dispose()
        Next
        panLabels.Controls.Clear()
        ' Both tooltip objects are made new on every reload; one serves the thumbnails and one the
        ' description boxes.
        Dim ttLabel As New ToolTip()
        ttLabel.AutoPopDelay = 3000
        ttLabel.ReshowDelay = 1000
        ttLabel.InitialDelay = 1500
        ttLabel.IsBalloon = True
        Dim ttDescription As New ToolTip()
        ttDescription.AutoPopDelay = 3000
        ttDescription.ReshowDelay = 1000
        ttDescription.InitialDelay = 1500
        ttDescription.IsBalloon = True
        ' A new highlight is made on each reload because the previous one was disposed with the
        ' other panel controls above.
        _picHighLight = New Control
        _picHighLight.BackColor = Color.FromArgb(255, 190, 0, 135)
        _picHighLight.Visible = True
        panLabels.Controls.Add(_picHighLight)
        ' Rows need DesignID, DesignName and Description columns; DataRow column lookups ignore
        ' case, so designID and DesignID reach the same column.
        Dim dt As DataTable = _service.GetDesignList(customerID)
        ' The bar is stepped once per row before any work, so it reaches Maximum exactly after the
        ' last row even when rows fail.
        ProgressBar1.Maximum = dt.Rows.Count
        ProgressBar1.BringToFront()
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True

        'Step through the data returned from the service
        For Each dr As DataRow In dt.Rows
            Try
                ProgressBar1.Value += 1
                Application.DoEvents()
                ' _localDataPath must end with a path separator, as the id is appended directly:
                ' design 512 is cached as that folder plus 512.splash.bmp.
                Dim strName As String = _localDataPath & dr("designID").ToString & ".splash.bmp"
                If Not IO.File.Exists(strName) Then
                    RedrawCachedSampleLabel(CInt(dr("designID")), CStr(dr("designName")))
                End If

                ' Also redraws a cache file older than 30 days. A file just written above passes
                ' this test; if that redraw failed, GetLastWriteTime does not throw for the
                ' missing file but returns a very early time, so one more redraw is tried before
                ' the load below fails.
                If IO.File.GetLastWriteTime(strName) < DateAdd(DateInterval.Day, -30, Now) Then
                    RedrawCachedSampleLabel(CInt(dr("designID")), CStr(dr("designName")))
                End If

                Dim bmp As Bitmap
                Try
                    ' A copy is taken, so the cached file is not held open.
                    Using cached As New Bitmap(strName)
                        bmp = New Bitmap(cached)
                    End Using
                    ' The rotation turns a W x H image into an H x W one, standing the print-size
                    ' bitmap on its side for the thumbnail row.
                    bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Catch ex As Exception
                    ' A missing or unreadable cache file skips this design after the message; xPos
                    ' is not advanced, so no gap is left.
                    MsgBox("Error preparing rotated splash image. " & ex.Message & vbNewLine & strName, MsgBoxStyle.Critical, "Error")
                    Continue For
                End Try

                Dim scaleBMP As Bitmap
                Try
                    'Get the label's height in pixels
                    Dim labelHeightPixels As Integer = _service.GetDesignHeight(CInt(dr("designID"))) * 2
                    ' For a height of 100, labelHeightPixels is 200; on a 600-pixel-tall image the
                    ' rectangle starts at row 370 and is 230 rows tall, ending at the bottom edge.
                    ' If the height plus 30 exceeds the image, the rectangle falls outside it and
                    ' Clone throws, which the Catch reports.
                    Dim rc As New Rectangle(0, bmp.Height - labelHeightPixels - 30, bmp.Width, labelHeightPixels + 30)
                    bmp = bmp.Clone(rc, bmp.PixelFormat)
                    'scale the bitmap to fit based on the saved label size
                    scaleBMP = New Bitmap(CInt(bmp.Width * SPLASH_RATIO), CInt(bmp.Height * SPLASH_RATIO))
                    Dim g As Graphics = Graphics.FromImage(scaleBMP)
                    ' Clearing to white first keeps any transparent areas of the crop white in the
                    ' thumbnail.
                    g.Clear(Color.White)
                    g.DrawImage(bmp, 0, 0, scaleBMP.Width, scaleBMP.Height)
                    g.Dispose()
                    GC.Collect()
                Catch ex As Exception
                    MsgBox("Error scaling splash image. " & ex.Message, MsgBoxStyle.Critical, "Error")
                    Continue For
                End Try
                Dim pic As New PictureBox
                'add the name, descr, and caption
                pic.Name = dr("DesignID")
                pic.Tag = dr("DesignName")
                pic.Cursor = Cursors.Hand
                pic.BorderStyle = BorderStyle.FixedSingle
                pic.Top = 40
                ' Columns are placed by the count of thumbnails already added: left = xPos times
                ' (width + 20) + 30, so the third thumbnail (xPos 2) of width 200 starts at 470.
                ' The spacing uses this thumbnail's width, so columns are even only when
                ' thumbnails share a width.
                pic.Left = xPos * scaleBMP.Width + (20 * xPos) + 30
                pic.Image = scaleBMP
                ' Three extra pixels leave room for the FixedSingle border.
                pic.Size = New Size(pic.Image.Size.Width + 3, pic.Image.Size.Height + 3)
                ' Security level 2 and above see the design id in the tooltip; others get usage
                ' help.
                If _contactInfo("SecurityLevel") >= 2 Then
                    ttLabel.SetToolTip(pic, "DesignID: " & dr("DesignID"))
                Else
                    ttLabel.SetToolTip(pic, "Double click to open this label design.")
                End If
                AddHandler pic.Click, AddressOf SetDesignFocus
                AddHandler pic.DoubleClick, AddressOf SetDesign
                ' PreviewKeyDown reaches LabelKeyDown only while the picture has focus, which
                ' SetDesignFocus gives it.
                AddHandler pic.PreviewKeyDown, AddressOf LabelKeyDown
                panLabels.Controls.Add(pic)
                'add the caption
                Dim lbl As New Label
                ' The caption and the description box are named from the same id, which
                ' DeleteDesign uses to find and remove them.
                lbl.Name = "lbl" & dr("designID")
                lbl.Font = New Font("Helvetica", 10, FontStyle.Regular, GraphicsUnit.Point)
                lbl.Text = dr("DesignName")
                lbl.Left = xPos * scaleBMP.Width + (20 * xPos) + 30
                lbl.TextAlign = ContentAlignment.MiddleCenter
                lbl.Width = pic.Width
                lbl.BorderStyle = BorderStyle.FixedSingle
                ' The caption at 15 sits above the picture at 40.
                lbl.Top = 15
                lbl.ForeColor = Color.White
                lbl.BackColor = Color.FromArgb(255, 122, 0, 60)
                lbl.FlatStyle = FlatStyle.System
                panLabels.Controls.Add(lbl)

                'Add the text box with the label's description
                Dim tBox As New TextBox
                tBox.Name = "txt" & dr("designID")
                tBox.Tag = dr("DesignID")
                tBox.Font = New Font("Helvetica", 10, FontStyle.Regular, GraphicsUnit.Point)
                ' The placeholder is ordinary text; SaveDesignDescription does not save it.
                tBox.Text = IIf(dr("Description").ToString = "", "Enter your label description here", dr("Description"))
                ' MaxLength limits typing to 40 characters; it does not shorten a longer stored
                ' description set through Text.
                tBox.MaxLength = 40
                tBox.Left = xPos * scaleBMP.Width + (20 * xPos) + 30
                tBox.TextAlign = HorizontalAlignment.Center
                tBox.TabStop = False
                tBox.Multiline = True
                tBox.Width = pic.Width
                tBox.BorderStyle = BorderStyle.FixedSingle
                ' The box starts 2 pixels below the picture and is 80 pixels tall, which the
                ' highlight size in SetDesignFocus allows for.
                tBox.Top = pic.Top + pic.Height + 2
                tBox.Height = 80
                tBox.ForeColor = Color.White
                tBox.BackColor = Color.FromArgb(255, 122, 0, 60)
                ttDescription.SetToolTip(tBox, "Enter your label description here.")
                ' Every loss of focus tries a save, whether or not the text changed.
                AddHandler tBox.LostFocus, AddressOf SaveDesignDescription
                panLabels.Controls.Add(tBox)

                'If we are loading the first label, then show the highlight too
                If xPos = 0 Then
                    ' Highlighting the first thumbnail also sets _designID and _designName, so a
                    ' design is selected as soon as the row loads; if no row loads, the previous
                    ' values stay.
                    SetDesignFocus(pic, Nothing)
                End If
                ' xPos counts only designs that got this far, so a failed row leaves no gap.
                xPos += 1
            Catch ex As Exception
                'This could fall over for a variety of reasons
                'Need to have a soft landing here: the design is named and the next one loaded
                MsgBox("Error loading label " & dr("designName").ToString & ". " & ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
        Next
        ProgressBar1.Visible = False
        panLabels.Visible = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves only for accounts above security level zero and only when the text differs from the
    ''' placeholder; an emptied box is sent as an empty description.
    ''' </summary>
    Public Sub SaveDesignDescription(ByVal sender As TextBox, ByVal e As EventArgs)
        'Save the design description
        If _contactInfo("SecurityLevel") > 0 And sender.Text <> "Enter your label description here" Then
            _service.SaveDesignDescription(CInt(sender.Tag), sender.Text)
        End If
    End Sub

    ''' <summary>
    ''' Click handler, also called for the first thumbnail on load; it records the id and name that
    ''' later actions read and moves the shared highlight.
    ''' </summary>
    Private Sub SetDesignFocus(ByVal sender As PictureBox, ByVal e As MouseEventArgs)
        'Save the design ID for the double-click event
        _designID = sender.Name
        _designName = sender.Tag
        ' Focus lets the picture receive the Delete and Enter keys handled in LabelKeyDown.
        sender.Focus()
        _picHighLight.Visible = True
        ' The frame is 3 pixels wider on each side and spans from 28 above the picture, which is 3
        ' above the caption at 15, to 86 below its bottom, covering the 2-pixel gap and the
        ' 80-pixel description box with 4 pixels to spare.
        _picHighLight.Size = New Size(sender.Width + 6, sender.Height + 114)
        _picHighLight.Location = New Point(sender.Left - 3, sender.Top - 28)
        ' SendToBack puts the frame behind the thumbnail, caption and box, so it shows only as a
        ' border around them.
        _picHighLight.SendToBack()
    End Sub

    ''' <summary>
    ''' Handles double-clicks and is called by LabelKeyDown for Enter; the sender must be a
    ''' thumbnail, since the id and name come from its Name and Tag.
    ''' </summary>
    Private Sub SetDesign(ByVal sender As Object, ByVal e As System.EventArgs)
        'Purpose:
        'Bubble the event up to the parent component with the sender name
        Me.Cursor = Cursors.WaitCursor
        ' The load is logged before the event is raised, so the log entry exists whatever the
        ' handlers do.
        _service.LogActivity(_contactID, ServiceReference1.ActionsEnum.LoadDesign, SessionID, CInt(sender.name), 0)
        RaiseEvent DesignSelected(CInt(sender.Name), CStr(sender.tag))
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The security level is checked only after a file is chosen; levels below 3 are refused with a
    ''' message.
    ''' </summary>
    Private Sub ImportDesign()
        'Purpose: Open and convert the design file
        Me.Cursor = Cursors.WaitCursor
        Dim ofd As New OpenFileDialog
        ofd.DefaultExt = "*.DEF;*.MUL"
        ofd.Filter = "MELTELIO Definition File (*.Def)|*.def|MELTELIO Multiple File (*.Mul)|*.mul"
        ofd.InitialDirectory = "C:\MELTELIO"
        ofd.FileName = "*.DEF;*.MUL"
        If ofd.ShowDialog(Me) = DialogResult.OK Then
            If _contactInfo("SecurityLevel") < 3 Then
                Windows.Forms.MessageBox.Show("Designs can only be imported by designers and technical support representatives.", "Convert MELTELIO 7 Designs", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.Cursor = Cursors.WaitCursor
                Dim converter As New Convert2()
                ' The extension is lowercased, so .MUL and .mul both go to ConvertMul; any other
                ' extension goes to Convert.
                If IO.Path.GetExtension(ofd.FileName).ToLower = ".mul" Then
                    converter.ConvertMul(_customerID, ofd.FileName)
                Else
                    converter.Convert(_customerID, ofd.FileName)
                End If
                Me.Cursor = Cursors.Arrow
                ' Rebuilding the screen lets a newly converted design appear.
                LoadSplash()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub LabelKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        'Purpose: Catch delete key to allow the user to delete the label.

        If e.KeyCode = Keys.Delete Then
            ' The id and name come from the thumbnail's Name and Tag; the confirmation defaults to
            ' No.
            Dim designID As Integer = sender.name
            Dim designName As String = sender.tag
            If MessageBox.Show("Delete design '" & designName & "' ?", "Delete Design", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' Level 0 and level 1 accounts are refused with a message; level 2 and above
                ' delete.
                Select Case _contactInfo("SecurityLevel")
                    Case 0
                        MessageBox.Show("Deleting not active with demo account.", "Demo Account", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case 1
                        MessageBox.Show("See your manager to delete designs.", "User Account", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Case Else
                        DeleteDesign(designID, designName)
                End Select
            End If
        End If

        ' Enter opens the focused design as a double-click would.
        If e.KeyCode = Keys.Enter Then
            SetDesign(sender, Nothing)
        End If
    End Sub

    Private Sub DeleteDesign(ByVal designID As Integer, ByVal designName As String)
        'Purpose: Remove this design from the catalog.
        Me.Cursor = Cursors.WaitCursor
        ' The design is removed on the service first, then its local data and cache files;
        ' File.Delete raises no error for a file that does not exist.
        _service.DeleteDesign(designID, "YOUR_DELETE_KEY")
        IO.File.Delete(_localDataPath & designID & ".dat")
        IO.File.Delete(_localDataPath & designID & ".splash.bmp")
        ' Controls are found by the names LoadCachedLabels gave them; Dispose also removes each
        ' from panLabels, and the remaining thumbnails keep their positions.
        Dim pic As PictureBox = panLabels.Controls.Find(designID, False)(0)
        pic.Dispose()
        Dim lbl As Label = panLabels.Controls.Find("lbl" & designID, False)(0)
        lbl.Dispose()
        Dim txt As TextBox = panLabels.Controls.Find("txt" & designID, False)(0)
        txt.Dispose()
        ' The highlight framed the deleted thumbnail, so it stays hidden until another is clicked.
        _picHighLight.Visible = False
        _service.LogActivity(_contactID, ServiceReference1.ActionsEnum.DeleteLabel, _sessionID, designID, 0)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ChangePasswordToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChangePasswordToolStripMenuItem.Click
        ChangePassword.ShowDialog(Me)
    End Sub

    Private Sub ImportTQ7DesignsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportTQ7DesignsToolStripMenuItem.Click
        ImportDesign()
    End Sub

    Private Sub RefreshLabelCacheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshLabelCacheToolStripMenuItem.Click
        'Purpose: Refresh all the cached splash screens.
        Me.Cursor = Cursors.WaitCursor
        Me.Invalidate()
        ' Every design in the account's own list is redrawn whatever its age, then that account's
        ' row is reloaded.
        Dim dt As DataTable = _service.GetDesignList(_customerID)
        ProgressBar1.Maximum = dt.Rows.Count
        ProgressBar1.BringToFront()
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        For Each dr As DataRow In dt.Rows
            ProgressBar1.Value += 1
            Application.DoEvents()
            RedrawCachedSampleLabel(CInt(dr("DesignID")), CStr(dr("DesignName")))
        Next
        ProgressBar1.Visible = False
        LoadCachedLabels(_customerID)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the design in a Design instance, renders the label and saves its print-size bitmap as
    ''' the cache file, overwriting any older one.
    ''' </summary>
    Public Sub RedrawCachedSampleLabel(ByVal designID As Integer, ByVal designName As String)
        'Purpose: Create and save a redraw of the cached splash screens.
        System.IO.Directory.CreateDirectory(_localDataPath)
        Dim d As New Design()
        d.OpenDesign(designID, designName, True)
        d.LabelWorkSpace1.CreateLabel()
        ' With no bitmap, no file is written, and LoadCachedLabels reports the design when it
        ' cannot read the file.
        If d.LabelWorkSpace1.PrintSizeLabelBitmap Is Nothing Then
            MsgBox("Unable to create cached label " & _localDataPath & designID & ".splash.bmp")
            d.Dispose()
            Exit Sub
        End If
        d.LabelWorkSpace1.PrintSizeLabelBitmap.Save(_localDataPath & designID & ".splash.bmp")
        d.Dispose()
        GC.Collect()
    End Sub

    Private Sub RevealStoragePathToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RevealStoragePathToolStripMenuItem.Click
        'Purpose: Show the local storage path for the MELTELIO NextGen data.
        Dim prompt As String = _localDataPath & vbNewLine & vbNewLine &
            "Open storage path?"
        If MessageBox.Show(prompt, "System Storage", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Explorer opens at the storage folder.
            Process.Start("explorer.exe", _localDataPath)
        End If

    End Sub

    Private Sub ReconvertDesignToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReconvertDesignToolStripMenuItem.Click
        ImportDesign()
    End Sub

    Private Sub ResetToFactorySettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetToFactorySettingsToolStripMenuItem.Click
        'Purpose: Clear the label cache and saved settings
        If MessageBox.Show("Are you want to clear the label cache, delete your grid data, reset your printer and palette settings for all your labels?", "Reset Factory Settings", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' A key or folder that is already gone, as after an earlier reset, is passed over.
            ' DeleteSubKey still throws if the key has subkeys; the registry goes first, so a
            ' failure there leaves the data folder untouched.
            My.Computer.Registry.CurrentUser.DeleteSubKey("Software\TAB Products\MELTELIONextGen", False)
            ' Removing the folder deletes every cached splash and data file; the next load redraws
            ' thumbnails because their files are missing.
            If IO.Directory.Exists(_localDataPath) Then IO.Directory.Delete(_localDataPath, True)
            MessageBox.Show("Factory settings reset.", "Reset Factory Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
