Imports ZXing

''' <summary>Job 13: the label render, barcodes, rulers, picking, nudging, adding and removing elements.</summary>
Module RenderingTests
    Private Function OpenChart() As Design
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllText(Common._localDataPath & "1.dat", "SMITH~John~00012345~2026~00001~Cardiology~12/15/2026")
        Return DesignTests.Open(SignIn(2, 1001), 1)
    End Function

    Private Function Decode(ByVal image As Bitmap) As String
        Dim reader As New BarcodeReader
        reader.Options.PossibleFormats = New List(Of BarcodeFormat) From {BarcodeFormat.CODE_128}
        reader.Options.TryHarder = True
        Dim result As Result = reader.Decode(image)
        Return If(result Is Nothing, Nothing, result.Text)
    End Function

    Public Sub Code128UsesSetsAAndBWithCheckSymbol()
        Equal("Chart-0042a", Decode(GenCode128.Code128Rendering.MakeBarcodeImage("Chart-0042a", 2, True)), "set B")
        Equal("AB" & vbTab & "12", Decode(GenCode128.Code128Rendering.MakeBarcodeImage("AB" & vbTab & "12", 2, True)), "switch to set A")
    End Sub

    Public Sub LabelRendersColourCodesAndCode128FromTheRow()
        Dim label As Bitmap = OpenChart().LabelWorkSpace1.PrintSizeLabelBitmap
        ' "S" is a Letter colour of the TAB palette; the box starts at Left 20 (40 px).
        Dim s As DataRow = Common._colorMap.Select("ColorType='Letter' AND MatchString='S'")(0)
        Equal(Color.FromArgb(255, s("BackColorR"), s("BackColorG"), s("BackColorB")).ToArgb, label.GetPixel(80, 300).ToArgb, "colour of the first letter")
        Equal("00012345", Decode(label.Clone(New Rectangle(1100, 700, 1300, 300), label.PixelFormat)), "Code 128 of the chart number")
    End Sub

    Public Sub ClickSelectsAnElementAndArrowKeysNudgeIt()
        Dim design As Design = OpenChart()
        Dim picked As element = Nothing
        AddHandler design.LabelPanelClicked, Sub(el) picked = el
        ' Last name: Left 590, baseline 110, Height 70 in spec units; the preview is 0.4 px a unit.
        Raise(design.LabelWorkSpace1.LabelPanel1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 250, 30, 0))
        Equal("Last name", picked.Spec("Comment"), "element under the click")
        Raise(design.LabelWorkSpace1.LabelPanel1, "OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Right))
        Equal(591, picked.Spec("Left"), "nudged right")
        Raise(design.LabelWorkSpace1.LabelPanel1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 990, 190, 0))
        Check(picked Is Nothing, "empty spot clears the selection")
    End Sub

    Public Sub ElementsAreAddedAndRemoved()
        Dim workspace As LabelWorkSpace = OpenChart().LabelWorkSpace1
        Dim count As Integer = workspace.ElementTable.Rows.Count
        Dim id As Integer = workspace.AddElement("text")
        Equal(count + 1, Common._service.GetDesignElements(1).Rows.Count, "added in the service")
        workspace.RemoveElement(id)
        Equal(count, workspace.ElementTable.Rows.Count, "removed")
        Equal(-1, workspace.AddTableElement("box"), "added to the open design only")
        workspace.RemoveTableElement(-1)
        Equal(count, workspace.ElementTable.Rows.Count, "removed from the open design")
    End Sub

    Public Sub RulerMarksInchesAtThePreviewScale()
        Dim ruler As New Ruler With {.Size = New Size(300, 20), .BackColor = Color.White, .ForeColor = Color.Black}
        Dim image As New Bitmap(300, 20)
        ruler.DrawToBitmap(image, New Rectangle(0, 0, 300, 20))
        ' 254 spec units an inch, 2 x 0.2 px a unit: 101.6 px an inch.
        Check(image.GetPixel(102, 2).ToArgb = Color.Black.ToArgb AndAlso image.GetPixel(203, 2).ToArgb = Color.Black.ToArgb, "inch ticks")
        Check(image.GetPixel(152, 2).ToArgb = Color.White.ToArgb AndAlso image.GetPixel(152, 15).ToArgb = Color.Black.ToArgb, "half inch tick")
    End Sub
End Module
