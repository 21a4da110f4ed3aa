' Lays out a design's label images on tall 600 dpi bitmap sheets, shows a reduced copy over
' outlines of the chosen label stock, and prints the sheets through a PrintDocument. Load restores
' the printer type and stock for the current design; LoadStockSettings reads the stock row and
' margins, then AssembleFirstPage builds one sheet into _sheets and ScaleSheets reduces it into
' _halfSheets, which pbPrint_Paint draws. Print shows the dialog and calls PrintPages, which
' rebuilds every sheet and sets _activeSheet before each _document.Print so that
' _document_PrintPage can draw it. Settings are stored under a name plus _designID, and _stock
' must be loaded before anything is assembled, painted or printed.
Imports System
Imports System.Data
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Windows.Forms

Public Class LabelPrint

#Region "Variables"
  ''' <summary>
  ''' Taken from the first label image in AssembleFirstPage; PrintPages reuses _labelWidth as each
  ''' sheet's width, so a sheet must have been assembled before printing.
  ''' </summary>
  Private _labelWidth As Integer  'width of each label in the layout
  Private _labelHeight As Integer 'height of each label in the layout
  Private _landscape As Boolean   'true if sheet is landscape
  Private _testLabels As Boolean  'true if test labels
  ''' <summary>
  ''' AssembleFirstPage empties this list and adds one sheet, so it holds at most one bitmap.
  ''' </summary>
  Private _sheets As New List(Of Bitmap) 'full scale label sheets
  ''' <summary>
  ''' ScaleSheets fills this with one reduced copy, and pbPrint_Paint draws only its first entry.
  ''' </summary>
  Private _halfSheets As New List(Of Bitmap) 'reduced scale label sheets
  ''' <summary>
  ''' AssembleFirstPage returns early until this is set at the end of Load, so the stock loading
  ''' done during Load builds no sheet.
  ''' </summary>
  Private _loaded As Boolean      'true if form is loaded
  ''' <summary>
  ''' PrintPages sets this to the page bitmap just before each _document.Print, and
  ''' _document_PrintPage reads it.
  ''' </summary>
  Private _activeSheet As Bitmap  'bitmap sent to the printer
  ''' <summary>
  ''' Counts the label images drawn; AssembleFirstPage and PrintPages both reset it, and the count
  ''' left by PrintPages is what Print logs.
  ''' </summary>
  Private _totalLabels As Integer = 0
  ''' <summary>
  ''' Row of the selected stock, set by LoadStockSettings; margins, sizes, LabelsPerPage, Portrait
  ''' and MultipleLabel are all read from it.
  ''' </summary>
  Private _stock As DataRow
  Private _mouseOverVert As Boolean
  ''' <summary>
  ''' WithEvents lets _document_PrintPage handle PrintPage, which each _document.Print call raises
  ''' for the current _activeSheet.
  ''' </summary>
  Public WithEvents _document As PrintDocument
  Private Shared ReadOnly _printerDefaults As PrintDocument
#End Region

#Region "Initialization"
  Shared Sub New()
    ' Made before any step 3's own document: Mono gives the printer's default paper to the first
    ' PrintDocument of a process only.
    _printerDefaults = New PrintDocument
  End Sub

  Public Sub New()
    _document = New PrintDocument

    InitializeComponent()
  End Sub

  Private Sub LabelPrint_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
    ' Dispose can come twice, when step 3 is left and then opened again.
    If _sheets IsNot Nothing Then
      ' Concat frees full and reduced sheets in one pass; the lists are set to Nothing below,
      ' which is what the check above detects on a repeated Dispose.
      For Each bmp As Bitmap In _sheets.Concat(_halfSheets)
        bmp.Dispose()
      Next
    End If
    _sheets = Nothing
    _halfSheets = Nothing
    _activeSheet = Nothing
    _document = Nothing
    ' With _labelImages cleared, AssembleFirstPage returns at its first check.
    _labelImages = Nothing
    GC.Collect()

  End Sub

  Private Sub LabelPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'set printer type & label layout
    If ReadSetting("Stock" & _designID.ToString(), "unknown") = "unknown" Then
      ' No stock is stored for this design, so ReadSetting returned its default; a laser printer
      ' and a fixed stock model are used.
      SetPrinterType("Laser")
      LoadStockSettings("6321-00-CLCOM")
      cmbPrinterType.SelectedText = "Laser"
      cmbStock.Text = "6321-00-CLCOM"
    Else
      ' SetPrinterType runs first because it rebinds cmbStock's list for that printer type; the
      ' stored stock is loaded and shown after.
      SetPrinterType(ReadSetting("PrinterType" & _designID.ToString(), ""))
      LoadStockSettings(ReadSetting("Stock" & _designID.ToString(), ""))
      cmbPrinterType.SelectedText = ReadSetting("PrinterType" & _designID.ToString(), "")
      cmbStock.Text = ReadSetting("Stock" & _designID.ToString(), "6321-00-CLCOM")
    End If

    ' nupVert has no ValueChanged handler here; a new vertical spacing reaches the preview when
    ' the mouse leaves the control.
    AddHandler nupVert.MouseLeave, AddressOf MouseLeaveVert

    _loaded = True
  End Sub

  Public Sub LoadStockSettings(ByVal labelStock As String)

    ' An empty model name leaves the current stock and all controls unchanged.
    If labelStock.Length = 0 Then Exit Sub

    ' Only the first row of the returned table is used.
    _stock = _service.GetStock(labelStock).Rows(0)

    'set starting values
    nupTop.Value = CDec(ReadSetting("TopMargin" & _designID.ToString(), 0))
    nupLeft.Value = CDec(ReadSetting("LeftMargin" & _designID.ToString(), 0))
    ' The stored spacing for this design wins, and the stock's VertLabelDistance is only the
    ' fallback; both margins fall back to 0.
    nupVert.Value = CDec(ReadSetting("Height" & _designID.ToString(), _stock("VertLabelDistance")))

    ' nupStart can start at most at the last label of a page, and lblCount holds the per-page
    ' count that the sheet builders parse as the number of slots.
    nupStart.Maximum = CInt(_stock("LabelsPerPage"))
    lblCount.Text = CInt(_stock("LabelsPerPage"))

    ' Saving the model here is what lets Load restore this stock for the design next time.
    WriteSetting("Labels" & _designID.ToString(), lblCount.Text)
    WriteSetting("Stock" & _designID.ToString(), _stock("ModelNo"))

    ' The preview box is page size × PRINT_PREVIEW_RATIO × 2, with width and height swapped when
    ' the stock is not portrait.
    If _stock("Portrait") Then
      pbPrint.Width = _stock("PageWidth") * PRINT_PREVIEW_RATIO * 2
      pbPrint.Height = _stock("PageHeight") * PRINT_PREVIEW_RATIO * 2
    Else
      pbPrint.Width = _stock("PageHeight") * PRINT_PREVIEW_RATIO * 2
      pbPrint.Height = _stock("PageWidth") * PRINT_PREVIEW_RATIO * 2
    End If

    chkLabelOutlines.Checked = ReadSetting("PrintOutline" & _designID.ToString(), False)
    ' Called last, after margins, spacing and the label count are set, because it reads all of
    ' them.
    AssembleFirstPage()

  End Sub

  Public Sub AssembleFirstPage()
    'start with preliminary label images

    If _labelImages Is Nothing Then Exit Sub

    If _labelImages.Count = 0 Then Exit Sub

    ' The first image alone fixes _labelWidth and _labelHeight; later images are drawn at their
    ' own size.
    Dim labelImage As New Bitmap(_labelImages(0))

    _labelHeight = labelImage.Height
    _labelWidth = labelImage.Width
    labelImage.Dispose()

    ' Each check exits before the old sheets are disposed, so a failed rebuild keeps the last
    ' preview.
    If lblCount.Text = "" Then Exit Sub
    If nupVert.Value = 0 Then Exit Sub
    If _labelHeight = 0 Then Exit Sub
    If _labelWidth = 0 Then Exit Sub
    If Not _loaded Then Exit Sub

    Dim resolution As Integer = 600 'Printer resolution

    Me.Cursor = Cursors.WaitCursor

    ' Old sheets are disposed before the lists are cleared, freeing their bitmaps without waiting
    ' for finalization.
    For Each bmp As Bitmap In _sheets
      bmp.Dispose()
    Next

    _sheets.Clear()

    GC.Collect()

    For Each bmp As Bitmap In _halfSheets
      bmp.Dispose()
    Next

    _halfSheets.Clear()

    GC.Collect()
    _totalLabels = 0

    ' nupStart is 1-based: a start of 3 puts the first image in slot 2, leaving two labels of a
    ' part-used sheet empty.
    Dim labelIndex As Integer = CInt(nupStart.Value - 1) 'index of the starting label
    Dim defaultSheet As Bitmap

    Dim vImageIndex As Integer = 0

    'reset page to full scale image before redrawing
    If _stock("MultipleLabel") Then
      ' Height is spacing × 2 per slot plus 50 pixels: spacing 500 with 10 labels gives
      ' 500×2×10+50 = 10050. Multiple-label stock gets two extra rows.
      defaultSheet = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * (CDbl(lblCount.Text) + 2)) + 50)
    Else
      defaultSheet = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * CDbl(lblCount.Text)) + 50)
    End If

    defaultSheet.SetResolution(resolution, resolution)
    Dim g As Graphics = Graphics.FromImage(defaultSheet)

    For Each block As String In _labelImages

      'draw preliminary label layout at prescribed offset

      Dim bmp As New Bitmap(block)
      bmp.SetResolution(resolution, resolution)
      ' Each image goes at y = slot × nupVert × 2, so slot 3 with spacing 500 lands at 3000.
      g.DrawImage(bmp, 0, CInt(CDbl(labelIndex * nupVert.Value) * 2))
      bmp.Dispose()
      GC.Collect()

      'place a watermark behind it

      If _contactInfo("SecurityLevel") = 0 Then
        ' For contacts whose SecurityLevel is 0, SAMPLE is drawn in pink at the top-left of each
        ' label's slot.
        Using sampleFont As New Font("Arial", 60)
          g.DrawString("SAMPLE", _
                 sampleFont, Brushes.Pink, _
                  0, CInt(CDbl(labelIndex * nupVert.Value) * 2))
        End Using
      End If

      'draw extra label on non-printing margins

      If _stock("MultipleLabel") Then
        ' Extra labels are drawn only when there is one multi image per label image, so
        ' vImageIndex indexes both lists in step.
        If _multiLabelImages.Count = _labelImages.Count Then
          Dim bmpMulti As New Bitmap(_multiLabelImages(vImageIndex))
          bmpMulti.SetResolution(resolution, resolution)
          ' Choose maps the 1-based slot to a row: slots 0 and 1 use row 4, slots 2 and 3 row 5.
          ' Even slots draw at the left edge, odd ones 420 pixels left of the sheet's middle.
          If (labelIndex Mod 2) = 0 Then
            g.DrawImage(bmpMulti, 0, CInt((Choose(labelIndex + 1, 4, 4, 5, 5) * nupVert.Value) * 2))
          Else
            g.DrawImage(bmpMulti, CInt(_labelWidth / 2) - 420, CInt((Choose(labelIndex + 1, 4, 4, 5, 5) * nupVert.Value) * 2))
          End If
          bmpMulti.Dispose()
          GC.Collect()
        End If
      End If

      labelIndex += 1 'advance to next label

      vImageIndex += 1
      _totalLabels += 1

      ' The preview stops at the last slot of one sheet: starting at 3 on a 10-label sheet, at
      ' most 8 images are drawn.
      If labelIndex = CDbl(lblCount.Text) Then Exit For
    Next

    g.Dispose()
    GC.Collect()

    ' The sheet is stored only after its Graphics has been disposed.
    _sheets.Add(defaultSheet)

    ScaleSheets()

    ' Invalidate makes pbPrint_Paint draw the newly reduced sheet.
    pbPrint.Invalidate()

    Me.Cursor = Cursors.Default

  End Sub

  Private Sub ScaleSheets()

    ' Cleared without disposing, because AssembleFirstPage has already disposed these bitmaps
    ' before calling.
    _halfSheets.Clear()

    GC.Collect()

    'scale the first sheet down to 6.5% for the preview
    For Each bmp As Bitmap In _sheets
      ' Only the first sheet is reduced, by PRINT_PREVIEW_RATIO in each dimension; Exit For stops
      ' after it.
      Dim layoutScaleBmp As New Bitmap(CInt(bmp.Width * PRINT_PREVIEW_RATIO), CInt(bmp.Height * PRINT_PREVIEW_RATIO))
      Dim layoutGraphics As Graphics = Graphics.FromImage(layoutScaleBmp)
      layoutGraphics.DrawImage(bmp, 0, 0, _
                layoutScaleBmp.Width + 1, _
                layoutScaleBmp.Height + 1)
      layoutGraphics.Dispose()
      GC.Collect()
      _halfSheets.Add(layoutScaleBmp)
      Exit For
    Next

  End Sub

  Private Sub DrawLabelOutlines(ByVal g As Graphics, ByVal target As String)
    Dim paperLeft As Integer
    Dim paperTop As Integer
    Dim labelHeight As Integer
    Dim labelWidth As Integer
    Dim labelPen As Pen
    Dim pixelSize As Single
    Dim labelOutline As Rectangle
    Dim labelNum As Integer

    ' "print" uses a 0.4 scale with a solid grey pen and any other target 0.13 with a dotted red
    ' pen; a stock LabelHeight of 200 becomes 80 on paper and 26 in the preview.
    If target = "print" Then
      pixelSize = 0.4
      labelPen = New Pen(Color.Gray)
      labelPen.LineJoin = Drawing2D.LineJoin.Round
      labelPen.DashStyle = Drawing2D.DashStyle.Solid
      labelPen.Width = 1
    Else
      pixelSize = 0.13
      labelPen = New Pen(Color.Red)
      labelPen.DashStyle = Drawing2D.DashStyle.Dot
      labelPen.Width = 1
    End If

    paperLeft = _stock("LeftMargin") * pixelSize
    paperTop = _stock("TopMargin") * pixelSize
    labelHeight = _stock("LabelHeight") * pixelSize
    labelWidth = _stock("LabelWidth") * pixelSize

    ' One outline per label, at y = (spacing × index + stock top margin) × scale.
    For labelNum = 0 To _stock("LabelsPerPage") - 1
      If target = "print" Then
        If chkLabelOutlines.Checked Then
          ' On paper each row also moves up 3 per index and the nupLeft and nupTop offsets are
          ' added unscaled: index 2, spacing 500, top margin 50 gives (1000+50)×0.4−6 = 414.
          paperTop = ((nupVert.Value * labelNum) + _stock("TopMargin")) * pixelSize - (labelNum * 3)

          labelOutline = New Rectangle(nupLeft.Value + paperLeft, nupTop.Value + paperTop, labelWidth, labelHeight)
          Me.DrawRoundedRectangle(g, labelOutline, 10, labelPen)
        End If
      Else
        paperTop = ((nupVert.Value * labelNum) + _stock("TopMargin")) * pixelSize
        labelOutline = New Rectangle(paperLeft, paperTop, labelWidth, labelHeight)
        g.DrawRectangle(labelPen, labelOutline)
      End If
    Next

    If _stock("MultipleLabel") Then
      ' labelDistance is the scaled gap between labels (spacing minus label height); rows 4 and 5
      ' are split into two halves with that gap between them.
      Dim labelDistance As Integer = ((CInt(_stock("VertLabelDistance")) - CInt(_stock("LabelHeight"))) * pixelSize)

      For ln = 4 To 5
        If target = "print" Then
          If chkLabelOutlines.Checked Then
            paperTop = ((nupVert.Value * ln) + _stock("TopMargin")) * pixelSize - (ln * 3)

            Dim labelOutline1 = New Rectangle(nupLeft.Value + paperLeft, nupTop.Value + paperTop, labelWidth / 2 - (labelDistance / 2), labelHeight)
            Me.DrawRoundedRectangle(g, labelOutline1, 10, labelPen)

            Dim labelOutline2 = New Rectangle(nupLeft.Value + paperLeft + labelWidth / 2 + (labelDistance / 2), nupTop.Value + paperTop, labelWidth / 2 - (labelDistance / 2), labelHeight)
            Me.DrawRoundedRectangle(g, labelOutline2, 10, labelPen)
          End If
        Else
          paperTop = ((nupVert.Value * ln) + _stock("TopMargin")) * pixelSize

          Dim labelOutline1 = New Rectangle(paperLeft, paperTop, labelWidth / 2 - (labelDistance / 2), labelHeight)
          g.DrawRectangle(labelPen, labelOutline1)

          Dim labelOutline2 = New Rectangle(paperLeft + labelWidth / 2 + (labelDistance / 2), paperTop, labelWidth / 2 - (labelDistance / 2), labelHeight)
          g.DrawRectangle(labelPen, labelOutline2)
        End If
      Next
    End If

    ' Only the preview gets a caption naming the stock type and model number.
    If target = "preview" Then
      Dim labelFont As New Font("Arial", 8, FontStyle.Bold, GraphicsUnit.Pixel)
      g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
      g.DrawString(String.Concat("MELTELIO® ", IIf(_stock("Laser"), "Laser Labels", "Inkjet Labels").ToString(), " Model No. ", _stock("ModelNo").ToString()), labelFont, Brushes.Black, 35, 0)
      labelFont.Dispose()
    End If
    labelPen.Dispose()
  End Sub

#End Region

#Region "Change Stock"

  Private Sub butLoadSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butLoadSettings.Click

    If MessageBox.Show("Overwrite your current margin and space settings with this label stocks recommended settings?", "Label Stock Settings", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
      LoadStockSettings(cmbStock.Text)
    End If

  End Sub

  ''' <summary>
  ''' Each corner is a quarter arc in a diameter-square box moved to that corner in turn; the
  ''' straight sides run between the arc ends, half a diameter in from each corner.
  ''' </summary>
  Public Sub DrawRoundedRectangle(ByVal g As Graphics, ByVal rect As Rectangle, ByVal diameter As Integer, ByVal pen As Pen)
    ' Create a RectangleF that represents the coordinates where an arc joining 
    ' the top and left sides of the rectangle will be drawn. 
    Dim arcRect As New RectangleF(New Point(CType(rect.X, Single), CType(rect.Y, Single)), New SizeF(diameter, diameter))
    ' Draw the top-left arc and the top line
    g.DrawArc(pen, arcRect, 180, 90)
    g.DrawLine(pen, rect.X + CInt((diameter / 2)), rect.Y, rect.X + rect.Width - CInt(diameter / 2), rect.Y)
    ' Adjust the rectangle
    arcRect.X = rect.Right - diameter
    ' Draw the top-right arc and the right line
    g.DrawArc(pen, arcRect, 270, 90)
    g.DrawLine(pen, rect.X + rect.Width, rect.Y + CInt(diameter / 2), rect.X + rect.Width, rect.Y + rect.Height - CInt(diameter / 2))
    ' Adjust the rectangle
    arcRect.Y = rect.Bottom - diameter
    ' Draw the bottom-right arc and the bottom line
    g.DrawArc(pen, arcRect, 0, 90)
    g.DrawLine(pen, rect.X + CInt(diameter / 2), rect.Y + rect.Height, rect.X + rect.Width - CInt(diameter / 2), rect.Y + rect.Height)
    ' Adjust the rectangle
    arcRect.X = rect.Left
    ' Draw the bottom-left arc and the left line
    g.DrawArc(pen, arcRect, 90, 90)
    g.DrawLine(pen, rect.X, rect.Y + CInt(diameter / 2), rect.X, rect.Y + rect.Height - CInt(diameter / 2))

  End Sub

#End Region

#Region "Margins"

  Private Sub nupTop_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupTop.ValueChanged
    ' The preview box moves with the top margin: a value of 10 gives Fix(170) ×
    ' PRINT_PREVIEW_RATIO × 2.
    pbPrint.Top = Fix(CInt(nupTop.Value) * 2.0 + 150) * PRINT_PREVIEW_RATIO * 2
  End Sub

  Private Sub nupLeft_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nupLeft.ValueChanged
    ' Same as the top margin, with a base of 200: a value of 10 gives Fix(220) ×
    ' PRINT_PREVIEW_RATIO × 2.
    pbPrint.Left = Fix(CInt(nupLeft.Value) * 2.0 + 200) * PRINT_PREVIEW_RATIO * 2
  End Sub

#End Region

#Region "Preview"

  ''' <summary>
  ''' Attached to nupVert.MouseLeave in Load.
  ''' </summary>
  Private Sub MouseLeaveVert()
    AssembleFirstPage()
  End Sub

  Private Sub pbPrint_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbPrint.Paint

    ' Nothing is drawn until a sheet has been assembled and reduced.
    If _halfSheets.Count = 0 Then Exit Sub

    ' The reduced sheet is offset by the stock margins at preview scale; the dotted outlines are
    ' then drawn over it.
    e.Graphics.DrawImage(_halfSheets(0), CInt(CInt(_stock("LeftMargin")) * PRINT_PREVIEW_RATIO * 2), CInt(CInt(_stock("TopMargin")) * PRINT_PREVIEW_RATIO * 2))

    DrawLabelOutlines(e.Graphics, "preview")
  End Sub

#End Region

#Region "Printing"

  Private Sub nupStart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nupStart.ValueChanged
    AssembleFirstPage()
  End Sub

  'Printer Type
  Private Sub cmbPrinterType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrinterType.SelectedIndexChanged
    SetPrinterType(cmbPrinterType.Text)
  End Sub

  Private Sub SetPrinterType(ByVal printerType As String)
    cmbPrinterType.Text = printerType
    cmbStock.DisplayMember = "ModelNo"
    ' The list holds stocks for _country; True is passed only for the exact text "Laser", so any
    ' other type asks for non-laser stock.
    cmbStock.DataSource = _service.GetStocksByCountry(printerType = "Laser", _country)

  End Sub

  Private Sub lblCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    AssembleFirstPage()
  End Sub

  Public Sub Print()
    PrintDialog1.AllowSomePages = True
    PrintDialog1.AllowCurrentPage = True
    PrintDialog1.AllowSelection = True
    PrintDialog1.ShowHelp = True
    PrintDialog1.ShowNetwork = True
    PrintDialog1.PrinterSettings.Copies = 1
    PrintDialog1.UseEXDialog = True

    ' Paper size comes from _printerDefaults, made in the shared constructor, and orientation from
    ' the stock's Portrait flag.
    _document.DefaultPageSettings.PaperSize = _printerDefaults.DefaultPageSettings.PaperSize
    _document.DefaultPageSettings.Landscape = Not CBool(_stock("Portrait"))
    PrintDialog1.Document = _document

    ' Pages print only when the dialog returns OK; the user's answer then decides whether the run
    ' is logged as printed or failed, with PrintPages' label count.
    If PrintDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      PrintPages()
      If MessageBox.Show("Did all pages print correctly?", "Print Approval", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
        _service.LogActivity(_contactID, ActiveX.ServiceReference1.ActionsEnum.PrintLabel, Common.SessionID, _designID, _totalLabels)
      Else
        _service.LogActivity(_contactID, ActiveX.ServiceReference1.ActionsEnum.PrintLabelFailed, Common.SessionID, _designID, _totalLabels)
      End If
      _printTotals = _service.GetCustomerPrintTotals(_customerID)
    End If
  End Sub

  Public Sub PrintPages()
    Dim done As Boolean
    Dim resolution As Integer = 600
    Dim labelNum As Integer

    _totalLabels = 0
    ' Starts at the same 1-based nupStart slot as the preview; later sheets start at slot 0.
    labelNum = CInt(nupStart.Value) - 1
    Dim vImageIndex As Integer = 0

    Dim page As Bitmap

    If _stock("MultipleLabel") Then
      page = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * (CDbl(lblCount.Text) + 2)) + 50)
    Else
      page = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * CDbl(lblCount.Text)) + 50)
    End If

    page.SetResolution(resolution, resolution)
    Dim g As Graphics = Graphics.FromImage(page)
    g.Clear(Color.White)

    ' Unlike the preview, every label image is drawn, spilling over onto further sheets.
    For Each block As String In _labelImages
      Dim pageImage As New Bitmap(block)
      pageImage.SetResolution(resolution, resolution)
      g.DrawImage(pageImage, 0, CInt(CDbl(labelNum * nupVert.Value) * 2))
      pageImage.Dispose()
      GC.Collect()
      ' As in the preview, extra labels are drawn only when there is one multi image per label image.
      If _stock("MultipleLabel") AndAlso _multiLabelImages.Count = _labelImages.Count Then
        Dim bmpMulti As New Bitmap(_multiLabelImages(vImageIndex))
        bmpMulti.SetResolution(resolution, resolution)
        If (labelNum Mod 2) = 0 Then
          g.DrawImage(bmpMulti, 0, CInt(CInt(Choose(labelNum + 1, 4, 4, 5, 5)) * CInt(nupVert.Value) * 2.0))
        Else
          g.DrawImage(bmpMulti, CInt(_labelWidth / 2) - 420, CInt(CDbl(CInt(Choose(labelNum + 1, 4, 4, 5, 5)) * nupVert.Value) * 2))
        End If
        bmpMulti.Dispose()
        GC.Collect()
      End If

      If CInt(_contactInfo("SecurityLevel")) = 0 Then
        Using sampleFont As New Font("Arial", 60)
          g.DrawString("SAMPLE", _
                 sampleFont, Brushes.Pink, _
                  0, CInt(CDbl(labelNum * nupVert.Value) * 2))
        End Using
      End If

      labelNum += 1
      vImageIndex += 1
      _totalLabels += 1

      ' done is reset on each image, so it ends True only when the last image completed a sheet.
      done = False

      If labelNum = CInt(lblCount.Text) Then

        labelNum = 0

        ' At 508 dpi _document_PrintPage sizes the sheet as pixels × 100 / 508 hundredths of an
        ' inch, so a 5080-pixel-wide sheet prints 1000 wide.
        page.SetResolution(508, 508)
        _activeSheet = page
        ' Print raises PrintPage before returning, so the bitmap is disposed only after it has
        ' been drawn.
        _document.Print()

        g.Dispose()
        page.Dispose()
        _activeSheet.Dispose()
        GC.Collect()

        done = True

        ' Every sheet has the first sheet's size, its 50 pixel allowance included.
        If _stock("MultipleLabel") Then
          page = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * (CInt(lblCount.Text) + 2)) + 50)
        Else
          page = New Bitmap(_labelWidth, CInt(CDbl(nupVert.Value) * 2 * CInt(lblCount.Text)) + 50)
        End If

        page.SetResolution(resolution, resolution)
        g = Graphics.FromImage(page)
        g.Clear(Color.White)

      End If
    Next

    ' The Graphics goes before its sheet: libgdiplus crashes on one whose image is gone.
    g.Dispose()

    ' A partly filled last sheet is printed here; with no label images the loop never runs and the
    ' blank white page is printed.
    If Not done Then
      page.SetResolution(508, 508)
      _activeSheet = page
      _document.Print()

      page.Dispose()
      _activeSheet.Dispose()

    Else
      ' The fresh page made after the last full sheet is not printed.
      page.Dispose()
    End If

    GC.Collect()
  End Sub

  Private Sub _document_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles _document.PrintPage
    ' The user offset is added unscaled, and the stock margin is scaled by 0.4. DrawLabelOutlines
    ' places outlines the same way, so keep the two in step. The sheet is sized from its
    ' resolution in hundredths of an inch, as Mono's printer Graphics does not read it.
    e.Graphics.DrawImage(_activeSheet, Convert.ToInt32(nupLeft.Value) + CInt(CInt(_stock("LeftMargin")) * 0.2 * 2), CSng(nupTop.Value + CInt(CInt(_stock("TopMargin")) * 0.2 * 2)), _activeSheet.Width * 100 / _activeSheet.HorizontalResolution, _activeSheet.Height * 100 / _activeSheet.VerticalResolution)

    ' Outlines are drawn after the sheet so they lie over the labels.
    DrawLabelOutlines(e.Graphics, "print")

  End Sub

  Private Sub panPrintArea_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panPrintArea.Paint
    DrawPrinterGrid(e)
  End Sub

  ''' <summary>
  ''' Dotted lines every 10 pixels across and down the panel, including the far edges when its size
  ''' is a multiple of 10.
  ''' </summary>
  Private Sub DrawPrinterGrid(ByVal e As PaintEventArgs)
    Dim threadPen As New Pen(Color.WhiteSmoke) 'Printer's thread width
    Dim x As Integer, y As Integer
    threadPen.DashStyle = Drawing2D.DashStyle.Dot 'Set Dash Style

    For x = 0 To panPrintArea.Width Step 10 'Draw Print Thread Grid
      e.Graphics.DrawLine(threadPen,
                         x, 0, x, panPrintArea.Height)
    Next x

    For y = 0 To panPrintArea.Height Step 10
      e.Graphics.DrawLine(threadPen,
                         0, y, panPrintArea.Width, y)
    Next y
    threadPen.Dispose()

  End Sub

#End Region

  Private Sub LabelPrint_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    ' Settings are saved only while a stock is selected; the stock model itself is saved by
    ' LoadStockSettings.
    If cmbStock.SelectedItem Is Nothing Then Exit Sub

    'remember settings
    WriteSetting("PrinterType" & _designID.ToString(), cmbPrinterType.Text)
    WriteSetting("LeftMargin" & _designID.ToString(), nupLeft.Value)
    WriteSetting("TopMargin" & _designID.ToString(), nupTop.Value)
    WriteSetting("Height" & _designID.ToString(), nupVert.Value)
    WriteSetting("PrintOutline" & _designID.ToString(), chkLabelOutlines.Checked)
  End Sub
End Class
