Imports System.Runtime.InteropServices

''' <summary>
''' The keys the hosting page sets on Crumbs.
''' </summary>
<ComVisible(True)> _
Public Interface ICrumbs
    Property Key0() As Integer
    Property Key1() As Integer
    Property Key2() As Integer
    Property Key3() As Integer
    Property Key4() As String
End Interface
