' Edits the color palette for one design: a list of color types, each holding rows with red, green
' and blue values and a stripe count. All palette data lives in the shared `_colorMap` table and
' is mirrored to `<designID>.color.xml` under `_localDataPath`. Palettes come from a brand
' default, an imported tab-separated file, or a shared palette published to the service. Each
' radio handler calls `SaveColors` before `LoadColorType`, so edits on the panel are written back
' before its items are disposed. While the shared palette is in use, the local palette is kept as
' `<designID>.local.color.xml`.
Imports MelteLio.ActiveX.Common
Imports System.IO.File
Imports System.IO.Directory


Public Class Colors


    Private Sub Colors_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The service is created only on first load and reused after that.
        If _service Is Nothing Then _service = GetMelteLioService()

        cmbColorPalette.DataSource = _service.GetColorPalettes
        cmbColorPalette.DisplayMember = "DisplayMember"

        Select Case _country

            Case "au", "ca"

            Case "us"

        End Select

        ' Shows the Number list from whatever `_colorMap` already holds. If the design is set to
        ' use the shared palette, that palette then replaces it.
        ResetPaletteToNumbers()

        lblStatus.Text = ReadSetting("PaletteName" & _designID, "Unknown Palette Type")
        If ReadSetting("SharedPalette" & _designID, False) Then LoadSharedPalette()

    End Sub

    Public Sub LoadColorType(ByVal colorType As String)

        ' Does nothing until a palette is loaded, so the panel keeps its current items.
        If _colorMap Is Nothing Then Exit Sub
        If _colorMap.Rows.Count = 0 Then Exit Sub

        ' The items of the last list are disposed as they leave the panel.
        For Each oldItem As Control In panColors.Controls.Cast(Of Control).ToArray
            oldItem.Dispose()
        Next
        panColors.Controls.Clear()
        GC.Collect()

        _colorMap.DefaultView.Sort = "IndexValue"
        ' The filter picks one color type, sorted by `IndexValue`, so items are listed in index
        ' order.
        Dim colorArr As DataRow() = _colorMap.Select(String.Format("ColorType='{0}'", colorType), "IndexValue")

        '* Get Each Color
        Dim fieldCount As Integer
        Dim row As DataRow
        Dim item As ColorItem

        For Each row In colorArr

            If row("ColorType") = colorType Then

                item = New ColorItem
                item.Name = "colorItem" & row("ColorID").ToString
                ' Items are stacked one item-height apart, starting 5 pixels down. With a height
                ' of 30, the third item (`fieldCount` 2) sits at y = 65.
                item.Location = New Point(16, fieldCount * item.Height + 5)

                ' `IndexValue` is 1-based and `Ordinal` is 0-based, so index 1 becomes ordinal 0.
                item.Ordinal = row("IndexValue") - 1
                item.nupRed.Value = row("BackColorR")
                item.nupGreen.Value = row("BackColorG")
                item.nupBlue.Value = row("BackColorB")
                item.nupStripes.Value = row("Stripes")

                ' Direct colors show their zero-based index as the match key; every other type
                ' shows its `MatchString`.
                If colorType = "Direct" Then
                    item.lblMatchKey.Text = CStr(row("IndexValue") - 1)
                Else
                    item.lblMatchKey.Text = CType(row("MatchString"), String)
                End If

                panColors.Controls.Add(item)
                ' Called only after the item is on the panel and its values are set.
                item.LoadComplete()

                fieldCount += 1

            End If
        Next

    End Sub

    Public Sub SaveColors()
        '* Saves all colors to the local DataTable as well as to the local xml file
        For Each pic As Object In panColors.Controls
            ' The type-name test skips any control on the panel that is not a `ColorItem`.
            If pic.GetType.ToString = "MelteLio.ActiveX.ColorItem" Then CType(pic, ColorItem).Save()
        Next

        ' The schema is written with the data, so the reload paths can call `ReadXml` on a fresh
        ' `DataTable`.
        _colorMap.WriteXml(_localDataPath & _designID & ".color.xml", XmlWriteMode.WriteSchema)

    End Sub

    Private Sub radDirect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDirect.CheckedChanged
        ' Runs for both the button being cleared and the one being set, so edits are saved before
        ' the list changes.
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Direct")
    End Sub

    Private Sub radLatin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLatin.CheckedChanged
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Latin")
    End Sub

    Private Sub radLetter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLetter.CheckedChanged
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Letter")
    End Sub

    Private Sub radMonth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMonth.CheckedChanged
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Month")
    End Sub

    Private Sub radYear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radYear.CheckedChanged
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Year")
    End Sub

    Private Sub radNumber_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNumber.CheckedChanged
        SaveColors()
        If (CType(sender, RadioButton).Checked) Then LoadColorType("Number")
    End Sub

    Private Sub btnLoadDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadDefault.Click

        ' The default button is No, so pressing Enter keeps the current palette.
        If MessageBox.Show("Are you sure you want to overwrite your current palette with this brand palette?", "Reload Palette", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

            ' The brand and printer chosen are stored per design before the map is fetched.
            WriteSetting("Brand" & _designID.ToString, cmbColorPalette.SelectedItem("Brand"))
            WriteSetting("Printer" & _designID.ToString, cmbColorPalette.SelectedItem("Printer"))

            _colorMap = _service.GetColorMap(cmbColorPalette.SelectedItem("Brand"), cmbColorPalette.SelectedItem("Printer"))

            '* Save color map to local file system
            _colorMap.WriteXml(_localDataPath & _designID & ".color.xml", XmlWriteMode.WriteSchema)

            WriteSetting("PaletteName" & _designID, "Palette: Default " & cmbColorPalette.SelectedItem("Brand"))

            lblStatus.Text = ReadSetting("PaletteName" & _designID, "Unknown Palette Type")

            ResetPaletteToNumbers()

        End If

    End Sub

    Private Sub ResetPaletteToNumbers()
        ' Clearing and then setting the button makes `CheckedChanged` fire even when Number is
        ' already selected. That save-and-reload runs after every palette change.
        radNumber.Checked = False
        radNumber.Checked = True

    End Sub

    Private Sub LoadSharedPalette()
        Dim xmlColors As String
        Dim designData As DataTable = _service.GetDesign(_designID)

        ' The shared palette is the `Color` column of the design's first row. A null value turns
        ' sharing off for this design and leaves the current palette loaded.
        If (IsDBNull(designData.Rows(0)("Color"))) Then
            MessageBox.Show("The shared palette has not been set.  Please select, load and customize a palette as necessary, then use the 'Publish Current Palette' button to share the palette with other users for this design.", "No Shared Palette Exists", MessageBoxButtons.OK, MessageBoxIcon.Information)
            chkSharedPalette.Checked = False
            WriteSetting("SharedPalette" & _designID, False)
            Exit Sub
        End If

        xmlColors = CType(designData.Rows(0)("Color"), String)

        '* Keep the local palette for when the shared one is turned off
        If Not IO.File.Exists(_localDataPath & _designID & ".local.color.xml") Then IO.File.Copy(_localDataPath & _designID & ".color.xml", _localDataPath & _designID & ".local.color.xml")

        '* Save color map to local file system
        WriteAllText(_localDataPath & _designID & ".color.xml", xmlColors)

        '* Load the color data to the data table
        _colorMap = New DataTable
        ' The table is re-read from the file, so its columns come from the published XML.
        _colorMap.ReadXml(_localDataPath & _designID & ".color.xml")

        '* Label it as shared palette
        WriteSetting("PaletteName" & _designID, "Palette: Published Shared Design Specific")
        lblStatus.Text = ReadSetting("PaletteName" & _designID, "Unknown Palette Type")
        chkSharedPalette.Checked = True

        ResetPaletteToNumbers()

    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImport.Click
        '* TQ7 Import
        '10   0   201   153
        '2   1   255   153 ...
        Dim row As Integer
        Dim arrColorLines() As String
        Dim ln As Integer
        Dim arrColorItem() As String
        Dim colorLine As String

        ' Clears the palette text so the combo no longer shows a brand for an imported palette.
        cmbColorPalette.Text = ""

        If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

            If IO.File.Exists(OpenFileDialog1.FileName) Then

                '* Move Color Table to local var
                Dim colorXML As DataTable = _service.GetColorMap("TAB", "Default")

                arrColorLines = IO.File.ReadAllLines(OpenFileDialog1.FileName)
                For Each colorLine In arrColorLines

                    '* Starred items are stripes
                    If Not colorLine.Contains("*") Then

                        '* Remove tabs and double spaces
                        For ln = 1 To 10
                            colorLine = Trim(Strings.Replace(colorLine, ControlChars.Tab, " "))
                            colorLine = Strings.Replace(colorLine, "  ", " ")
                        Next

                        If Not colorLine Is Nothing Then

                            '* Break color components from string
                            arrColorItem = colorLine.Split(" ")
                            ' Lines with fewer than five fields are skipped. `row` only advances
                            ' on lines that are used, so the nth accepted line fills template row
                            ' n-1.
                            If arrColorItem.Count >= 5 Then

                                colorXML.Rows(row)("Brand") = "Import"
                                colorXML.Rows(row)("Printer") = ""
                                If colorXML.Rows(row)("IndexValue") <> row + 1 Then MsgBox("Error matching color indexes")

                                colorXML.Rows(row)("BackColorR") = arrColorItem(0)
                                colorXML.Rows(row)("BackColorG") = arrColorItem(1)
                                colorXML.Rows(row)("BackColorB") = arrColorItem(2)
                                ' The fourth field holds the stripe count; later fields are not
                                ' read.
                                colorXML.Rows(row)("Stripes") = arrColorItem(3)

                                row += 1
                            End If
                        End If
                    End If

                Next

                ' Accepting the changes before writing stores the rows as unchanged.
                colorXML.AcceptChanges()

                '* Save to local file
                colorXML.WriteXml(_localDataPath & _designID & ".color.xml", XmlWriteMode.WriteSchema)

                '* Load the color data to the data table
                _colorMap = New DataTable
                _colorMap.ReadXml(_localDataPath & _designID & ".color.xml")

                '* Print a status message here
                WriteSetting("PaletteName" & _designID, " Palette: Imported TQ7 Design Specific")
                lblStatus.Text = ReadSetting("PaletteName" & _designID, "Unknown Palette Type")

                ResetPaletteToNumbers()

            Else
                MessageBox.Show("Can't find file")
            End If

        End If

    End Sub

    Private Sub btnPublish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPublish.Click

        ' Publishing is only offered for the user's own labels. A security level of 0 marks a demo
        ' user.
        If Not _isMyLabels Then
            MessageBox.Show("You're currenly working with the Sample Label Catalog. Publishing colors is not available.", "Publish Colors", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If _contactInfo("SecurityLevel") = 0 Then
            MessageBox.Show("Demo users are not allowed to publish colors.", "Publish Colors", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            cmbColorPalette.Text = ""
            Cursor = Cursors.WaitCursor
            ' Saves panel edits to the local file first, because that file's text is what gets
            ' published.
            SaveColors()

            Dim colorSettings As String = ReadAllText(_localDataPath & _designID & ".color.xml")

            _service.PublishDesignColor(_designID, colorSettings)
            ' Reloads what was just published as the shared palette. This also ticks the shared
            ' box and backs up the local palette if no backup exists.
            LoadSharedPalette()

            Cursor = Cursors.Default
        End If


    End Sub

    Private Sub chkSharedPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSharedPalette.Click

        ' `Click` runs after the box has toggled, so `Checked` is already the new state.
        WriteSetting("SharedPalette" & _designID, chkSharedPalette.Checked)

        If chkSharedPalette.Checked Then
            LoadSharedPalette()
        Else
            LoadLocalPalette()
        End If


    End Sub

    Private Sub LoadLocalPalette()
        ' Restores the palette from before sharing and deletes the backup. The next shared load
        ' then makes a fresh backup.
        If IO.File.Exists(_localDataPath & _designID & ".local.color.xml") Then
            IO.File.Copy(_localDataPath & _designID & ".local.color.xml", _localDataPath & _designID & ".color.xml", True)
            IO.File.Delete(_localDataPath & _designID & ".local.color.xml")
        End If
        _colorMap = New DataTable
        _colorMap.ReadXml(_localDataPath & _designID & ".color.xml")
        lblStatus.Text = ReadSetting("PaletteName" & _designID, "Unknown Palette Type")

        chkSharedPalette.Checked = False
        ResetPaletteToNumbers()

    End Sub


End Class
