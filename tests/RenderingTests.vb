Imports ZXing

''' <summary>Job 13: the label render, barcodes, picking, nudging, adding and removing elements.</summary>
Module RenderingTests
    ''' <summary>
    ''' Only Code 128 is looked for, with TryHarder on. Nothing comes back when no barcode is found,
    ''' so Equal then reports the missing text.
    ''' </summary>
    Private Function Decode(ByVal image As Bitmap) As String
        Dim reader As New BarcodeReader
        reader.Options.PossibleFormats = New List(Of BarcodeFormat) From {BarcodeFormat.CODE_128}
        reader.Options.TryHarder = True
        Dim result As Result = reader.Decode(image)
        Return If(result Is Nothing, Nothing, result.Text)
    End Function

    Public Sub LabelRendersColourCodesAndCode128FromTheRow()
        Dim design As Design = DesignTests.OpenChart()
        Dim label As Bitmap = design.LabelWorkSpace1.PrintSizeLabelBitmap
        ' "S" is a Letter colour of the TAB palette; the box starts at Left 20 (40 px).
        Dim s As DataRow = Common._colorMap.Select("ColorType='Letter' AND MatchString='S'")(0)
        ' Pixel (80, 300) lies inside the first letter box. The expected colour is the palette
        ' row's back colour at full alpha.
        Equal(Color.FromArgb(255, s("BackColorR"), s("BackColorG"), s("BackColorB")).ToArgb, label.GetPixel(80, 300).ToArgb, "colour of the first letter")
        ' The 700 by 200 crop at (2900, 250) of the print-size bitmap is where the Code 128 is
        ' expected.
        Equal("00012345", Decode(label.Clone(New Rectangle(2900, 250, 700, 200), label.PixelFormat)), "Code 128 of the chart number")
        ' A signed number takes the Code 39 check character of its characters.
        design.DataGridView1.Rows(0).Cells("Chart No").Value = "-5"
        Dim released As Boolean
        ' Reading Width of a freed Bitmap throws ArgumentException. The comparison with 0 is never
        ' true for a live bitmap, so released becomes True only through the Catch.
        Try : released = label.Width < 0 : Catch ex As ArgumentException : released = True : End Try
        Check(released, "the label it replaced is released")
        ' A fresh bitmap is fetched after the cell change, since the earlier one was released.
        label = design.LabelWorkSpace1.PrintSizeLabelBitmap
        Equal("-5", Decode(label.Clone(New Rectangle(2900, 250, 700, 200), label.PixelFormat)), "Code 128 beside the Code 39")
    End Sub

    Public Sub ConstantTextLongOutlineTextAndTranslatedMonthsRender()
        Dim design As Design = DesignTests.OpenChart()
        Dim row As DataGridViewRow = design.DataGridView1.Rows(0)
        ' spec returns the first ElementTable row with the given ElementID, so changes go straight
        ' into the open design's element rows.
        Dim spec = Function(id As Integer) design.LabelWorkSpace1.ElementTable.Select("ElementID=" & id)(0)
        ' Each change of a cell redraws the elements of its column.
        spec(14)("ConstantData") = "AB"
        spec(14)("FontWidth") = 20
        ' Clearing the Date cell triggers a redraw in which element 14's constant text must still
        ' appear, as the region check below expects.
        row.Cells("Date").Value = Nothing
        ' Element 4 gets its new data length and dictionary type before the Last Name cell
        ' changes, so the redraw uses them.
        spec(4)("DataLength") = 5
        spec(4)("DictionaryType") = 1
        row.Cells("Last Name").Value = "JONES"
        ' The year box coloured by month, with French month names: "02" is FÉV.
        spec(5)("CodedRectFlags") = 1
        spec(5)("TextFlags") = 18
        spec(5)("DataOffset") = 0
        row.Cells("Year").Value = "02"
        Dim label As Bitmap = design.LabelWorkSpace1.PrintSizeLabelBitmap
        ' Passes if any non-transparent pixel lies in the box x 2300 to 2499, y 316 to 395.
        Check((From x In Enumerable.Range(2300, 200), y In Enumerable.Range(316, 80) Where label.GetPixel(x, y).A > 0).Any, "constant text without a value")
        Dim february As DataRow = Common._colorMap.Select("IndexValue=109")(0)
        Equal(Color.FromArgb(255, february("BackColorR"), february("BackColorG"), february("BackColorB")).ToArgb, label.GetPixel(790, 300).ToArgb, "colour of February")
    End Sub

    Public Sub ClickSelectsAnElementAndArrowKeysNudgeIt()
        Dim design As Design = DesignTests.OpenChart()
        Dim picked As element = Nothing
        ' The handler keeps the element of the last click, which is Nothing after a click on an
        ' empty spot.
        AddHandler design.LabelPanelClicked, Sub(el) picked = el
        ' Last name: Left 590, baseline 110, Height 70 in spec units; the preview is 0.4 px a unit.
        Click(design.LabelWorkSpace1.LabelPanel1, New Point(250, 30))
        Equal("Last name", picked.Spec("Comment"), "element under the click")
        For i As Integer = 1 To 9
            Press(design.FindForm, Keys.Right)
        Next
        ' 590 + 9 presses = 599, one spec unit a press.
        Equal(599, picked.Spec("Left"), "nudged right at each press")
        Click(design.LabelWorkSpace1.LabelPanel1, New Point(990, 190))
        Check(picked Is Nothing, "empty spot clears the selection")
    End Sub

    Public Sub ElementsAreAddedAndRemoved()
        Dim workspace As LabelWorkSpace = DesignTests.OpenChart().LabelWorkSpace1
        Dim count As Integer = workspace.ElementTable.Rows.Count
        ' AddElement reaches the service, where design 1's element count grows by one.
        ' AddTableElement below only touches the open table and returns -1.
        Dim id As Integer = workspace.AddElement("text")
        Equal(count + 1, Common._service.GetDesignElements(1).Rows.Count, "added in the service")
        workspace.RemoveElement(id)
        Equal(count, workspace.ElementTable.Rows.Count, "removed")
        Equal(-1, workspace.AddTableElement("box"), "added to the open design only")
        workspace.RemoveTableElement(-1)
        Equal(count, workspace.ElementTable.Rows.Count, "removed from the open design")
        workspace.ElementTable.Rows.Clear()
        ' Even with every row cleared, AddTableElement still returns -1 for the first element.
        Equal(-1, workspace.AddTableElement("box"), "the first element of an empty design")
    End Sub
End Module
