' Declares the COM IObjectSafety interface together with its result codes, its option flags and a
' three-value mode enum. PreserveSig makes each method hand back the HRESULT-style value as its
' result instead of raising an exception, so an implementer reports NoInterface or Fail by
' returning it. The option values are single bits that are combined with Or.
Imports System.Runtime.InteropServices

<ComVisible(True), ComImport(), Guid("CB5BDC81-93C1-11CF-8F20-00805F2CD064"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IObjectSafety
    <PreserveSig()> _
    Function GetInterfaceSafetyOptions(ByRef riid As Guid, ByRef pdwSupportedOptions As IObjectSafetyOptions, ByRef pdwEnabledOptions As IObjectSafetyOptions) As IObjectSafetyReturnValues
    <PreserveSig()> _
    Function SetInterfaceSafetyOptions(ByRef riid As Guid, ByVal dwOptionSetMask As Integer, ByVal dwEnabledOptions As Integer) As IObjectSafetyReturnValues
End Interface

<ComVisible(True), Flags()> _
Public Enum IObjectSafetyReturnValues As Integer
    Ok = &H0
    NoInterface = &H80004002
    Fail = &H80004005
End Enum

<ComVisible(True), Flags()> _
Public Enum IObjectSafetyOptions As Integer
    ForUntrustedCallers = &H1
    ForUntrustedData = &H2
    UsesDispatchEx = &H4
    UsesSecurityManager = &H8
End Enum

Public Enum ModeEnum
    Design
    Admin
    User
End Enum
