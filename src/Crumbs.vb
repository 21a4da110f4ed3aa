Imports System.IO
Imports System.Windows.Forms.Application
Imports System.Runtime.InteropServices
Imports System.Xml

''' <summary>
''' A COM-visible Windows Forms user control that walks a user through three breadcrumb steps:
''' choosing a design on a splash panel, filling in that design's grid, and previewing and printing
''' labels. The host should set Key1 before Key2, because Key2 uses the contact ID to load contact
''' and customer records from the service and then builds the splash panel. Key0, Key3 and Key4 set
''' the country, a flag and the label data. Construction probes the service once and leaves _service
''' Nothing if the probe fails, and every later service call checks for that. _activeTab and the
''' highlighted button record the current step, and the buttons swap which child control is visible,
''' disposing and recreating the Design and LabelPrint controls as they go.
''' </summary>
<ComClass("AC1AF259-FAF0-3985-8BE1-37F45B318D6C"), ComVisible(True)> _
Public Class Crumbs
    Inherits System.Windows.Forms.UserControl
    Implements ICrumbs
    Implements IObjectSafety

#Region "Public sub"
    ' The safety options the host has enabled; none until it asks for them.
    Private _enabledSafety As IObjectSafetyOptions

    ''' <summary>
    ''' Reports both untrusted-caller and untrusted-data options as supported for any interface
    ''' asked about, and reports as enabled whatever SetInterfaceSafetyOptions last stored.
    ''' </summary>
    Public Function GetInterfaceSafetyOptions(ByRef riid As Guid, ByRef pdwSupportedOptions As IObjectSafetyOptions, ByRef pdwEnabledOptions As IObjectSafetyOptions) As IObjectSafetyReturnValues Implements IObjectSafety.GetInterfaceSafetyOptions
        pdwSupportedOptions = IObjectSafetyOptions.ForUntrustedCallers Or IObjectSafetyOptions.ForUntrustedData
        pdwEnabledOptions = _enabledSafety
        Return IObjectSafetyReturnValues.Ok
    End Function

    Public Function SetInterfaceSafetyOptions(ByRef riid As Guid, ByVal dwOptionSetMask As Integer, ByVal dwEnabledOptions As Integer) As IObjectSafetyReturnValues Implements IObjectSafety.SetInterfaceSafetyOptions
        ' Only the supported options can be enabled.
        If (dwOptionSetMask And Not (IObjectSafetyOptions.ForUntrustedCallers Or IObjectSafetyOptions.ForUntrustedData)) <> 0 Then Return IObjectSafetyReturnValues.Fail
        ' Bits outside the mask keep their old state, and bits inside it take their value from
        ' dwEnabledOptions. For example, with ForUntrustedCallers already on, a mask and value of
        ' ForUntrustedData turn both options on; a mask of ForUntrustedCallers with a value of 0
        ' turns only that option off.
        _enabledSafety = (_enabledSafety And Not dwOptionSetMask) Or (dwEnabledOptions And dwOptionSetMask)
        Return IObjectSafetyReturnValues.Ok
    End Function

    Public Event LevelChanged(ByVal level As Integer)

    Public Sub New()
        ' Runs before InitializeComponent so the child controls it creates pick up visual styles.
        Application.EnableVisualStyles()
        'This call is needed for the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        StartUp()
    End Sub

    Public Sub StartUp()
        ' The service is set up here, during construction, so _service is already decided by the
        ' time Load logs the sign-in.
        SetupService()
        SetupStorageLocation()
    End Sub

#End Region

#Region "Private sub"

    ''' <summary>
    ''' Holds the current step-two control. Only one should exist at a time, because step three
    ''' finds it by the name "design1".
    ''' </summary>
    Private WithEvents _design As Design
    Private WithEvents _print As LabelPrint

    Private Sub SetupStorageLocation()
        'if the storage location does not exist then create it
        Try
            ' A failure here only shows a message and breaks into an attached debugger, so
            ' construction still completes.
            If Not Directory.Exists(_localDataPath) Then
                Directory.CreateDirectory(_localDataPath)
            End If
        Catch
            MessageBox.Show("Unable to create storage directory. " & _localDataPath)
            If Debugger.IsAttached Then Debugger.Break()
        End Try
    End Sub


    Private Sub SetupService()
        _service = GetMelteLioService()
        Try
            ' A probe call whose result is discarded; any exception counts as the service being
            ' unreachable.
            _service.GetStock("6321-00-CLCOM")

        Catch
            ' Without the service the control shows this picture and calls the service no more.
            _service = Nothing
            Dim pb As New PictureBox
            pb.Location = New Point(0, 0)
            pb.Size = Me.Size
            pb.Image = My.Resources.Firewall
            Me.Controls.Add(pb)
            pb.BringToFront()
        End Try
    End Sub


    Private Sub Crumbs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lblVer.Text = "Ver. " & Me.ProductVersion

        ' Showing the control and pumping messages lets it paint before the wait cursor appears
        ' and the service call blocks.
        Me.Show()
        DoEvents()
        Cursor = Cursors.WaitCursor

        Dim bytes(3) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            rng.GetBytes(bytes)
        End Using
        ' Four random bytes become an Int32, and masking with Integer.MaxValue clears the sign bit
        ' so the ID is never negative. For example, bytes reading as -5 give 2147483643. The same
        ' ID is used for both sign-in and sign-out.
        SessionID = BitConverter.ToInt32(bytes, 0) And Integer.MaxValue

        Me.Size = New Size(1008, 725)
        If _service IsNot Nothing Then _service.LogActivity(_contactID, ServiceReference1.ActionsEnum.SignIn, SessionID, Nothing, Nothing)

        Cursor = Cursors.Default

        ' The crimson button marks the active step with an arrow cursor, and a hand cursor marks a
        ' step that can be clicked. Step one starts active.
        butCrumb1.BackColor = Color.FromArgb(255, 122, 0, 60)
        butCrumb1.Cursor = Cursors.Arrow
        butCrumb2.BackColor = Color.Gray
        butCrumb2.Cursor = Cursors.Hand
        butCrumb3.BackColor = Color.Gray
        butCrumb3.Cursor = Cursors.Arrow

        butCrumb4.Visible = False

        _activeTab = 1
    End Sub

    Public Property Key0() As Integer Implements ICrumbs.Key0
        Get
            ' The getter always returns 1. The setter maps 1, 2 and 3 to a country code and
            ' ignores any other value, leaving _country unchanged.
            Return 1
        End Get
        Set(ByVal value As Integer)
            Select Case value
                Case 1
                    _country = "us"
                Case 2
                    _country = "ca"
                Case 3
                    _country = "au"
            End Select
        End Set
    End Property

    Public Property Key1() As Integer Implements ICrumbs.Key1
        Get
            Return _contactID
        End Get
        Set(ByVal value As Integer)
            ' The value is divided by 6654 and CInt rounds to the nearest integer, with halves
            ' going to the even number. For example, 13308 gives 2 and 9981 (1.5) gives 2.
            _contactID = CInt(value / 6654)

        End Set
    End Property


    Public Property Key2() As Integer Implements ICrumbs.Key2
        Get
            Return _customerID
        End Get
        Set(ByVal value As Integer)
            ' Without the service the property does nothing, so no customer is chosen and the
            ' splash panel is never built.
            If _service Is Nothing Then Exit Property
            ' Uses the contact ID set through Key1, so Key1 must be assigned first. Only the first
            ' returned row is used.
            _contactInfo = _service.GetContactInfo(_contactID).Rows(0)

            'FORCES CUSTOMERS TO COME UP
            If _contactInfo("SecurityLevel") >= 3 Then
                My.Forms.Customers.CustomerTable = _service.GetCustomers()
                My.Forms.Customers.ShowDialog()
                _customerID = My.Forms.Customers.SelectedCustomerID
            Else
                _customerID = value / _contactID
            End If
            _customerInfo = _service.GetCustomer(_customerID).Rows(0)
            SetupEnvironment()
            lblInfoOne.Text = "Welcome " & _contactInfo("FullName") & "!"
            lblInfoTwo.Text = "Account: " & _customerInfo("AccountNo") & " - " & _customerInfo("CompanyName")
        End Set
    End Property

    Public Property Key3() As Integer Implements ICrumbs.Key3
        Get
            ' Nothing for an Integer is 0, so the getter always returns 0. The setter stores True
            ' only for exactly 1.
            Return Nothing
        End Get
        Set(ByVal value As Integer)
            If value = 1 Then
                _fromFusion = True
            Else
                _fromFusion = False
            End If
        End Set
    End Property

    Public Property Key4() As String Implements ICrumbs.Key4
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            Try
                Dim xmlData As New DataSet("LabelData")
                Dim settings As New XmlReaderSettings
                ' The string is opened by XmlReader.Create as a URI or file path. DTDs are skipped
                ' and, with no resolver, no external resources are fetched.
                settings.DtdProcessing = DtdProcessing.Ignore
                settings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(value, settings)
                    xmlData.ReadXml(reader)
                End Using
                ' If the file has no LabelData table this yields Nothing. On any exception the
                ' message is shown and _labelData keeps its previous value.
                _labelData = xmlData.Tables("LabelData")

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property

    Private Sub Crumbs_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Signs out with the same session ID that Load used for the sign-in.
        If _service IsNot Nothing Then _service.LogActivity(_contactID, ServiceReference1.ActionsEnum.SignOut, SessionID, Nothing, Nothing)
    End Sub

    Private WithEvents _splash As LabelSplash
    Private Sub SetupEnvironment()
        Cursor = Cursors.WaitCursor
        _splash = New LabelSplash
        _splash.Location = New Point(0, 53)
        _splash.Size = New Size(1000, 610)
        _splash.BorderStyle = BorderStyle.None
        Me.Controls.Add(_splash)

        ' A thin crimson strip drawn just above the area where the splash, design and print
        ' controls sit.
        Dim p As New Panel
        p.Location = New Point(0, 45)
        p.Size = New Size(1000, 8)
        p.BackColor = Color.FromArgb(255, 122, 0, 60)
        Me.Controls.Add(p)
        Cursor = Cursors.Default
    End Sub

    Private Sub splash_DesignSelected(ByVal designID As Integer, ByVal designName As String) Handles _splash.DesignSelected
        LoadSelectedDesign(designID, designName)
    End Sub

    Private Sub LoadSelectedDesign(ByVal designID As Integer, ByVal designName As String)
        Cursor = Cursors.WaitCursor
        ' Disposing the old control also removes it from Controls, so the name lookup in step
        ' three never finds two controls named "design1".
        If Not _design Is Nothing Then _design.Dispose()

        _design = New Design
        _design.DesignerMode = False
        _design.Name = "design1"
        _design.Location = New Point(0, 53)
        _design.BorderStyle = BorderStyle.None
        _design.Size = New Size(1020, 615)
        Me.Controls.Add(_design)
        _design.OpenDesign(designID, designName, False)
        _design.BringToFront()
        ' OpenDesign runs before SetFirstCell so the grid already has content when the first cell
        ' is selected.
        _design.SetFirstCell()

        butCrumb1.BackColor = Color.Gray
        butCrumb1.Cursor = Cursors.Hand
        butCrumb2.BackColor = Color.FromArgb(255, 122, 0, 60)
        butCrumb2.Cursor = Cursors.Arrow
        butCrumb3.BackColor = Color.Gray
        butCrumb3.Cursor = Cursors.Hand

        butCrumb4.Visible = False

        _activeTab = 2

        ' The labels show the stored _designName and _designID fields rather than the parameters
        ' passed in.
        lblInfoOne.Text = "Design Name: " & _designName
        lblInfoTwo.Text = ReadSetting("PaletteName" & _designID, "Local Design Palette")

        _splash.Visible = False
        _design.Visible = True
        If Not _print Is Nothing Then _print.Visible = False
        Cursor = Cursors.Arrow
    End Sub

    Private Sub butCrumb1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCrumb1.Click
        butCrumb1.BackColor = Color.FromArgb(255, 122, 0, 60)
        butCrumb1.Cursor = Cursors.Arrow
        butCrumb2.BackColor = Color.Gray
        butCrumb2.Cursor = Cursors.Hand
        butCrumb3.BackColor = Color.Gray
        butCrumb3.Cursor = Cursors.Arrow

        butCrumb4.Visible = False

        _activeTab = 1

        ' Needs _contactInfo and _customerInfo, which only Key2 fills in.
        lblInfoOne.Text = "Welcome " & _contactInfo("FullName") & "!"
        lblInfoTwo.Text = "Account: " & _customerInfo("AccountNo") & " - " & _customerInfo("CompanyName")

        ' Disposing removes the design control from Controls, so a later step-three click finds no
        ' "design1" and sends the user back to step two.
        If Not _design Is Nothing Then _design.Dispose()
        If Not _print Is Nothing Then _print.Dispose()

        _splash.Visible = True
    End Sub

    Private Sub butCrumb2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCrumb2.Click
        ' Rebuilds a fresh Design control from the stored design ID and name each time step two is
        ' entered.
        LoadSelectedDesign(_designID, _designName)
        butCrumb1.BackColor = Color.Gray
        butCrumb1.Cursor = Cursors.Hand
        butCrumb2.BackColor = Color.FromArgb(255, 122, 0, 60)
        butCrumb2.Cursor = Cursors.Arrow
        butCrumb3.BackColor = Color.Gray
        butCrumb3.Cursor = Cursors.Hand

        butCrumb4.Visible = False

        _activeTab = 2

        lblInfoOne.Text = "Design Name: " & _designName
        lblInfoTwo.Text = ReadSetting("PaletteName" & _designID, "Local Design Palette")

        If Not _print Is Nothing Then _print.Dispose()
        _splash.Visible = False
        _design.Visible = True

        _design.BringToFront()
        _design.SetFirstCell()
    End Sub

    ''' <summary>
    ''' 1 means splash, 2 means design and 3 means print preview; step three only goes ahead from 2.
    ''' </summary>
    Private _activeTab As Integer
    Private Sub butCrumb3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCrumb3.Click

        If Me.Controls.Find("design1", False).Count = 0 Then
            MessageBox.Show("You will need to complete step two before label printing is available.", "Enter Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            butCrumb2_Click(Nothing, Nothing)
            Return
        End If

        Dim designCtl As Design = CType(Me.Controls.Find("design1", False)(0), Design)

        'make sure a row is selected before continuing, if not popup the help message and if not then continue
        Dim rowSelected As Boolean
        For Each r As DataGridViewRow In designCtl.DataGridView1.Rows
            ' A Tag of -1 marks a row chosen for printing, as the help message below describes.
            If r.Tag = -1 Then
                rowSelected = True
            End If
        Next

        If Not rowSelected Then
            Dim msg As String
            msg = "No rows have been selected to print." & vbCrLf & vbCrLf
            msg &= "To select rows to print click on the row header to the far left and a printer icon will appear." & vbCrLf & vbCrLf
            msg &= "To select multiple rows at a time hold down the Shift Key." & vbCrLf
            MessageBox.Show(msg, "Row Print Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        If designCtl.PrintStop Then
            MessageBox.Show("You don't have enough print credits for this batch of labels.  You will need to order more labels to get more print credits or call the support number at the top of the page if you believe this information is incorrect.", "Print Credits", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' This compares the grid's SelectedRows count, not the number of tagged rows, against the
        ' remaining credits.
        If designCtl.DataGridView1.SelectedRows.Count > designCtl.PrintCredits Then
            MessageBox.Show("You don't enough print credits to print all the rows selected.  You will need to order more labels to get more print credits or call the support number at the top of the page if you believe this information is incorrect.", "Print Credits", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' From step one or step three, a click only returns to step two; the user has to click
        ' step three again from there to build the preview.
        If _activeTab <> 2 Then
            butCrumb2_Click(Nothing, Nothing)
        Else
            butCrumb1.BackColor = Color.Gray
            butCrumb1.Cursor = Cursors.Hand
            butCrumb2.BackColor = Color.Gray
            butCrumb2.Cursor = Cursors.Hand
            butCrumb3.BackColor = Color.FromArgb(255, 122, 0, 60)
            butCrumb3.Cursor = Cursors.Arrow

            butCrumb4.Visible = True

            _activeTab = 3

            If Not _print Is Nothing Then _print.Dispose()
            _print = New LabelPrint
            _print.Location = New Point(0, 51)
            _print.Size = New Size(1000, 615)
            Me.Controls.Add(_print)

            Cursor = Cursors.WaitCursor
            ' Labels are generated before the first page is assembled so the preview has labels to
            ' lay out.
            _design.GenerateLabels()

            _print.AssembleFirstPage()

            _splash.Visible = False
            _design.Visible = False
            _print.Visible = True
            Cursor = Cursors.Arrow
        End If

    End Sub

    Private Sub butCrumb4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCrumb4.Click
        ' The button is visible only in step three, right after _print has been created.
        _print.Print()
    End Sub

#End Region

End Class
