' Declares the client-side WCF service contract that the program calls through a proxy or channel
' built on this interface. Each method becomes a SOAP request whose Action header comes from its
' OperationContract attribute, and the caller blocks until the matching reply message arrives.
' Arguments are mostly integer identifiers, strings, Booleans and two enums. Results are scalars,
' strings or DataTable instances. The interface holds no state and enforces no call order, so each
' operation stands alone and any sequencing between calls is left to the caller and the service.
Option Strict On
Option Explicit On

Imports System

Namespace ServiceReference1
    
    ''' <summary>
    ''' ConfigurationName is the key an endpoint in the application configuration must use as its
    ''' contract name, so renaming the interface without editing that value keeps existing endpoint
    ''' configuration working. Friend limits direct use of the contract to this assembly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServiceReference1.IService1")>  _
    Friend Interface IService1
        
        ''' <summary>
        ''' Subs here are request-reply, not one-way, because no IsOneWay is set and a ReplyAction
        ''' is given. The caller still waits for an empty response, and a fault raised by the
        ''' service reaches the caller as an exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/SetDesignPaletteName", ReplyAction:="http://tempuri.org/IService1/SetDesignPaletteNameResponse")>  _
        Sub SetDesignPaletteName(ByVal DesignID As Integer, ByVal PaletteName As String)
        
        ''' <summary>
        ''' A DataTable result is serialized with its schema, so the column names and types callers
        ''' read are whatever the service puts into the table. Nothing in this contract fixes them,
        ''' and a column renamed on the service side breaks readers only at run time.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetCustomerPrintTotals", ReplyAction:="http://tempuri.org/IService1/GetCustomerPrintTotalsResponse")>  _
        Function GetCustomerPrintTotals(ByVal CustomerID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' Dispatch on the service side follows the Action string, not the method name. The method
        ''' can be renamed locally, but the Action and ReplyAction values must keep matching what
        ''' the service expects or the call fails with a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetNextIncrement", ReplyAction:="http://tempuri.org/IService1/GetNextIncrementResponse")>  _
        Function GetNextIncrement(ByVal DesignID As Integer, ByVal FieldID As Integer) As Integer
        
        ''' <summary>
        ''' The Integer result is passed back unchanged from the service. Its meaning is defined
        ''' there, not by this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/AddDesignElement", ReplyAction:="http://tempuri.org/IService1/AddDesignElementResponse")>  _
        Function AddDesignElement(ByVal designID As Integer, ByVal elementType As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/DeleteDesignElement", ReplyAction:="http://tempuri.org/IService1/DeleteDesignElementResponse")>  _
        Sub DeleteDesignElement(ByVal designID As Integer, ByVal elementID As Integer)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetEditorData", ReplyAction:="http://tempuri.org/IService1/GetEditorDataResponse")>  _
        Function GetEditorData() As System.Data.DataTable
        
        ''' <summary>
        ''' EditorTypeEnum travels through the data contract serializer by member name. The enum's
        ''' member names must therefore match the service's definition, and a value with no named
        ''' member cannot be serialized.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetEditorDataByType", ReplyAction:="http://tempuri.org/IService1/GetEditorDataByTypeResponse")>  _
        Function GetEditorDataByType(ByVal EditorType As EditorTypeEnum) As System.Data.DataTable
        
        ''' <summary>
        ''' This is a plain request-reply call like the others. If the service cannot be reached,
        ''' the result is a communication or timeout exception rather than a False return.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/ServiceAvailable", ReplyAction:="http://tempuri.org/IService1/ServiceAvailableResponse")>  _
        Function ServiceAvailable() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetMulID", ReplyAction:="http://tempuri.org/IService1/GetMulIDResponse")>  _
        Function GetMulID(ByVal DesignID As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetMulSiblingDesignID", ReplyAction:="http://tempuri.org/IService1/GetMulSiblingDesignIDResponse")>  _
        Function GetMulSiblingDesignID(ByVal DesignID As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignList", ReplyAction:="http://tempuri.org/IService1/GetDesignListResponse")>  _
        Function GetDesignList(ByVal customerId As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesign", ReplyAction:="http://tempuri.org/IService1/GetDesignResponse")>  _
        Function GetDesign(ByVal designId As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignElements", ReplyAction:="http://tempuri.org/IService1/GetDesignElementsResponse")>  _
        Function GetDesignElements(ByVal designId As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignHeight", ReplyAction:="http://tempuri.org/IService1/GetDesignHeightResponse")>  _
        Function GetDesignHeight(ByVal DesignID As Integer) As Integer
        
        ''' <summary>
        ''' The password is sent as an ordinary string parameter in the message body, alongside the
        ''' design identifier.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/DeleteDesign", ReplyAction:="http://tempuri.org/IService1/DeleteDesignResponse")>  _
        Sub DeleteDesign(ByVal designId As Integer, ByVal password As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetSampleData", ReplyAction:="http://tempuri.org/IService1/GetSampleDataResponse")>  _
        Function GetSampleData(ByVal designId As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDictionary", ReplyAction:="http://tempuri.org/IService1/GetDictionaryResponse")>  _
        Function GetDictionary(ByVal designID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDictionaryText", ReplyAction:="http://tempuri.org/IService1/GetDictionaryTextResponse")>  _
        Function GetDictionaryText(ByVal designID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' This is a separate operation from GetSampleData, with its own Action and reply action.
        ''' The two cannot be swapped by the caller even though their signatures are identical.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetSampleDat", ReplyAction:="http://tempuri.org/IService1/GetSampleDatResponse")>  _
        Function GetSampleDat(ByVal designId As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/PublishDesignColor", ReplyAction:="http://tempuri.org/IService1/PublishDesignColorResponse")>  _
        Sub PublishDesignColor(ByVal DesignID As Integer, ByVal DesignColor As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetContactInfo", ReplyAction:="http://tempuri.org/IService1/GetContactInfoResponse")>  _
        Function GetContactInfo(ByVal ContactId As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetColorMap", ReplyAction:="http://tempuri.org/IService1/GetColorMapResponse")>  _
        Function GetColorMap(ByVal brand As String, ByVal printer As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/SaveSampleData", ReplyAction:="http://tempuri.org/IService1/SaveSampleDataResponse")>  _
        Sub SaveSampleData(ByVal designID As Integer, ByVal DesignData As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/SaveSetting", ReplyAction:="http://tempuri.org/IService1/SaveSettingResponse")>  _
        Sub SaveSetting(ByVal SettingType As String, ByVal ForeignID As Integer, ByVal PropertyName As String, ByVal Value As String)
        
        ''' <summary>
        ''' The three parameters are typed Object so callers can pass strings, integers or enum
        ''' values. The serializer then writes each argument's runtime type into the message.
        ''' ServiceKnownType registers ActionsEnum and EditorTypeEnum so that values of those enums
        ''' can be serialized and deserialized when boxed in Object. Passing any other custom type
        ''' here fails with a serialization exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetSetting", ReplyAction:="http://tempuri.org/IService1/GetSettingResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ActionsEnum)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(EditorTypeEnum))>  _
        Function GetSetting(ByVal SettingType As Object, ByVal ForeignID As Object, ByVal PropertyName As Object) As String
        
        ''' <summary>
        ''' The laser flag is the only filter sent. The same flag is also the first argument of
        ''' GetStocks and GetStocksByCountry.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetPrinters", ReplyAction:="http://tempuri.org/IService1/GetPrintersResponse")>  _
        Function GetPrinters(ByVal laser As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetStocks", ReplyAction:="http://tempuri.org/IService1/GetStocksResponse")>  _
        Function GetStocks(ByVal laser As Boolean) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetStocksByCountry", ReplyAction:="http://tempuri.org/IService1/GetStocksByCountryResponse")>  _
        Function GetStocksByCountry(ByVal laser As Boolean, ByVal country As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetStock", ReplyAction:="http://tempuri.org/IService1/GetStockResponse")>  _
        Function GetStock(ByVal modelNo As String) As System.Data.DataTable
        
        ''' <summary>
        ''' This operation is distinct from GetDesignElements, with its own Action. It returns its
        ''' own DataTable rather than a reordered copy made on the client.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignElementsDescending", ReplyAction:="http://tempuri.org/IService1/GetDesignElementsDescendingResponse")>  _
        Function GetDesignElementsDescending(ByVal designId As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' All four strings, including the repeated new password, are sent to the service. The
        ''' integer result is produced there, so the caller must interpret it according to the
        ''' service's conventions.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/ChangePassword", ReplyAction:="http://tempuri.org/IService1/ChangePasswordResponse")>  _
        Function ChangePassword(ByVal email As String, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeatPassword As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignSchema", ReplyAction:="http://tempuri.org/IService1/GetDesignSchemaResponse")>  _
        Function GetDesignSchema(ByVal DesignID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' ActionsEnum is serialized by member name, as with EditorTypeEnum in GetEditorDataByType.
        ''' The remaining arguments are plain integers sent as given.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/LogActivity", ReplyAction:="http://tempuri.org/IService1/LogActivityResponse")>  _
        Sub LogActivity(ByVal ContactID As Integer, ByVal Action As ActionsEnum, ByVal SessionID As Integer, ByVal DesignID As Integer, ByVal Count As Integer)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/SaveDesignDescription", ReplyAction:="http://tempuri.org/IService1/SaveDesignDescriptionResponse")>  _
        Sub SaveDesignDescription(ByVal DesignID As Integer, ByVal Description As String)
        
        ''' <summary>
        ''' The color components and stripe count are plain Integers. No range is enforced by this
        ''' contract, so any bounds checking happens in the caller or the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/SaveColor", ReplyAction:="http://tempuri.org/IService1/SaveColorResponse")>  _
        Sub SaveColor(ByVal ColorID As Integer, ByVal Red As Integer, ByVal Green As Integer, ByVal Blue As Integer, ByVal Stripes As Integer)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetCustomers", ReplyAction:="http://tempuri.org/IService1/GetCustomersResponse")>  _
        Function GetCustomers() As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetCustomer", ReplyAction:="http://tempuri.org/IService1/GetCustomerResponse")>  _
        Function GetCustomer(ByVal CustomerID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetColorPalettes", ReplyAction:="http://tempuri.org/IService1/GetColorPalettesResponse")>  _
        Function GetColorPalettes() As System.Data.DataTable
        
        ''' <summary>
        ''' This operation returns the palette name as a single String. It is the reading
        ''' counterpart to SetDesignPaletteName, which takes the same DesignID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IService1/GetDesignPaletteName", ReplyAction:="http://tempuri.org/IService1/GetDesignPaletteNameResponse")>  _
        Function GetDesignPaletteName(ByVal DesignID As Integer) As String
        
    End Interface
    
End Namespace
