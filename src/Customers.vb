''' <summary>
''' Staff pick the customer account to work with: the rows of CustomerTable (CustomerID,
''' AccountNo, CompanyName) are listed and OK keeps the chosen CustomerID; the dialog closes no
''' other way.
''' </summary>
Public Class Customers
    Public CustomerTable As DataTable
    Public SelectedCustomerID As Integer

    Private Sub Customers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.DataSource = CustomerTable
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If DataGridView1.CurrentRow Is Nothing Then Exit Sub
        SelectedCustomerID = DataGridView1.CurrentRow.Cells("CustomerID").Value
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Customers_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A window-close request (Alt+F4, the window manager) would leave the control without one.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then e.Cancel = True
    End Sub
End Class
