Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms

Public Class SheetSelector

    Public Data As DataTable
    Private _cn As OleDbConnection
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Data is replaced on every OK. After a failed Fill the error is shown and the dialog stays
        ' open, so another sheet can be chosen or the dialog cancelled.
        Data = New DataTable
        ' Sheet names come back as table names such as Sheet1$, so they are bracketed here.
        Dim da As New OleDbDataAdapter("select * from [" & lstWorksheets.SelectedValue & "]", _cn)
        Try
            da.Fill(Data)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Loading from datasource", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub SheetSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the file is absent the list stays empty and no connection is created.
        If Not File.Exists(Common._storePath) Then
        Else
            ' A .xlsx file, in any case, opens through ACE; every other file opens through Jet
            ' as an Excel 8.0 workbook.
            If Path.GetExtension(Common._storePath).ToLower = ".xlsx" Then
                _cn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Common._storePath & ";Extended Properties='Excel 12.0 Xml;HDR=YES';")
            Else
                ' HDR=Yes reads the first row as column names; IMEX=1 reads mixed-type columns as
                ' text.
                _cn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Common._storePath & ";Extended Properties='Excel 8.0;HDR=Yes;IMEX=1';")
            End If
            _cn.Open()
            Dim dt As DataTable = _cn.GetSchema("Tables")
            lstWorksheets.DataSource = dt
            lstWorksheets.DisplayMember = "TABLE_NAME"
            lstWorksheets.ValueMember = "TABLE_NAME"
            ' The adapter in OK_Button_Click opens and closes this connection again itself.
            _cn.Close()
        End If
    End Sub
End Class
