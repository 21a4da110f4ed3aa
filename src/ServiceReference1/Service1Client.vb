Imports System.Threading

Namespace ServiceReference1

    ''' <summary>
    ''' The client proxy of the label service: each call goes through the channel to the service.
    ''' </summary>
    Friend Class Service1Client
        Inherits System.ServiceModel.ClientBase(Of IService1)
        Implements IService1

        ''' <summary>
        ''' The binding and the endpoint address both come from the caller. This proxy reads no
        ''' configuration, so timeouts and message size limits are whatever that binding carries.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
            ' Mono asks for a user name before it sends Windows (Negotiate) credentials.
            MyBase.ClientCredentials.UserName.UserName = Environment.UserName
        End Sub

        ''' <summary>
        ''' Calls the service with no synchronization context: Mono's HTTP client resumes on the
        ''' caller's context, which on the WinForms thread that waits for the reply never runs.
        ''' </summary>
        Private Function Invoke(Of T)(ByVal operation As Func(Of IService1, T)) As T
            ' The current context is saved first so the Finally block can put it back whether the
            ' operation returns or throws. Without that restore, the UI thread would keep running
            ' without the context WinForms installed on it.
            Dim context As SynchronizationContext = SynchronizationContext.Current
            ' Clearing the context affects only the calling thread, and only for the length of
            ' this one blocking call.
            SynchronizationContext.SetSynchronizationContext(Nothing)
            Try
                ' Channel is the ClientBase channel to the service. The call blocks until the
                ' reply arrives, and any exception from it, such as a service fault or an
                ' unreachable endpoint, reaches the caller unchanged once the context has been
                ' restored.
                Return operation(MyBase.Channel)
            Finally
                SynchronizationContext.SetSynchronizationContext(context)
            End Try
        End Function

        ''' <summary>
        ''' Operations that return nothing reuse the same context handling by wrapping the action in
        ''' a function whose True result is discarded. A Sub lambda binds to this overload, and a
        ''' Function lambda binds to the generic one.
        ''' </summary>
        Private Sub Invoke(ByVal operation As Action(Of IService1))
            ' Routing through the generic Invoke, rather than calling Channel here, keeps the
            ' saving and restoring of the context in one place.
            Invoke(Function(channel)
                       operation(channel)
                       Return True
                   End Function)
        End Sub

        ''' <summary>
        ''' Every operation from here on has the same shape: it passes its arguments unchanged in a
        ''' single lambda through Invoke and adds no checks, retries or caching. Each call is
        ''' therefore one blocking round trip to the service. A new IService1 operation should keep
        ''' that shape so that it also runs without the synchronization context.
        ''' </summary>
        Public Sub SetDesignPaletteName(ByVal DesignID As Integer, ByVal PaletteName As String) Implements IService1.SetDesignPaletteName
            Invoke(Sub(channel) channel.SetDesignPaletteName(DesignID, PaletteName))
        End Sub

        ''' <summary>
        ''' Each DataTable returned by these operations is built from the reply message. Changes a
        ''' caller makes to it stay in this process.
        ''' </summary>
        Public Function GetCustomerPrintTotals(ByVal CustomerID As Integer) As System.Data.DataTable Implements IService1.GetCustomerPrintTotals
            Return Invoke(Function(channel) channel.GetCustomerPrintTotals(CustomerID))
        End Function

        ''' <summary>
        ''' Nothing is cached here, so every call asks the service again. A caller that needs the
        ''' same value twice must keep the first result rather than call again.
        ''' </summary>
        Public Function GetNextIncrement(ByVal DesignID As Integer, ByVal FieldID As Integer) As Integer Implements IService1.GetNextIncrement
            Return Invoke(Function(channel) channel.GetNextIncrement(DesignID, FieldID))
        End Function

        ''' <summary>
        ''' The returned Integer is the service's answer, passed through without any check by this
        ''' proxy.
        ''' </summary>
        Public Function AddDesignElement(ByVal designID As Integer, ByVal elementType As String) As Integer Implements IService1.AddDesignElement
            Return Invoke(Function(channel) channel.AddDesignElement(designID, elementType))
        End Function

        ''' <summary>
        ''' The operation returns nothing, so the caller gets no sign of whether an element was
        ''' removed; only an exception from the channel reports a failure.
        ''' </summary>
        Public Sub DeleteDesignElement(ByVal designID As Integer, ByVal elementID As Integer) Implements IService1.DeleteDesignElement
            Invoke(Sub(channel) channel.DeleteDesignElement(designID, elementID))
        End Sub

        Public Function GetEditorData() As System.Data.DataTable Implements IService1.GetEditorData
            Return Invoke(Function(channel) channel.GetEditorData())
        End Function

        Public Function GetEditorDataByType(ByVal EditorType As EditorTypeEnum) As System.Data.DataTable Implements IService1.GetEditorDataByType
            Return Invoke(Function(channel) channel.GetEditorDataByType(EditorType))
        End Function

        ''' <summary>
        ''' An unreachable service makes this call throw from the channel rather than return False.
        ''' Callers that use it as a probe must also catch the exception.
        ''' </summary>
        Public Function ServiceAvailable() As Boolean Implements IService1.ServiceAvailable
            Return Invoke(Function(channel) channel.ServiceAvailable())
        End Function

        Public Function GetMulID(ByVal DesignID As Integer) As Integer Implements IService1.GetMulID
            Return Invoke(Function(channel) channel.GetMulID(DesignID))
        End Function

        Public Function GetMulSiblingDesignID(ByVal DesignID As Integer) As Integer Implements IService1.GetMulSiblingDesignID
            Return Invoke(Function(channel) channel.GetMulSiblingDesignID(DesignID))
        End Function

        Public Function GetDesignList(ByVal customerId As Integer) As System.Data.DataTable Implements IService1.GetDesignList
            Return Invoke(Function(channel) channel.GetDesignList(customerId))
        End Function

        Public Function GetDesign(ByVal designId As Integer) As System.Data.DataTable Implements IService1.GetDesign
            Return Invoke(Function(channel) channel.GetDesign(designId))
        End Function

        Public Function GetDesignElements(ByVal designId As Integer) As System.Data.DataTable Implements IService1.GetDesignElements
            Return Invoke(Function(channel) channel.GetDesignElements(designId))
        End Function

        Public Function GetDesignHeight(ByVal DesignID As Integer) As Integer Implements IService1.GetDesignHeight
            Return Invoke(Function(channel) channel.GetDesignHeight(DesignID))
        End Function

        ''' <summary>
        ''' The password string is sent exactly as given. Whether it is accepted is decided by the
        ''' service, and as a Sub this gives the caller no result to check.
        ''' </summary>
        Public Sub DeleteDesign(ByVal designId As Integer, ByVal password As String) Implements IService1.DeleteDesign
            Invoke(Sub(channel) channel.DeleteDesign(designId, password))
        End Sub

        Public Function GetSampleData(ByVal designId As Integer) As String Implements IService1.GetSampleData
            Return Invoke(Function(channel) channel.GetSampleData(designId))
        End Function

        Public Function GetDictionary(ByVal designID As Integer) As System.Data.DataTable Implements IService1.GetDictionary
            Return Invoke(Function(channel) channel.GetDictionary(designID))
        End Function

        Public Function GetDictionaryText(ByVal designID As Integer) As System.Data.DataTable Implements IService1.GetDictionaryText
            Return Invoke(Function(channel) channel.GetDictionaryText(designID))
        End Function

        Public Function GetSampleDat(ByVal designId As Integer) As String Implements IService1.GetSampleDat
            Return Invoke(Function(channel) channel.GetSampleDat(designId))
        End Function

        ''' <summary>
        ''' The color string is forwarded without parsing; any format it must follow is enforced, if
        ''' at all, by the service.
        ''' </summary>
        Public Sub PublishDesignColor(ByVal DesignID As Integer, ByVal DesignColor As String) Implements IService1.PublishDesignColor
            Invoke(Sub(channel) channel.PublishDesignColor(DesignID, DesignColor))
        End Sub

        Public Function GetContactInfo(ByVal ContactId As Integer) As System.Data.DataTable Implements IService1.GetContactInfo
            Return Invoke(Function(channel) channel.GetContactInfo(ContactId))
        End Function

        Public Function GetColorMap(ByVal brand As String, ByVal printer As String) As System.Data.DataTable Implements IService1.GetColorMap
            Return Invoke(Function(channel) channel.GetColorMap(brand, printer))
        End Function

        Public Sub SaveSampleData(ByVal designID As Integer, ByVal DesignData As String) Implements IService1.SaveSampleData
            Invoke(Sub(channel) channel.SaveSampleData(designID, DesignData))
        End Sub

        Public Sub SaveSetting(ByVal SettingType As String, ByVal ForeignID As Integer, ByVal PropertyName As String, ByVal Value As String) Implements IService1.SaveSetting
            Invoke(Sub(channel) channel.SaveSetting(SettingType, ForeignID, PropertyName, Value))
        End Sub

        Public Function GetSetting(ByVal SettingType As Object, ByVal ForeignID As Object, ByVal PropertyName As Object) As String Implements IService1.GetSetting
            Return Invoke(Function(channel) channel.GetSetting(SettingType, ForeignID, PropertyName))
        End Function

        Public Function GetPrinters(ByVal laser As Boolean) As System.Data.DataTable Implements IService1.GetPrinters
            Return Invoke(Function(channel) channel.GetPrinters(laser))
        End Function

        Public Function GetStocks(ByVal laser As Boolean) As System.Data.DataTable Implements IService1.GetStocks
            Return Invoke(Function(channel) channel.GetStocks(laser))
        End Function

        ''' <summary>
        ''' The laser flag and the country text are forwarded as they are; how the country is
        ''' matched is up to the service.
        ''' </summary>
        Public Function GetStocksByCountry(ByVal laser As Boolean, ByVal country As String) As System.Data.DataTable Implements IService1.GetStocksByCountry
            Return Invoke(Function(channel) channel.GetStocksByCountry(laser, country))
        End Function

        Public Function GetStock(ByVal modelNo As String) As System.Data.DataTable Implements IService1.GetStock
            Return Invoke(Function(channel) channel.GetStock(modelNo))
        End Function

        Public Function GetDesignElementsDescending(ByVal designId As Integer) As System.Data.DataTable Implements IService1.GetDesignElementsDescending
            Return Invoke(Function(channel) channel.GetDesignElementsDescending(designId))
        End Function

        ''' <summary>
        ''' Only the Integer code from the service shows whether the change happened. This proxy
        ''' does not compare the new password with its repeat.
        ''' </summary>
        Public Function ChangePassword(ByVal email As String, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeatPassword As String) As Integer Implements IService1.ChangePassword
            Return Invoke(Function(channel) channel.ChangePassword(email, oldPassword, newPassword, repeatPassword))
        End Function

        Public Function GetDesignSchema(ByVal DesignID As Integer) As System.Data.DataTable Implements IService1.GetDesignSchema
            Return Invoke(Function(channel) channel.GetDesignSchema(DesignID))
        End Function

        Public Sub LogActivity(ByVal ContactID As Integer, ByVal Action As ActionsEnum, ByVal SessionID As Integer, ByVal DesignID As Integer, ByVal Count As Integer) Implements IService1.LogActivity
            Invoke(Sub(channel) channel.LogActivity(ContactID, Action, SessionID, DesignID, Count))
        End Sub

        Public Sub SaveDesignDescription(ByVal DesignID As Integer, ByVal Description As String) Implements IService1.SaveDesignDescription
            Invoke(Sub(channel) channel.SaveDesignDescription(DesignID, Description))
        End Sub

        ''' <summary>
        ''' The colour components and the stripe count are forwarded with no range checks here.
        ''' </summary>
        Public Sub SaveColor(ByVal ColorID As Integer, ByVal Red As Integer, ByVal Green As Integer, ByVal Blue As Integer, ByVal Stripes As Integer) Implements IService1.SaveColor
            Invoke(Sub(channel) channel.SaveColor(ColorID, Red, Green, Blue, Stripes))
        End Sub

        Public Function GetCustomers() As System.Data.DataTable Implements IService1.GetCustomers
            Return Invoke(Function(channel) channel.GetCustomers())
        End Function

        Public Function GetCustomer(ByVal CustomerID As Integer) As System.Data.DataTable Implements IService1.GetCustomer
            Return Invoke(Function(channel) channel.GetCustomer(CustomerID))
        End Function

        Public Function GetColorPalettes() As System.Data.DataTable Implements IService1.GetColorPalettes
            Return Invoke(Function(channel) channel.GetColorPalettes())
        End Function

        Public Function GetDesignPaletteName(ByVal DesignID As Integer) As String Implements IService1.GetDesignPaletteName
            Return Invoke(Function(channel) channel.GetDesignPaletteName(DesignID))
        End Function
    End Class

End Namespace
