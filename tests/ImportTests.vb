''' <summary>Job 7: TQ7 designs converted into the database through the SQL stand-in.</summary>
Module ImportTests
    Public Sub ImportAndReconvertAndMultipleLabelSet()
        Answer("OK")
        SignIn(4, 1003)
        Dim folder As String = Path.Combine(Root, "tests", "data")
        ' A bitmap file named in the .def is looked up from the current folder.
        Environment.CurrentDirectory = folder
        Dim chartID As Integer = New Convert2().Convert(1001, Path.Combine(folder, "Chart.def"))
        Dim service = Common._service
        Equal("Chart", service.GetDesign(chartID).Rows(0)("DesignName"), "design added")
        Dim elements As DataTable = service.GetDesignElements(chartID)
        Equal("label,box,text,text,barcode,bitmap,line", String.Join(",", elements.Rows.Cast(Of DataRow).Select(Function(r) r("ElementType"))), "elements")
        Dim box As DataRow = elements.Rows(1)
        Equal("20,30,160,200,2,30,5", String.Join(",", {box("Left"), box("Top"), box("Width"), box("Height"), box("BorderWidth"), box("ExtendSide1"), box("CodedRectFlags")}), "box")
        Check(Not IsDBNull(elements.Rows(5)("Bitmap")), "bitmap bytes stored")
        Dim schema As DataTable = service.GetDesignSchema(chartID)
        Equal("Last Name,First Name,Chart No,Year,Visit,Department,Date", String.Join(",", schema.Rows.Cast(Of DataRow).Select(Function(r) r("FieldName"))), "fields")
        Equal("Cardiology" & vbCrLf & "Oncology" & vbCrLf & "Pediatrics", schema.Rows(5)("Data"), "lookup list")
        Equal(True, schema.Rows(4)("ReadOnly"), "a field marked not editable")
        Equal("CAR,ONC", String.Join(",", service.GetDictionary(chartID).Rows.Cast(Of DataRow).Select(Function(r) r("MatchString"))), "dictionary")
        Equal("SMITH~John~00012345~2026~00001~Cardiology~12/15/2026", service.GetSampleDat(chartID), "sample data")
        Check(File.Exists(Common._localDataPath & chartID & ".dat"), "data file copied")
        Dim palette As New DataTable
        palette.ReadXml(Common._localDataPath & chartID & ".color.xml")
        Equal("255,215,0,1", String.Join(",", {palette.Rows(2)("BackColorR"), palette.Rows(2)("BackColorG"), palette.Rows(2)("BackColorB"), palette.Rows(2)("Stripes")}), "imported colour")

        Equal(chartID, New Convert2().Convert(1001, Path.Combine(folder, "Chart.def")), "reconverted into the same design")
        Equal(7, service.GetDesignElements(chartID).Rows.Count, "elements replaced, not doubled")

        Call New Convert2().ConvertMul(1001, Path.Combine(folder, "Folder.mul"))
        Dim tabID As Integer = service.GetDesignList(1001).Select("DesignName='ChartTab'")(0)("DesignID")
        Check(service.GetMulID(chartID) > 0 AndAlso service.GetMulID(chartID) = service.GetMulID(tabID), "one Mul set")
        Equal(tabID, service.GetMulSiblingDesignID(chartID), "sibling")
    End Sub
End Module
