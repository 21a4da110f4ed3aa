' Stand-in for the label service, not the real service: its answers to the control's calls.

''' <summary>
''' The label service's answers, worked on the shared DataSet of Store.
''' </summary>
Public Class Service1
    Implements IService1

    ' The key the control sends with DeleteDesign.
    Private Const DeleteKey As String = "YOUR_DELETE_KEY"

    Public Function ServiceAvailable() As Boolean Implements IService1.ServiceAvailable
        Return True
    End Function

    Public Function GetContactInfo(ByVal ContactId As Integer) As DataTable Implements IService1.GetContactInfo
        SyncLock Data
            Return Query("Contact", "ContactID=" & ContactId, "", "ContactID", "CustomerID", "FullName", "Email", "SecurityLevel")
        End SyncLock
    End Function

    Public Function GetCustomers() As DataTable Implements IService1.GetCustomers
        SyncLock Data
            Return Query("Customer", "", "CompanyName", "CustomerID", "AccountNo", "CompanyName")
        End SyncLock
    End Function

    Public Function GetCustomer(ByVal CustomerID As Integer) As DataTable Implements IService1.GetCustomer
        SyncLock Data
            Return Query("Customer", "CustomerID=" & CustomerID, "")
        End SyncLock
    End Function

    ''' <summary>0 when the password changed; 1 for an unknown account or wrong old password, 2 when
    ''' the new password and its repeat differ or are empty.</summary>
    Public Function ChangePassword(ByVal email As String, ByVal oldPassword As String, ByVal newPassword As String, ByVal repeatPassword As String) As Integer Implements IService1.ChangePassword
        SyncLock Data
            Dim contacts() As DataRow = Data.Tables("Contact").Select("Email=" & Quote(email))
            If contacts.Length = 0 OrElse contacts(0)("Password") <> oldPassword Then Return 1
            If newPassword = "" OrElse newPassword <> repeatPassword Then Return 2
            contacts(0)("Password") = newPassword
            Save()
            Return 0
        End SyncLock
    End Function

    Public Sub LogActivity(ByVal ContactID As Integer, ByVal Action As ActionsEnum, ByVal SessionID As Integer, ByVal DesignID As Integer, ByVal Count As Integer) Implements IService1.LogActivity
        SyncLock Data
            AddRow("Activity", "ContactID", ContactID, "Action", CInt(Action), "SessionID", SessionID, "DesignID", DesignID, "Count", Count, "Logged", Now)
            If Action = ActionsEnum.PrintLabel Then
                For Each contact As DataRow In Data.Tables("Contact").Select("ContactID=" & ContactID)
                    For Each customer As DataRow In Data.Tables("Customer").Select("CustomerID=" & contact("CustomerID"))
                        customer("Prints") += Count
                    Next
                Next
            End If
            Save()
        End SyncLock
    End Sub

    Public Function GetCustomerPrintTotals(ByVal CustomerID As Integer) As DataTable Implements IService1.GetCustomerPrintTotals
        SyncLock Data
            Return Query("Customer", "CustomerID=" & CustomerID, "", "CustomerID", "Credits", "Prints")
        End SyncLock
    End Function

    Public Function GetDesignList(ByVal customerId As Integer) As DataTable Implements IService1.GetDesignList
        SyncLock Data
            Return Query("Design", "CustomerID=" & customerId, "DesignID", "DesignID", "DesignName", "Description")
        End SyncLock
    End Function

    Public Function GetDesign(ByVal designId As Integer) As DataTable Implements IService1.GetDesign
        SyncLock Data
            Dim design As DataTable = Query("Design", "DesignID=" & designId, "")
            ' A design without a published palette has no Color.
            For Each row As DataRow In design.Rows
                If row("Color") = "" Then row("Color") = DBNull.Value
            Next
            Return design
        End SyncLock
    End Function

    Public Function GetDesignElements(ByVal designId As Integer) As DataTable Implements IService1.GetDesignElements
        SyncLock Data
            Return Query("Element", "DesignID=" & designId, "ZOrder, ElementID")
        End SyncLock
    End Function

    Public Function GetDesignSchema(ByVal DesignID As Integer) As DataTable Implements IService1.GetDesignSchema
        SyncLock Data
            Return Query("DesignSchema", "DesignID=" & DesignID, "FieldID")
        End SyncLock
    End Function

    Public Function GetDictionary(ByVal designID As Integer) As DataTable Implements IService1.GetDictionary
        SyncLock Data
            Return Query("DesignDictionary", "DesignID=" & designID, "", "MatchString", "ColorIndex", "Stripes")
        End SyncLock
    End Function

    Public Function GetDictionaryText(ByVal designID As Integer) As DataTable Implements IService1.GetDictionaryText
        SyncLock Data
            Return Query("DesignDictionaryText", "DesignID=" & designID, "", "MatchString", "Red", "Green", "Blue")
        End SyncLock
    End Function

    ''' <summary>
    ''' The label's length in spec units: how far its elements reach from the left edge, which the
    ''' catalog shows as the thumbnail's height.
    ''' </summary>
    Public Function GetDesignHeight(ByVal DesignID As Integer) As Integer Implements IService1.GetDesignHeight
        SyncLock Data
            Dim height As Integer = 0
            For Each element As DataRow In Data.Tables("Element").Select("DesignID=" & DesignID)
                height = Math.Max(height, element("Left") + Math.Max(element("Width"), 0))
            Next
            Return height
        End SyncLock
    End Function

    Public Function GetSampleDat(ByVal designId As Integer) As String Implements IService1.GetSampleDat
        SyncLock Data
            For Each design As DataRow In Data.Tables("Design").Select("DesignID=" & designId)
                Return design("SampleDat")
            Next
            Return ""
        End SyncLock
    End Function

    Public Sub SaveSampleData(ByVal designID As Integer, ByVal DesignData As String) Implements IService1.SaveSampleData
        UpdateDesign(designID, "SampleDat", DesignData)
    End Sub

    Public Sub SaveDesignDescription(ByVal DesignID As Integer, ByVal Description As String) Implements IService1.SaveDesignDescription
        UpdateDesign(DesignID, "Description", Description)
    End Sub

    Public Sub PublishDesignColor(ByVal DesignID As Integer, ByVal DesignColor As String) Implements IService1.PublishDesignColor
        UpdateDesign(DesignID, "Color", DesignColor)
    End Sub

    Private Sub UpdateDesign(ByVal designID As Integer, ByVal column As String, ByVal value As String)
        SyncLock Data
            For Each design As DataRow In Data.Tables("Design").Select("DesignID=" & designID)
                design(column) = value
            Next
            Save()
        End SyncLock
    End Sub

    ''' <summary>Removes the design and every row that belongs to it; a wrong key removes nothing.</summary>
    Public Sub DeleteDesign(ByVal designId As Integer, ByVal password As String) Implements IService1.DeleteDesign
        If password <> DeleteKey Then Exit Sub
        SyncLock Data
            For Each table As String In New String() {"Design", "Element", "DesignSchema", "DesignDictionary", "DesignDictionaryText", "Increment", "MulLabel"}
                For Each row As DataRow In Data.Tables(table).Select("DesignID=" & designId)
                    row.Delete()
                Next
            Next
            Save()
        End SyncLock
    End Sub

    Public Function AddDesignElement(ByVal designID As Integer, ByVal elementType As String) As Integer Implements IService1.AddDesignElement
        SyncLock Data
            Dim element As DataRow = AddRow("Element", "DesignID", designID, "ElementType", elementType, "PaletteID", 15, "Top", 200, "Left", 200, _
                                            "Width", 200, "Height", 100, "TextAlignment", 1, "FontName", "arial", "FontHeight", 50, "FontWeight", 400, _
                                            "FontWidth", 20, "TextWidth", 20, "ColorFieldNo", -1, "ColorOffset", -1, "ColorLength", -1, _
                                            "ConstantData", "(New Element)", "BackGroundRed", 255, "BackGroundGreen", 255, "BackGroundBlue", 255, "Comment", "New")
            Save()
            Return element("ElementID")
        End SyncLock
    End Function

    Public Sub DeleteDesignElement(ByVal designID As Integer, ByVal elementID As Integer) Implements IService1.DeleteDesignElement
        SyncLock Data
            For Each element As DataRow In Data.Tables("Element").Select("DesignID=" & designID & " AND ElementID=" & elementID)
                element.Delete()
            Next
            Save()
        End SyncLock
    End Sub

    Public Function GetNextIncrement(ByVal DesignID As Integer, ByVal FieldID As Integer) As Integer Implements IService1.GetNextIncrement
        SyncLock Data
            Dim counters() As DataRow = Data.Tables("Increment").Select("DesignID=" & DesignID & " AND FieldID=" & FieldID)
            Dim counter As DataRow = counters.FirstOrDefault
            If counter Is Nothing Then counter = AddRow("Increment", "DesignID", DesignID, "FieldID", FieldID, "Value", 0)
            counter("Value") += 1
            Save()
            Return counter("Value")
        End SyncLock
    End Function

    Public Function GetMulID(ByVal DesignID As Integer) As Integer Implements IService1.GetMulID
        SyncLock Data
            For Each link As DataRow In Data.Tables("MulLabel").Select("DesignID=" & DesignID)
                Return link("MulID")
            Next
            Return 0
        End SyncLock
    End Function

    Public Function GetMulSiblingDesignID(ByVal DesignID As Integer) As Integer Implements IService1.GetMulSiblingDesignID
        Dim mulID As Integer = GetMulID(DesignID)
        SyncLock Data
            For Each link As DataRow In Data.Tables("MulLabel").Select("MulID=" & mulID & " AND DesignID<>" & DesignID)
                Return link("DesignID")
            Next
            Return 0
        End SyncLock
    End Function

    Public Function GetColorMap(ByVal brand As String, ByVal printer As String) As DataTable Implements IService1.GetColorMap
        SyncLock Data
            Return Query("ColorMap", "Brand=" & Quote(brand) & " AND Printer=" & Quote(printer), "IndexValue")
        End SyncLock
    End Function

    Public Function GetColorPalettes() As DataTable Implements IService1.GetColorPalettes
        SyncLock Data
            Dim palettes As DataTable = New DataView(Data.Tables("ColorMap"), "", "Brand, Printer", DataViewRowState.CurrentRows).ToTable("ColorPalettes", True, "Brand", "Printer")
            palettes.Columns.Add("DisplayMember", GetType(String))
            For Each palette As DataRow In palettes.Rows
                palette("DisplayMember") = palette("Brand") & " (" & palette("Printer") & ")"
            Next
            Return palettes
        End SyncLock
    End Function

    Public Function GetStock(ByVal modelNo As String) As DataTable Implements IService1.GetStock
        SyncLock Data
            Return Query("Stock", "ModelNo=" & Quote(modelNo), "")
        End SyncLock
    End Function

    Public Function GetStocksByCountry(ByVal laser As Boolean, ByVal country As String) As DataTable Implements IService1.GetStocksByCountry
        SyncLock Data
            Return Query("Stock", "Laser=" & laser & " AND Country LIKE " & Quote("%" & country & "%"), "ModelNo")
        End SyncLock
    End Function
End Class
