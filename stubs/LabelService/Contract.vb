' Stand-in for the label service, not the real service: the copy of its contract that the stand-in serves.
Imports System.ServiceModel
Imports System.Runtime.Serialization

''' <summary>
''' The operations of the label service that the control calls, with the names, actions and
''' parameter names its client sends.
''' </summary>
<ServiceContract(Name:="IService1", [Namespace]:="http://tempuri.org/")> _
Public Interface IService1
    <OperationContract(Action:="http://tempuri.org/IService1/ServiceAvailable", ReplyAction:="http://tempuri.org/IService1/ServiceAvailableResponse")> _
    Function ServiceAvailable() As Boolean
    <OperationContract(Action:="http://tempuri.org/IService1/GetContactInfo", ReplyAction:="http://tempuri.org/IService1/GetContactInfoResponse")> _
    Function GetContactInfo(ByVal ContactId As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetCustomers", ReplyAction:="http://tempuri.org/IService1/GetCustomersResponse")> _
    Function GetCustomers() As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetCustomer", ReplyAction:="http://tempuri.org/IService1/GetCustomerResponse")> _
    Function GetCustomer(ByVal CustomerID As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/ChangePassword", ReplyAction:="http://tempuri.org/IService1/ChangePasswordResponse")> _
    Function ChangePassword(ByVal email As String, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeatPassword As String) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/LogActivity", ReplyAction:="http://tempuri.org/IService1/LogActivityResponse")> _
    Sub LogActivity(ByVal ContactID As Integer, ByVal Action As ActionsEnum, ByVal SessionID As Integer, ByVal DesignID As Integer, ByVal Count As Integer)
    <OperationContract(Action:="http://tempuri.org/IService1/GetCustomerPrintTotals", ReplyAction:="http://tempuri.org/IService1/GetCustomerPrintTotalsResponse")> _
    Function GetCustomerPrintTotals(ByVal CustomerID As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDesignList", ReplyAction:="http://tempuri.org/IService1/GetDesignListResponse")> _
    Function GetDesignList(ByVal customerId As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDesign", ReplyAction:="http://tempuri.org/IService1/GetDesignResponse")> _
    Function GetDesign(ByVal designId As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDesignElements", ReplyAction:="http://tempuri.org/IService1/GetDesignElementsResponse")> _
    Function GetDesignElements(ByVal designId As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDesignSchema", ReplyAction:="http://tempuri.org/IService1/GetDesignSchemaResponse")> _
    Function GetDesignSchema(ByVal DesignID As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDictionary", ReplyAction:="http://tempuri.org/IService1/GetDictionaryResponse")> _
    Function GetDictionary(ByVal designID As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDictionaryText", ReplyAction:="http://tempuri.org/IService1/GetDictionaryTextResponse")> _
    Function GetDictionaryText(ByVal designID As Integer) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetDesignHeight", ReplyAction:="http://tempuri.org/IService1/GetDesignHeightResponse")> _
    Function GetDesignHeight(ByVal DesignID As Integer) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/GetSampleDat", ReplyAction:="http://tempuri.org/IService1/GetSampleDatResponse")> _
    Function GetSampleDat(ByVal designId As Integer) As String
    <OperationContract(Action:="http://tempuri.org/IService1/SaveSampleData", ReplyAction:="http://tempuri.org/IService1/SaveSampleDataResponse")> _
    Sub SaveSampleData(ByVal designID As Integer, ByVal DesignData As String)
    <OperationContract(Action:="http://tempuri.org/IService1/SaveDesignDescription", ReplyAction:="http://tempuri.org/IService1/SaveDesignDescriptionResponse")> _
    Sub SaveDesignDescription(ByVal DesignID As Integer, ByVal Description As String)
    <OperationContract(Action:="http://tempuri.org/IService1/DeleteDesign", ReplyAction:="http://tempuri.org/IService1/DeleteDesignResponse")> _
    Sub DeleteDesign(ByVal designId As Integer, ByVal password As String)
    <OperationContract(Action:="http://tempuri.org/IService1/AddDesignElement", ReplyAction:="http://tempuri.org/IService1/AddDesignElementResponse")> _
    Function AddDesignElement(ByVal designID As Integer, ByVal elementType As String) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/DeleteDesignElement", ReplyAction:="http://tempuri.org/IService1/DeleteDesignElementResponse")> _
    Sub DeleteDesignElement(ByVal designID As Integer, ByVal elementID As Integer)
    <OperationContract(Action:="http://tempuri.org/IService1/GetNextIncrement", ReplyAction:="http://tempuri.org/IService1/GetNextIncrementResponse")> _
    Function GetNextIncrement(ByVal DesignID As Integer, ByVal FieldID As Integer) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/GetMulID", ReplyAction:="http://tempuri.org/IService1/GetMulIDResponse")> _
    Function GetMulID(ByVal DesignID As Integer) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/GetMulSiblingDesignID", ReplyAction:="http://tempuri.org/IService1/GetMulSiblingDesignIDResponse")> _
    Function GetMulSiblingDesignID(ByVal DesignID As Integer) As Integer
    <OperationContract(Action:="http://tempuri.org/IService1/PublishDesignColor", ReplyAction:="http://tempuri.org/IService1/PublishDesignColorResponse")> _
    Sub PublishDesignColor(ByVal DesignID As Integer, ByVal DesignColor As String)
    <OperationContract(Action:="http://tempuri.org/IService1/GetColorMap", ReplyAction:="http://tempuri.org/IService1/GetColorMapResponse")> _
    Function GetColorMap(ByVal brand As String, ByVal printer As String) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetColorPalettes", ReplyAction:="http://tempuri.org/IService1/GetColorPalettesResponse")> _
    Function GetColorPalettes() As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetStock", ReplyAction:="http://tempuri.org/IService1/GetStockResponse")> _
    Function GetStock(ByVal modelNo As String) As DataTable
    <OperationContract(Action:="http://tempuri.org/IService1/GetStocksByCountry", ReplyAction:="http://tempuri.org/IService1/GetStocksByCountryResponse")> _
    Function GetStocksByCountry(ByVal laser As Boolean, ByVal country As String) As DataTable
End Interface

<DataContract(Name:="ActionsEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/MelteLio.Service")> _
Public Enum ActionsEnum
    <EnumMember()> SignIn = 0
    <EnumMember()> SignOut = 1
    <EnumMember()> LoadDesign = 2
    <EnumMember()> PrintLabel = 3
    <EnumMember()> PrintTestLabel = 4
    <EnumMember()> FailedSignIn = 5
    <EnumMember()> DeleteLabel = 6
    <EnumMember()> ImportLabel = 7
    <EnumMember()> SaveLabel = 8
    <EnumMember()> PrintLabelFailed = 9
End Enum
