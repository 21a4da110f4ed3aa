''' <summary>
''' A color editor row that keeps three red, green and blue spinners, a six-digit hex text box and a
''' stripe-count spinner in step, and previews the result on a panel. Any edit invalidates the
''' panel, whose Paint handler calls SetColor to refill the background and draw the stripes. The
''' _loading flag stays set until LoadComplete runs, and LoadComplete also clears _changed so edits
''' made while loading are not saved. Save then copies the values into row Ordinal of
''' Common._colorMap, but only when something changed after loading.
''' </summary>
Public Class ColorItem

    Private _changed As Boolean
    Private _loading As Boolean = True
    Private _hexValueChanging As Boolean
    Public Ordinal As Integer

    ''' <summary>
    ''' Seeds the dialog with the current spinner color. Writing the spinners back fires their
    ''' ValueChanged handlers, which refresh the hex text and mark the item changed.
    ''' </summary>
    Private Sub panColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles panColor.Click

        ColorDialog1.Color = Color.FromArgb(255, CInt(nupRed.Value), CInt(nupGreen.Value), CInt(nupBlue.Value))
        ColorDialog1.FullOpen = True
        ColorDialog1.ShowDialog(Me)

        nupRed.Value = ColorDialog1.Color.R
        nupBlue.Value = ColorDialog1.Color.B
        nupGreen.Value = ColorDialog1.Color.G

        panColor.BackColor = Color.FromArgb(255, CInt(nupRed.Value), CInt(nupGreen.Value), CInt(nupBlue.Value))

    End Sub

    ''' <summary>
    ''' Only the length is checked here. Keeping focus on the box makes the user fix a wrong-length
    ''' entry before leaving it.
    ''' </summary>
    Private Sub txtHex_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHex.LostFocus
        If txtHex.Text.Length <> 6 Then
            MessageBox.Show("Hex value should be 6 characters long.", "Hex value", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            txtHex.Focus()
        Else

        End If
    End Sub

    Private Sub txtHex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHex.TextChanged
        If _loading Then Return

        If txtHex.Text.Length <> 6 Then
            Return
        End If

        ' Text that is not valid hex is ignored until it becomes valid.
        If Not txtHex.Text.All(Function(c) Uri.IsHexDigit(c)) Then
            Return
        End If

        ' Stops the spinner handlers from rewriting the hex text halfway through, when only some
        ' channels hold the new value.
        _hexValueChanging = True

        nupRed.Value = CDec(Convert.ToInt32(Mid(txtHex.Text, 1, 2), 16))
        nupGreen.Value = CDec(Convert.ToInt32(Mid(txtHex.Text, 3, 2), 16))
        nupBlue.Value = CDec(Convert.ToInt32(Mid(txtHex.Text, 5, 2), 16))

        _hexValueChanging = False

        ' Puts the text in a standard form built by Hex, so "0aff10" becomes R=10, G=255, B=16 and
        ' is rewritten as "0AFF10".
        txtHex.Text = Hex(nupRed.Value).PadLeft(2, "0") & Hex(nupGreen.Value).PadLeft(2, "0") & Hex(nupBlue.Value).PadLeft(2, "0")

        _changed = True

        panColor.Invalidate()

    End Sub

    ''' <summary>
    ''' Draws n white bars, each 6 pixels wide, centred at k/(n+1) of the width. For a width of 120
    ''' and 2 stripes, the bars start at x=37 and x=77. A stripe count above 3 draws no bars.
    ''' </summary>
    Private Sub DrawStripes()
        Dim g As Graphics = panColor.CreateGraphics
        g.Clear(panColor.BackColor)

        Select Case nupStripes.Value
            Case 0
            Case 1
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.5 - 3), 0, 6, panColor.Height)
            Case 2
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.3333 - 3), 0, 6, panColor.Height)
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.6666 - 3), 0, 6, panColor.Height)
            Case 3
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.25 - 3), 0, 6, panColor.Height)
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.5 - 3), 0, 6, panColor.Height)
                g.FillRectangle(Brushes.White, CInt(panColor.Width * 0.75 - 3), 0, 6, panColor.Height)
        End Select
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Repainting sets the background from the spinners, so every Invalidate call shows the current
    ''' values.
    ''' </summary>
    Private Sub panColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panColor.Paint
        SetColor()
    End Sub

    Public Sub SetColor()
        panColor.BackColor = Color.FromArgb(255, CInt(nupRed.Value), CInt(nupGreen.Value), CInt(nupBlue.Value))
        DrawStripes()
    End Sub

    Private Sub nupStripes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupStripes.ValueChanged
        panColor.Invalidate()
        _changed = True
    End Sub

    Private Sub nupBlue_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupBlue.ValueChanged
        If _hexValueChanging Then Return
        panColor.Invalidate()
        txtHex.Text = Hex(nupRed.Value).PadLeft(2, "0") & Hex(nupGreen.Value).PadLeft(2, "0") & Hex(nupBlue.Value).PadLeft(2, "0")
        _changed = True
    End Sub

    Private Sub nupGreen_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupGreen.ValueChanged
        If _hexValueChanging Then Return
        panColor.Invalidate()
        txtHex.Text = Hex(nupRed.Value).PadLeft(2, "0") & Hex(nupGreen.Value).PadLeft(2, "0") & Hex(nupBlue.Value).PadLeft(2, "0")
        _changed = True
    End Sub

    Private Sub nupRed_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupRed.ValueChanged
        If _hexValueChanging Then Return
        panColor.Invalidate()
        txtHex.Text = Hex(nupRed.Value).PadLeft(2, "0") & Hex(nupGreen.Value).PadLeft(2, "0") & Hex(nupBlue.Value).PadLeft(2, "0")
        _changed = True
    End Sub

    Private Sub txtMatchKey_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        panColor.Invalidate()
        _changed = True
    End Sub

    Public Sub LoadComplete()
        _changed = False
        _loading = False
    End Sub

    ''' <summary>
    ''' Returns whether anything was written. The flag is cleared first, so a second call with no
    ''' new edits writes nothing.
    ''' </summary>
    Public Function Save() As Boolean
        If Not _changed Then
            Return False
        End If
        _changed = False

        Common._colorMap.Rows(Ordinal).Item("BackColorR") = nupRed.Value
        Common._colorMap.Rows(Ordinal).Item("BackColorG") = nupGreen.Value
        Common._colorMap.Rows(Ordinal).Item("BackColorB") = nupBlue.Value
        Common._colorMap.Rows(Ordinal).Item("Stripes") = nupStripes.Value
        Return True
    End Function
End Class
