' Holds application-wide state that is shared across the program: the active data row, customer,
' contact, design and session identifiers, dictionary and color-map tables, and scale constants.
' It also creates the web service client, reads and writes per-user registry settings, and builds
' drawing fonts from element rows. Assigning ActiveRow raises RowChanged so listeners can refresh.
' GetMelteLioService stores each client it creates in _service as well as returning it.
Imports System.ServiceModel
Imports System.IO
Imports Microsoft.Win32

Module Common
    Public Sub Main()
        Application.EnableVisualStyles()
    End Sub
    Friend _fromFusion As Boolean
    Friend _multiLabelImages As List(Of String)
    Friend _storePath As String
    Public Event RowChanged()
    Friend _contactID As Integer
    Friend _customerID As Integer
    Friend _contactInfo As DataRow
    Friend _customerInfo As DataRow
    Friend _dictionaryShift As Integer
    Friend _securityLevel As Integer
    Friend _designID As Integer
    Friend _designName As String
    Friend _sessionID As Integer
    Private _activeRow As DataRow
    ''' <summary>
    ''' The setter raises RowChanged on every assignment, even when the same row is assigned again.
    ''' </summary>
    Public Property ActiveRow() As DataRow
        Get
            Return _activeRow
        End Get
        Set(ByVal value As DataRow)
            _activeRow = value
            RaiseEvent RowChanged()
        End Set
    End Property
    Friend _printTotals As DataTable
    Friend _country As String
    Friend _userRegPath As Object = "HKEY_CURRENT_USER\Software\TAB Products\MELTELIONextGen\"
    ''' <summary>
    ''' Folder under the user's temp directory, ending in a separator so that file names can be
    ''' appended directly.
    ''' </summary>
    Friend _localDataPath As String = Path.Combine(Path.GetTempPath, "MELTELIO") & Path.DirectorySeparatorChar
    Friend _service As MelteLio.ActiveX.ServiceReference1.Service1Client
    ''' <summary>
    ''' Tries a direct connection first, with the default proxy turned off. If creating or probing
    ''' the client throws, it retries through the system default proxy. The client is returned only
    ''' when ServiceAvailable is true; otherwise the result is Nothing. The endpoint comes from the
    ''' ServiceAddress app setting and falls back to a built-in address when that setting is unset.
    ''' </summary>
    Public Function GetMelteLioService()
        Dim endpoint As New EndpointAddress(If(System.Configuration.ConfigurationManager.AppSettings("ServiceAddress"), "http://labelservice.example/Service1.svc"))
        ' Authenticates at the transport level with the current Windows identity. The message size
        ' and string quotas are raised to 1,000,000 so that large responses can be read.
        Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.TransportCredentialOnly)
        binding.MaxReceivedMessageSize = 1000000
        binding.ReaderQuotas.MaxStringContentLength = 1000000
        binding.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.Windows

        binding.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.Windows

        Try
            binding.UseDefaultWebProxy = False
            _service = New ServiceReference1.Service1Client(binding, endpoint)
            ' If ServiceAvailable returns False without throwing, the proxy retry is skipped and
            ' the function returns Nothing.
            If _service.ServiceAvailable Then
                Return _service
            End If
        Catch ex As Exception
            Try
                binding.UseDefaultWebProxy = True
                binding.ProxyAddress = Nothing
                binding.BypassProxyOnLocal = False
                _service = New ServiceReference1.Service1Client(binding, endpoint)
                If _service.ServiceAvailable Then
                    Return _service
                End If
            Catch ex2 As Exception
                Return Nothing
            End Try
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes the value and then reads it back. A mismatch, including a read that falls back to
    ''' "Error", shows a message box instead of throwing.
    ''' </summary>
    Friend Sub WriteSetting(key As String, value As String)
        Registry.SetValue("HKEY_CURRENT_USER\SOFTWARE\TAB Products\MELTELIONextGen\", key, value)
        If value <> Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\TAB Products\MELTELIONextGen\", key, "Error") Then
            MsgBox("Error writing to registry")
        End If
    End Sub
    Friend Function ReadSetting(key As String, defaultValue As String) As String
        ' GetValue returns the default when the value name is absent, but Nothing when the key
        ' itself does not exist, hence the check.
        Dim value As String = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\TAB Products\MELTELIONextGen\", key, defaultValue)
        If value Is Nothing Then
            Return defaultValue
        Else
            Return value
        End If
    End Function
    Friend Property SessionID As Integer
        Get
            ' An unset (zero) session ID reads as 111111111, so callers always get a non-zero
            ' value.
            If _sessionID = 0 Then
                Return 111111111
            Else
                Return _sessionID
            End If
        End Get
        Set(value As Integer)
            _sessionID = value
        End Set
    End Property
    Friend _dictionary As New DataTable
    Friend _dictionaryText As New DataTable
    Friend _labelImages As New List(Of String)
    Friend _storeType As String = "Local"
    Friend _colorMap As New DataTable
    ''' <summary>
    ''' Returns Nothing for elements that are not text. The pixel size is the row's Height doubled,
    ''' then scaled per face: Height 10 in Arial gives 10*2*0.85 = 17 pixels. The two "tab" faces
    ''' and Clarendon use 1.1, and unlisted faces use 1.
    ''' </summary>
    Friend Function BuildFont(spec As DataRow) As System.Drawing.Font
        If spec("ElementType").ToString.ToLower <> "text" Then Return Nothing
        Dim fontsize As Single
        Dim style = spec("fontName").ToLower
        If style = "arial" Then
            fontsize = spec("Height") * 2 * 0.85
        ElseIf style = "arial narrow" Then
            fontsize = spec("Height") * 2 * 0.85
        ElseIf style = "tab background" OrElse style = "tab foreground" Then
            fontsize = spec("Height") * 2 * 1.1
        ElseIf style = "bookman old style" Then
            fontsize = spec("Height") * 2 * 0.85
        ElseIf style = "c128p24dhtt" Then
            fontsize = spec("Height") * 2
        ElseIf style = "times new roman" Then
            fontsize = spec("Height") * 2
        ElseIf style = "lucida sans demibold" Then
            fontsize = spec("Height") * 2 * 0.85
        ElseIf style = "clarendon condensed bold" Then
            ' Renames the face in the caller's DataRow itself, so later calls with this row take
            ' the default factor of 1 instead of 1.1.
            spec("fontName") = "clarendon condensed"
            fontsize = spec("Height") * 2 * 1.1
        Else
            fontsize = spec("Height") * 2
        End If
        ' Weights above 500 render bold.
        If spec("fontWeight") > 500 Then
            ' Italic and underline are added onto the base style as bit flags when their columns
            ' are true.
            Return New System.Drawing.Font(spec("fontName").ToString, fontsize, FontStyle.Bold + IIf(spec("FontItalic"), FontStyle.Italic, 0) + IIf(spec("FontUnderline"), FontStyle.Underline, 0), GraphicsUnit.Pixel)
        Else
            Return New System.Drawing.Font(spec("fontName").ToString, fontsize, FontStyle.Regular + IIf(spec("FontItalic"), FontStyle.Italic, 0) + IIf(spec("FontUnderline"), FontStyle.Underline, 0), GraphicsUnit.Pixel)
        End If

    End Function
    Friend _stock As DataRow
    Friend _executingConversion As Boolean
    Friend _labelData As DataTable
    Friend _isMyLabels As Boolean = True
    Friend Const PRINT_PREVIEW_RATIO As Double = 0.065
    Friend Const DESIGN_RATIO As Double = 0.2
    Friend Const SPLASH_RATIO As Double = 0.1
    Friend Const PRINT_RATIO As Double = 2.0
    Friend Const PIXELRATIO As Double = 1.0
End Module
