' Prints the embedded Firewall image on OK, closes with a Cancel result on Cancel, and centres the
' form when it loads.
Option Explicit On
Option Strict On

Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Drawing.Printing

Public Class Firewall
    Private WithEvents _document As New PrintDocument()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Print raises PrintPage once per page; the handler below never sets HasMorePages, so a
        ' single page prints, and the dialog stays open afterwards.
        Me._document.Print()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Firewall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.CenterToScreen()
    End Sub

    Private Sub _document_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _document.PrintPage
        ' The image is drawn at its own size from the page graphics origin, with no scaling to fit
        ' the page.
        e.Graphics.DrawImage(My.Resources.Firewall, 0, 0)
    End Sub
End Class
