' Handles the form's Paint event with an empty handler.
Imports System.Drawing.Drawing2D

Public Class HelpDude

    Private Sub HelpDude_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub
End Class
