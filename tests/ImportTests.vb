''' <summary>Job 7: Tools > Import TQ 7 Designs converts TQ7 designs into the database through the SQL stand-in.</summary>
Module ImportTests
    ''' <summary>Signs in for customer 1001 (staff by default) and imports a sample file through the Tools menu.</summary>
    Private Function Import(ByVal file As String, Optional ByVal contact As Integer = 4, Optional ByVal thenAnswer As String = Nothing) As LabelSplash
        ' Staff sign-in shows a window that needs "OK", so for contact 4 it is queued first. The
        ' answers then come in order: OK, the file or Cancel, and then thenAnswer.
        If contact = 4 Then Answer("OK")
        Dim splash As LabelSplash = SplashOf(SignIn(contact, 1001))
        ' A bitmap file named in the .def is looked up from the current folder.
        Environment.CurrentDirectory = Path.Combine(Root, "tests", "data")
        ' A Nothing file cancels the file dialog. Otherwise the full path is typed into it and
        ' Open is clicked.
        If file Is Nothing Then Answer("Cancel") Else AnswerFile(Path.Combine(Root, "tests", "data", file))
        If thenAnswer IsNot Nothing Then Answer(thenAnswer)
        splash.ImportTQ7DesignsToolStripMenuItem.PerformClick()
        Return splash
    End Function

    Private Function DesignID(ByVal name As String) As Integer
        ' The name goes inside quotes in a DataTable.Select filter. Index (0) throws when no
        ' design has that name, so a failed import fails at this lookup.
        Return Common._service.GetDesignList(1001).Select("DesignName='" & name & "'")(0)("DesignID")
    End Function

    Public Sub ImportedDesignJoinsTheCatalog()
        Dim splash As LabelSplash = Import("Chart.def")
        Dim chartID As Integer = DesignID("Chart")
        Check(splash.panLabels.Controls.Find(chartID, False).Any, "in the catalog")
        Dim service = Common._service
        Dim elements As DataTable = service.GetDesignElements(chartID)
        ' The rows follow the element order in the .def file, so row 1 is the box and row 5 is the
        ' bitmap.
        Equal("label,box,text,text,barcode,bitmap,line", String.Join(",", elements.Rows.Cast(Of DataRow).Select(Function(r) r("ElementType"))), "elements")
        Dim box As DataRow = elements.Rows(1)
        Equal("20,30,160,200,2,30,5", String.Join(",", {box("Left"), box("Top"), box("Width"), box("Height"), box("BorderWidth"), box("ExtendSide1"), box("CodedRectFlags")}), "box")
        Check(Not IsDBNull(elements.Rows(5)("Bitmap")), "bitmap bytes stored")
        Dim schema As DataTable = service.GetDesignSchema(chartID)
        Equal("Last Name,First Name,Chart No,Year,Visit,Department,Date", String.Join(",", schema.Rows.Cast(Of DataRow).Select(Function(r) r("FieldName"))), "fields")
        ' A lookup field's list is stored as one string, with its items separated by CR LF.
        Equal("Cardiology" & vbCrLf & "Oncology" & vbCrLf & "Pediatrics", schema.Rows(5)("Data"), "lookup list")
        Equal(True, schema.Rows(4)("ReadOnly"), "a field marked not editable")
        Equal("CAR,ONC", String.Join(",", service.GetDictionary(chartID).Rows.Cast(Of DataRow).Select(Function(r) r("MatchString"))), "dictionary")
        Equal("SMITH~John~00012345~2026~00001~Cardiology~12/15/2026", service.GetSampleDat(chartID), "sample data")
        ' The sample data file is copied under the new design ID, next to the palette file read
        ' below.
        Check(File.Exists(Common._localDataPath & chartID & ".dat"), "data file copied")
        Dim palette As New DataTable
        palette.ReadXml(Common._localDataPath & chartID & ".color.xml")
        ' Columns R, G and B plus Stripes of the third palette row must hold the .def's colour:
        ' 255, 215, 0 with stripes 1.
        Equal("255,215,0,1", String.Join(",", {palette.Rows(2)("BackColorR"), palette.Rows(2)("BackColorG"), palette.Rows(2)("BackColorB"), palette.Rows(2)("Stripes")}), "imported colour")
    End Sub

    Public Sub ReconvertReplacesTheElementsAndTheThumbnail()
        Import("Chart.def")
        Dim chartID As Integer = DesignID("Chart")
        Dim thumbnail As String = Common._localDataPath & chartID & ".splash.bmp"
        ' A blank 10 by 10 bitmap replaces the thumbnail, so a redraw can be detected by its
        ' width.
        Call New Bitmap(10, 10).Save(thumbnail)
        Import("Chart.def")
        ' Importing the same name again must reuse the design ID rather than add a second design.
        Equal(chartID, DesignID("Chart"), "the same design")
        ' Seven matches the element list of a single import, so the old elements were replaced and
        ' not added to.
        Equal(7, Common._service.GetDesignElements(chartID).Rows.Count, "elements replaced, not doubled")
        Equal(1, Common._service.GetDictionaryText(chartID).Rows.Count, "dictionary text colours replaced, not doubled")
        Check(New Bitmap(thumbnail).Width > 10, "the thumbnail is drawn again")
    End Sub

    Public Sub MulFileMakesOneMultipleLabelSet()
        ' One .mul file brings in both Chart and ChartTab.
        Import("Folder.mul")
        Dim chartID As Integer = DesignID("Chart")
        Dim tabID As Integer = DesignID("ChartTab")
        ' The > 0 check keeps two designs that have no Mul set (both 0) from passing as one set.
        Check(Common._service.GetMulID(chartID) > 0 AndAlso Common._service.GetMulID(chartID) = Common._service.GetMulID(tabID), "one Mul set")
        Equal(tabID, Common._service.GetMulSiblingDesignID(chartID), "sibling")
    End Sub

    Public Sub CancelOrAContactBelowStaffImportsNothing()
        ' A cancelled file dialog must import nothing, and the count taken next is the baseline.
        Import(Nothing)
        Dim designs As Integer = Common._service.GetDesignList(1001).Rows.Count
        ' Contact 3 needs no "OK" for sign-in. The queued "OK" closes the refusal, whose text is
        ' then the last entry in Seen.
        Import("ChartTab.def", 3, "OK")
        Equal("Designs can only be imported by designers and technical support representatives.", Seen.Last, "a manager's answer")
        Equal(designs, Common._service.GetDesignList(1001).Rows.Count, "designs")
    End Sub
End Module
