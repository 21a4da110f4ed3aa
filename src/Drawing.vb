' Renders one element, described by its Spec fields, to a bitmap. DrawElement stores the element
' in a field, builds a sized transparent surface, and paints background, stripes and border on it.
' It then branches on ElementType: a line is drawn onto that surface, while the barcode, text and
' bitmap writers, when they have data, replace the field bitmap with a new image, which drops the
' earlier painting. The private helpers share the element, the surface and its Graphics through
' fields, so they depend on DrawElement having set those first. Most Spec lengths are multiplied
' by 2 to get pixels.
Imports System.Security.Permissions
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.IO


''' <summary>
''' Per-call state lives in the three fields below and is overwritten by every DrawElement call, so
''' two calls running at once on one instance would share it.
''' </summary>
Public Class Drawing
  ''' <summary>
  ''' The element being drawn. Helpers read Spec, Font, colours and strings from here even when they
  ''' take an el argument; DrawStripes passes this same object as el.
  ''' </summary>
  Private WithEvents _element As element
  ''' <summary>
  ''' Graphics over the surface made in CreateGraphicsSurface. It stays bound to that first surface
  ''' after a writer swaps _elementBitMap, and the text and barcode paths then use it only for
  ''' MeasureString.
  ''' </summary>
  Private _elementGraphics As Graphics
  ''' <summary>
  ''' The bitmap DrawElement returns: first the surface, later possibly a writer's replacement.
  ''' </summary>
  Private _elementBitMap As Bitmap
  ''' <summary>
  ''' Returns a bitmap the caller owns. The steps run in a fixed order: background, stripes and
  ''' border paint under whatever the type-specific writer draws next.
  ''' </summary>
  Public Function DrawElement(ByVal element As element) As Bitmap

    ' Must be assigned before CreateGraphicsSurface, which sizes the surface from this element's
    ' Spec.
    _element = element
    CreateGraphicsSurface()
    ' Holds the original surface so it can be disposed below if a writer has replaced
    ' _elementBitMap.
    Dim surface As Bitmap = _elementBitMap
    DrawBackGround()
    DrawStripes()
    DrawBorder()

    'Write the element
    Select Case _element.Spec("ElementType").ToString.ToLower
      ' ElementType is lower-cased before matching, so any capitalisation works; an unlisted type
      ' returns the surface with only background, stripes and border.
      Case "barcode"
        WriteBarCode3of9()
      Case "barcode128"
        WriteBarcode128()
      Case "text"
        WriteText()
      Case "bitmap"
        DrawBitmap()
      Case "line"
        DrawLine()
    End Select

    ' The graphics and a replaced surface are released; the returned bitmap belongs to the caller.
    _elementGraphics.Dispose()
    If surface IsNot _elementBitMap Then surface.Dispose()
    Return _elementBitMap

  End Function
  ''' <summary>
  ''' Draws a vertical stroke down the full doubled height, as wide as the doubled border, at x
  ''' equal to the doubled border. With BorderWidth 3 and zero Width the surface is 12 pixels wide,
  ''' so the 6-pixel pen centred at x=6 covers columns 3 to 9, in the middle.
  ''' </summary>
  Private Sub DrawLine()
    'Draw a line
    _elementGraphics.DrawLine( _
      New Pen(Color.Black, _element.Spec("BorderWidth") * 2), _
      _element.Spec("BorderWidth") * 2, _
      0, _
      _element.Spec("BorderWidth") * 2, _
      _element.Spec("Height") * 2)
  End Sub
  ''' <summary>
  ''' Sizes the surface to the doubled element plus a doubled border on each side. Width 100, Height
  ''' 50, BorderWidth 2 gives 100*2+2*2*2 = 208 by 50*2+8 = 108 pixels.
  ''' </summary>
  Private Sub CreateGraphicsSurface()
    ' Both conditions are always evaluated because And does not short-circuit. A line with
    ' positive Width and Height takes this branch, not the line branch.
    If _element.Spec("Width") * 2 > 0 And _element.Spec("Height") * 2 > 0 Then
      _elementBitMap = New Bitmap(CInt(_element.Spec("Width") * 2 + _
                                  _element.Spec("BorderWidth") * 2 * 2), _
                                  CInt(_element.Spec("Height") * 2 + _
                                  _element.Spec("BorderWidth") * 2 * 2))
    ElseIf _element.Spec("ElementType") = "line" Then
      ' A line with zero width gets a strip four borders wide and the doubled height, for example
      ' 12 by 80 for BorderWidth 3 and Height 40.
      _elementBitMap = New Bitmap(CInt(_element.Spec("BorderWidth") * 2 * 2), _
                                  CInt(_element.Spec("Height") * 2))
    Else
      ' Fallback for other zero-sized elements: it writes 100 back into the element's Spec, so
      ' later helpers and the caller see the new Width.
      _element.Spec("Width") = 100
      _elementBitMap = New Bitmap(100, 100)
    End If

    'Set resolution
    _elementBitMap.SetResolution(508, 508)

    'Define graphics surface
    _elementGraphics = Graphics.FromImage(_elementBitMap)
    ' A transparent start means any pixel the later steps leave unpainted stays see-through in the
    ' result.
    _elementGraphics.Clear(Color.Transparent)
    _elementGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

  End Sub

  ''' <summary>
  ''' Replaces the surface with the image stored as bytes in Spec("Bitmap").
  ''' </summary>
  Private Sub DrawBitmap()
    ' A database null is detected by its type name; the surface is then returned with only
    ' background, stripes and border.
    If _element.Spec("Bitmap").GetType.ToString = "System.DBNull" Then
      Exit Sub 'bitmap not present
    End If

    Dim buf As Byte() = _element.Spec("Bitmap")
    Dim stream As New MemoryStream(buf)
    Dim im As Image = Image.FromStream(stream)
    ' Copying into a new Bitmap lets the decoded image and its stream be disposed at once, since
    ' an image from Image.FromStream needs its stream kept open.
    Dim bm As New Bitmap(im)
    im.Dispose()
    stream.Dispose()
    _elementBitMap = bm
    ' Only the resolution metadata changes, to 300 instead of the 508 used elsewhere; the pixel
    ' size stays that of the stored image.
    _elementBitMap.SetResolution(300, 300)
  End Sub
  Private Sub DrawStripes()

    ' VB string comparison treats Nothing as "", so a missing ParsedString also skips stripes.
    If _element.ParsedString = "" Then Exit Sub

    If _element.Spec("StripeHeight") Is DBNull.Value Then
      ' Shows a modal message box and continues drawing the element without stripes.
      MsgBox("Stripe data missing.  Re-convert this design.")
      Exit Sub
    End If

    ' Custom stripes win only when StripeHeight is positive, StripeFlag is 0 and StripeLength is
    ' nonzero (used as a Boolean). A flag of 0 failing either other test falls through to thin
    ' stripes. Flags other than 0, 1, 2 and 5 draw nothing.
    If _element.Spec("StripeHeight") > 0 And _element.Spec("StripeFlag") = 0 And _
       _element.Spec("StripeLength") Then            'custom stripes
      DrawCustomStripes(_element)
    ElseIf _element.Spec("StripeFlag") = 1 Then     'Short stripes
      DrawShortStripes(_element)
    ElseIf _element.Spec("StripeFlag") = 2 Then     'top/bottom stripes
      DrawTopBottomStripes(_element)
    ElseIf _element.Spec("StripeFlag") = 5 Then     'stripes on the ends
      DrawBaseStripes(_element)
    ElseIf _element.Spec("StripeFlag") = 0 Then     'thin stripes
      DrawThinStripes(_element)
    End If

  End Sub
  ''' <summary>
  ''' Draws one or two white, black-outlined bars 48 wide running the doubled height, starting below
  ''' the doubled border. For a single stripe with Width 100 and BorderWidth 2, stripeLength is 4
  ''' and x = 100 + 2 - 24 + 2 = 80. A double places bars near 20% and 85% of the doubled width. A
  ''' Stripes count other than 1 or 2 draws nothing.
  ''' </summary>
  Private Sub DrawTopBottomStripes(ByVal el As element)

    Dim stripeWidth As Integer = 48
    Dim stripeLength As Integer
    Dim startPoint As Point

    stripeLength = _element.Spec("BorderWidth") * 2
    Select Case el.Stripes
      Case 1  ' single
        startPoint = New Point(_element.Spec("Width") * 2 * 0.5 + _
                               stripeLength / 2 - stripeWidth / 2 + stripeLength / 2, _
                               stripeLength)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)
      Case 2   ' double
        startPoint = New Point(_element.Spec("Width") * 2 * 0.2 - _
                               stripeWidth / 2 + stripeLength / 2, _
                               stripeLength)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)

        startPoint = New Point(_element.Spec("Width") * 2 * 0.85 - _
                               stripeWidth / 2 + stripeLength / 2, _
                               stripeLength)
        stripeSize = New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)

    End Select

  End Sub
  ''' <summary>
  ''' Draws short white boxes 40 wide with a 12-pixel black outline, starting at 45% of the doubled
  ''' height and 12.5% of it tall. With Width 100 and Height 80 a single box sits at x = 200*0.5 -
  ''' 20 = 80, y = 72, and is 20 high. Two boxes are centred at 35% and 60% of the doubled width.
  ''' </summary>
  Private Sub DrawShortStripes(ByVal el As element)

    Dim stripeWidth As Integer = 40
    Dim startPoint As Point
    Dim penSS As New Pen(Color.Black, 6)

    Select Case el.Stripes
      Case 1
        startPoint = New Point(_element.Spec("Width") * 2 * 0.5 - stripeWidth / 2, _
                               _element.Spec("Height") * 2 * 0.45)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 * 0.125)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        penSS = New Pen(Color.Black, 6 * 2)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(penSS, stripeRectangle)
      Case 2
        'first stripe
        startPoint = New Point(_element.Spec("Width") * 2 * 0.35 - stripeWidth / 2, _
                               _element.Spec("Height") * 2 * 0.45)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 * 0.125)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        penSS = New Pen(Color.Black, 6 * 2)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(penSS, stripeRectangle)

        'second stripe
        startPoint = New Point(_element.Spec("Width") * 2 * 0.6 - stripeWidth / 2, _
                               _element.Spec("Height") * 2 * 0.45)
        stripeSize = New Size(stripeWidth, _element.Spec("Height") * 2 * 0.125)
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        penSS = New Pen(Color.Black, 6 * 2)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(penSS, stripeRectangle)

    End Select

  End Sub
  ''' <summary>
  ''' Stripes whose width comes from StripeLength and whose outline pen is the doubled border. With
  ''' Width 100, StripeLength 20, BorderWidth 2: stripeLength 40, stripeWidth 4. A single stripe
  ''' starts at x = 100 - 20 + 5 = 85 and is 38 wide. A double starts at 62 and 108.
  ''' </summary>
  Private Sub DrawCustomStripes(ByVal el As element)

    Dim stripeLength As Integer = _element.Spec("StripeLength") * 2
    Dim stripeWidth As Integer = _element.Spec("BorderWidth") * 2
    Dim startPoint As Point
    Dim stripeRectangle As Rectangle
    Dim fullStripePen As New Pen(Color.Black, _element.Spec("BorderWidth") * 2)
    Dim fillBrush As New SolidBrush(Color.FromArgb(255, CInt(_element.Spec("StripeRed")), _
                                          CInt(_element.Spec("StripeGreen")), _
                                          CInt(_element.Spec("StripeBlue"))))

    ' On a white element background the stripe colour from Spec is ignored and the fill is black.
    If _element.BackColor.ToArgb() = Color.White.ToArgb Then
      fillBrush = New SolidBrush(Color.Black)
    End If

    Dim stripeSize As Size

    Select Case el.Stripes
      Case 1
        ' With Rounding the stripe starts below the top border and stays within the doubled
        ' height. Without it, it runs from y=0 through both border bands.
        If CBool(el.Spec("Rounding")) Then
          startPoint = New Point(_element.Spec("Width") * 2 / 2 - stripeLength / 2 + stripeWidth * 1.25, stripeWidth)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2)
        Else
          startPoint = New Point(_element.Spec("Width") * 2 / 2 - stripeLength / 2 + stripeWidth * 1.25, 0)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2 + stripeWidth * 2)
        End If
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(fillBrush, stripeRectangle)
        ' Widening by half the pen width on each side puts the stroke's inner edge exactly on the
        ' fill's left and right edges, so the outline sits outside the fill horizontally but
        ' straddles it at top and bottom.
        stripeRectangle.Inflate(CInt(stripeWidth / 2), 0)
        _elementGraphics.DrawRectangle(fullStripePen, stripeRectangle)
      Case 2
        'FIRST STRIPE
        If CBool(el.Spec("Rounding")) Then
          startPoint = New Point(_element.Spec("Width") * 2 / 2 - stripeLength + stripeWidth / 2, stripeWidth)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2)
        Else
          startPoint = New Point(_element.Spec("Width") * 2 / 2 - stripeLength + stripeWidth / 2, 0)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2 + stripeWidth * 2)
        End If
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(fillBrush, stripeRectangle)
        stripeRectangle.Inflate(CInt(stripeWidth / 2), 0)
        _elementGraphics.DrawRectangle(fullStripePen, stripeRectangle)

        'SECOND STRIPE
        If CBool(el.Spec("Rounding")) Then
          startPoint = New Point(_element.Spec("Width") * 2 / 2 + stripeWidth * 2, stripeWidth)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2)
        Else
          startPoint = New Point(_element.Spec("Width") * 2 / 2 + stripeWidth * 2, 0)
          stripeSize = New Size(stripeLength - stripeWidth / 2, _element.Spec("Height") * 2 + stripeWidth * 2)
        End If
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(fillBrush, stripeRectangle)
        stripeRectangle.Inflate(CInt(stripeWidth / 2), 0)
        _elementGraphics.DrawRectangle(fullStripePen, stripeRectangle)

    End Select

  End Sub
  ''' <summary>
  ''' Same layout as the top and bottom stripes, but 32 wide, with the two bars of a double near 35%
  ''' and 70% of the doubled width. A single bar with Width 100 and BorderWidth 2 starts at x = 100
  ''' + 2 - 16 + 2 = 88.
  ''' </summary>
  Private Sub DrawThinStripes(ByVal el As element)

    Dim stripeWidth As Integer = 32
    Dim stripeLength As Integer
    Dim startPoint As Point

    stripeLength = _element.Spec("BorderWidth") * 2
    Select Case el.Stripes
      Case 1  ' single
        startPoint = New Point(_element.Spec("Width") * 2 * 0.5 + _
                               stripeLength / 2 - stripeWidth / 2 + _
                               stripeLength / 2, _
                               stripeLength)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)
      Case 2   ' double
        startPoint = New Point(_element.Spec("Width") * 2 * 0.35 - _
                               stripeWidth / 2 + stripeLength / 2, _
                               stripeLength)
        Dim stripeSize As New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)

        startPoint = New Point(_element.Spec("Width") * 2 * 0.7 - _
                               stripeWidth / 2 + stripeLength / 2, _
                               stripeLength)
        stripeSize = New Size(stripeWidth, _element.Spec("Height") * 2 - 1)
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)

    End Select

  End Sub
  ''' <summary>
  ''' End stripes at fixed pixel offsets rather than fractions of the width: a single bar at x=64, a
  ''' double at x=20 and at the doubled width minus 40. Each is as wide as the doubled StripeLength.
  ''' The double's bars are 2 pixels wider and 2 taller.
  ''' </summary>
  Private Sub DrawBaseStripes(ByVal el As element)

    Dim stripeLength As Integer = el.Spec("StripeLength") * 2
    Dim stripeWidth As Integer = _element.Spec("BorderWidth") * 2
    Dim startPoint As Point

    Select Case el.Stripes
      Case 1
        startPoint = New Point(64, stripeWidth)
        Dim stripeSize As New Size(stripeLength, _element.Spec("Height") * 2 - 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)
      Case 2
        startPoint = New Point(20, stripeWidth - 1)
        Dim stripeSize As New Size(stripeLength + 2, _element.Spec("Height") * 2 + 1)
        Dim stripeRectangle As New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)

        'second stripe
        startPoint = New Point(_element.Spec("Width") * 2 - 40, stripeWidth)
        stripeSize = New Size(stripeLength + 2, _element.Spec("Height") * 2 + 1)
        stripeRectangle = New Rectangle(startPoint, stripeSize)
        _elementGraphics.FillRectangle(Brushes.White, stripeRectangle)
        _elementGraphics.DrawRectangle(Pens.Black, stripeRectangle)
    End Select

  End Sub

  ''' <summary>
  ''' Fills the element area inside the border. It does nothing when the element has no Data.
  ''' </summary>
  Private Sub DrawBackGround()
    'Draw Background
    If _element.Data Is Nothing Then Exit Sub

    Dim backBrush
    ' With TextFlags 1 the background brush is transparent, otherwise the element's BackColor.
    Select Case _element.Spec("TextFlags")
      Case 1 'Use TAB Transparency Rule
        backBrush = New SolidBrush(Color.Transparent)
      Case Else
        backBrush = New SolidBrush(_element.BackColor)
    End Select
    ' A custom RGB background overrides the brush chosen above unless the three channels total
    ' 765, which for 0–255 channels means all three are 255.
    If _element.Spec("BackGroundRed") + _
       _element.Spec("BackGroundGreen") + _
       _element.Spec("BackGroundBlue") <> 765 Then
      backBrush = New SolidBrush(Color.FromArgb(255, _
                                                CInt(_element.Spec("BackGroundRed")), _
                                                CInt(_element.Spec("BackGroundGreen")), _
                                                CInt(_element.Spec("BackGroundBlue"))))
    End If

    ' Any positive Rounding paints four corner pies and then a cross of two overlapping
    ' rectangles: one inset from left and right by the corner size, the other inset from top and
    ' bottom. Together they cover the inner area without square corners. The pies use BackColor,
    ' not the brush chosen above.
    If _element.Spec("Rounding") > 0 Then
      Dim cornerSize As Single = 50
      RoundCorner(1)
      RoundCorner(2)
      RoundCorner(3)
      RoundCorner(4)
      ' Each rectangle is 3 pixels longer than the span between the corners, with its start 2
      ' pixels earlier, so it overlaps the pies instead of leaving a seam.
      Dim innerRectangle As New Rectangle(cornerSize - 2 + _element.Spec("BorderWidth") * 2, 0 + _element.Spec("BorderWidth") * 2, _
                                  _element.Spec("Width") * 2 - cornerSize * 2 + 3, _element.Spec("Height") * 2)
      Dim outerRectangle As New Rectangle(0 + _element.Spec("BorderWidth") * 2, cornerSize - 2 + _element.Spec("BorderWidth") * 2, _
                                  _element.Spec("Width") * 2, _element.Spec("Height") * 2 - cornerSize * 2 + 3)
      _elementGraphics.FillRectangle(backBrush, innerRectangle)
      _elementGraphics.FillRectangle(backBrush, outerRectangle)
    Else
      Dim outerRectangle As New Rectangle(_element.Spec("BorderWidth") * 2, _element.Spec("BorderWidth") * 2, _
                                               _element.Spec("Width") * 2, _element.Spec("Height") * 2)
      ' A text element gets a square-cornered background only when it has non-empty parsed text;
      ' other types always get it.
      If _element.Spec("ElementType") = "text" Then
        If _element.ParsedString IsNot Nothing Then
          If _element.ParsedString.Length > 0 Then
            _elementGraphics.FillRectangle(backBrush, outerRectangle)
          End If
        End If
      Else
        _elementGraphics.FillRectangle(backBrush, outerRectangle)
      End If
    End If

  End Sub
  ''' <summary>
  ''' Paints the doubled-width border in black. It skips elements with no Data, a new row, zero
  ''' BorderWidth or empty parsed text.
  ''' </summary>
  Private Sub DrawBorder()
    'Draw Border
    If _element.Data Is Nothing Then Exit Sub

    If _element.Data.IsNewRow Then Exit Sub

    If _element.Spec("BorderWidth") = 0 Then Exit Sub
    If _element.ParsedString = "" Then Exit Sub

    'Create the solid fill brush for the border color
    Dim borderBrush As SolidBrush
    If _element.Data Is Nothing Then
      borderBrush = New SolidBrush(Color.White)
    Else
      borderBrush = New SolidBrush(Color.Black)
    End If

    Dim innerRectangles(3) As RectangleF
    With _element
      Dim borderwidth As Integer = .Spec("BorderWidth") * 2
      ' Rounded borders need Rounding to equal 1 exactly, while DrawBackGround rounds for any
      ' positive value.
      If .Spec("Rounding") = 1 Then
        'Create rounded corners
        Dim arcRectangle As RectangleF
        Dim arcPen As New Pen(Color.Black, borderwidth)
        Dim bitMap As Bitmap = _elementBitMap
        Dim CornerSize As Single = 50
        arcRectangle = New RectangleF(borderwidth, borderwidth, CornerSize * 2, CornerSize * 2)
        ' Each corner arc spans 94 degrees, starting 2 degrees before its quarter (178, 268, 358,
        ' 88), so neighbouring arcs and bars overlap slightly. The arc boxes are 100 pixels square
        ' and inset by the doubled border from the surface edges.
        _elementGraphics.DrawArc(arcPen, arcRectangle, 178, 94)
        arcRectangle = New RectangleF(bitMap.Width - CornerSize * 2 - borderwidth, borderwidth, CornerSize * 2, CornerSize * 2)
        _elementGraphics.DrawArc(arcPen, arcRectangle, 268, 94)
        arcRectangle = New RectangleF(bitMap.Width - CornerSize * 2 - borderwidth, _
                                      bitMap.Height - CornerSize * 2 - borderwidth, _
                                      CornerSize * 2, CornerSize * 2)
        _elementGraphics.DrawArc(arcPen, arcRectangle, 358, 94)
        arcRectangle = New RectangleF(borderwidth, _
                                      bitMap.Height - CornerSize * 2 - borderwidth, _
                                      CornerSize * 2, CornerSize * 2)
        _elementGraphics.DrawArc(arcPen, arcRectangle, 88, 94)
        'Create the inner border rectangles
        innerRectangles(0) = New Rectangle(CornerSize + borderwidth / 2, borderwidth / 2, _
                                           bitMap.Width - CornerSize * 2 - borderwidth, borderwidth)
        ' The four straight bars fill the gaps between the arcs, each offset by half the border
        ' width so they line up with the arc strokes. Sizes come from the actual surface size, not
        ' from Spec.
        innerRectangles(1) = New Rectangle(bitMap.Width - borderwidth * 1.5, CornerSize + borderwidth / 2, _
                                           borderwidth, bitMap.Height - CornerSize * 2 - borderwidth)
        innerRectangles(2) = New Rectangle(CornerSize + borderwidth / 2, bitMap.Height - borderwidth * 1.5, _
                                           bitMap.Width - CornerSize * 2 - borderwidth, borderwidth)
        innerRectangles(3) = New Rectangle(borderwidth / 2, CornerSize + borderwidth / 2, _
                                           borderwidth, bitMap.Height - CornerSize * 2 - borderwidth)

      Else
        'Create square corners
        Dim offset As Integer = 0
        ' Square corners: four bars along the surface edges. With Width 100, Height 50,
        ' BorderWidth 2 the surface is 208 by 108. The top bar is 209 by 4 at the origin and the
        ' right bar starts at x=204, y=-1 and is 109 tall. The extra pixel pushes the bars just
        ' past the edges.
        innerRectangles(0) = New Rectangle(0, 0, _
                                           .Spec("Width") * 2 + borderwidth * 2 - offset * 2 + 1, borderwidth)
        innerRectangles(1) = New Rectangle(.Spec("Width") * 2 + borderwidth, _
                                           offset - 1, borderwidth, _
                                           .Spec("Height") * 2 + borderwidth * 2 - offset * 2 + 1)
        innerRectangles(2) = New Rectangle(offset, .Spec("Height") * 2 + borderwidth, _
                                           .Spec("Width") * 2 + borderwidth * 2 - offset * 2, borderwidth)
        innerRectangles(3) = New Rectangle(0, offset - 1, borderwidth, _
                                           .Spec("Height") * 2 + borderwidth * 2 - offset * 2 + 1)


      End If
      'Draw the inner border rectangles
      _elementGraphics.FillRectangles(borderBrush, innerRectangles)
    End With

  End Sub
  ''' <summary>
  ''' Fills a 100-pixel quarter-circle in one corner (1 top-left, 2 top-right, 3 bottom-right, 4
  ''' bottom-left), placed inside the doubled border, using BackColor. The start angles 180, 270, 0
  ''' and 90 select the quarter that faces the corner.
  ''' </summary>
  Private Sub RoundCorner(ByVal corner As Integer)
    'Draw circle over sharp edges in inner corners
    If _element.Spec("Rounding") = 0 Then Exit Sub
    Dim circleSize As Integer = 100
    Dim filledPieRectangle As New Rectangle(0, 0, circleSize, circleSize)
    With _element
      Dim x As Integer
      Select Case corner
        Case 1
          filledPieRectangle.Location = New Point(-1 + .Spec("BorderWidth") * 2, _
                                                  -1 + .Spec("BorderWidth") * 2)
          x = 180
        Case 2
          filledPieRectangle.Location = New Point(.Spec("Width") * 2 - circleSize + _
                                                  .Spec("BorderWidth") * 2, _
                                                  -1 + .Spec("BorderWidth") * 2)
          x = 270
        Case 3
          filledPieRectangle.Location = New Point(.Spec("Width") * 2 - circleSize + _
                                                  .Spec("BorderWidth") * 2, _
                                                  .Spec("Height") * 2 - circleSize + _
                                                  .Spec("BorderWidth") * 2)
          x = 0
        Case 4
          filledPieRectangle.Location = New Point(-1 + .Spec("BorderWidth") * 2, _
                                                  .Spec("Height") * 2 - circleSize + _
                                                  .Spec("BorderWidth") * 2)
          x = 90
      End Select
      Dim MyBrush As New SolidBrush(.BackColor)

      ' Starting one degree early and sweeping 92 degrees lets the pie overlap the background
      ' rectangles on both sides.
      _elementGraphics.FillPie(MyBrush, filledPieRectangle, x - 1, 92)
      ' The second pie is shrunk by the doubled border on every side and drawn only if it keeps a
      ' positive width. It uses the same brush, so it paints over part of the first.
      filledPieRectangle.Inflate(-.Spec("BorderWidth") * 2, -.Spec("BorderWidth") * 2)
      If filledPieRectangle.Width > 0 Then _elementGraphics.FillPie(MyBrush, filledPieRectangle, x - 1, 92)
    End With
  End Sub

  ''' <summary>
  ''' Replaces the surface with a Code 128 image from GenCode128 for the parsed text. It does
  ''' nothing for empty text.
  ''' </summary>
  Private Sub WriteBarcode128()

    If _element.ParsedString.Length = 0 Then Exit Sub
    _elementBitMap = GenCode128.Code128Rendering.MakeBarcodeImage(_element.ParsedString, 5, True)

    ' Redraws the barcode at 85% of its width and twice its height. A 400 by 60 image becomes 340
    ' by 120, drawn one pixel larger than the target so its edges reach the border.
    Dim bitmapForCrop As New Bitmap(CInt(_elementBitMap.Width * 0.85), CInt((_elementBitMap.Height * 2)))
    bitmapForCrop.SetResolution(508.0, 508.0)
    Dim g As Graphics = Graphics.FromImage(bitmapForCrop)
    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default
    g.DrawImage(_elementBitMap, 0, 0, bitmapForCrop.Width + 1, bitmapForCrop.Height + 1)
    g.Dispose()
    _elementBitMap.Dispose()
    _elementBitMap = bitmapForCrop

    ' Keeps only the top 100 rows, for example 340 by 100. Clone needs the doubled height to be at
    ' least 100 rows.
    Dim cropRectangle As New Rectangle(0, 0, _elementBitMap.Width, 100)
    _elementBitMap = _elementBitMap.Clone(cropRectangle, Imaging.PixelFormat.Undefined)
    ' After the swap above, bitmapForCrop and the uncropped _elementBitMap are the same object, so
    ' disposing it here leaves only the cropped clone.
    bitmapForCrop.Dispose()

  End Sub
  ''' <summary>
  ''' Replaces the surface with Code 39 rendered through an installed barcode font, black on white.
  ''' The new bitmap is sized to the measured text.
  ''' </summary>
  Private Sub WriteBarCode3of9()

    'Writes a 3 of 9 bar code to the specified drawing surface
    'with _element.options specified by _element.Spec
    If _element.ParsedString = "" Then Exit Sub

    ' A zero fontHeight makes the element rebuild its Font from Spec before the barcode font is
    ' sized.
    If _element.Spec("fontHeight") = 0 Then
      _element.Font = Common.BuildFont(_element.Spec)
    End If

    ' The size is in pixels: fontHeight 20 gives CInt(20*1.1*2) = 44.
    Dim barcodeFont As New Font("3 of 9 Barcode", _
                               CInt(_element.Spec("fontHeight") * 1.1 * 2), _
                               FontStyle.Regular, GraphicsUnit.Pixel)
    Dim barcode As String = _element.ParsedString.ToUpper
    If _element.Spec("BarcodeType") = 2 Then
      ' BarcodeType 2 appends the modulo-43 check character before the start and stop asterisks
      ' are added.
      barcode = barcode & CalcCheckDigit(barcode)
    End If
    ' Code 39 requires an asterisk at both ends as start and stop characters.
    barcode = "*" & barcode & "*"

    ' Measuring with the surface Graphics, which is still available here, decides the bitmap size,
    ' so the barcode fits without clipping.
    Dim fontArea As SizeF = _elementGraphics.MeasureString(barcode, barcodeFont)
    Dim textBitMap As New Bitmap(CInt(fontArea.Width), CInt(fontArea.Height))
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)

    textBitMap.SetResolution(508, 508)

    textGraphics.Clear(Color.White)
    textGraphics.TextRenderingHint = TextRenderingHint.SystemDefault
    textGraphics.DrawString(barcode, _
                            barcodeFont, _
                            Brushes.Black, 0, 0)
    textGraphics.Dispose()
    barcodeFont.Dispose()

    _elementBitMap = textBitMap

  End Sub
  ''' <summary>
  ''' Modulo-43 check character for Code 39. All-digit input sums digit values; any other input sums
  ''' each character's index in charMap. "123" sums to 6 and gives "6"; "ABC" sums 10+11+12 = 33 and
  ''' gives charMap(33) = "X".
  ''' </summary>
  Private Function CalcCheckDigit(ByVal barcode As String) As String

    Dim sum As Integer
    Dim checkDigit As String
    Dim charMap() As String = {"0", "1", "2", "3", "4", _
                               "5", "6", "7", "8", "9", _
                               "A", "B", "C", "D", "E", _
                               "F", "G", "H", "I", "J", _
                               "K", "L", "M", "N", "O", _
                               "P", "Q", "R", "S", "T", _
                               "U", "V", "W", "X", "Y", _
                               "Z", "-", ".", " ", "$", _
                               "/", "+", "%"}

    'Trim the barcode
    'Allowed characters: A-Z (upper case only), 0-9 and the following special characters: - . $ / + % SPACE
    Dim s As String = barcode.Trim

    'Calculate the check digit
    If s.All(Function(ch) ch >= "0"c And ch <= "9"c) Then
      'Numeric barcodes are checksummed by adding the value of each digit
      Dim a As Integer
      ' Mid returns a one-character string that VB converts to its number when adding.
      For a = 1 To s.Length
        sum += Mid(s, a, 1)
      Next
    Else
      'Alphanumeric barcodes are checksummed by adding the position of each character in the character map
      Dim b, c As Integer
      Dim currentChar As String
      ' Characters not in charMap add nothing to the sum. Lower case cannot occur here because the
      ' caller upper-cases the text first.
      For b = 1 To s.Length
        currentChar = Mid(s, b, 1)
        For c = 0 To UBound(charMap, 1)
          If charMap(c) = currentChar Then
            sum += c
          End If
        Next
      Next
    End If

    'Divide the checksum by the radix, 43.  The integer remainder of this is the checkdigit
    Const radix As Integer = 43
    ' The remainder is 0–42, always a valid charMap index. Empty input counts as all-digit, sums
    ' to 0 and yields "0".
    Dim remainder As Integer = sum Mod radix

    'Map the checkdigit integer value back into a character.
    checkDigit = charMap(remainder)

    Return checkDigit


  End Function
  ''' <summary>
  ''' Text path: choose the string, render it, compress it to the Spec width, then rotate. The
  ''' result replaces the surface.
  ''' </summary>
  Private Sub WriteText()

    If _element.ParsedString Is Nothing Then Exit Sub
    ' Continues when either the parsed text or ConstantData is non-empty.
    If _element.ParsedString.Length = 0 AndAlso _element.Spec("ConstantData").Length = 0 Then Exit Sub

    Dim text As String = PrepareText()              'Prepare text for drawing
    Dim cleanBitMap As Bitmap = CreateCleanTextBitmap(text)   'Render text
    Dim textBitMap As Bitmap = CompressTextBitmap(cleanBitMap, text)
    Dim rotatedBitMap As Bitmap = RotateBitmap(textBitMap)
    _elementBitMap = rotatedBitMap                  'Output bitMap

  End Sub
  ''' <summary>
  ''' ConstantData takes priority over the parsed text whenever it is non-empty.
  ''' </summary>
  Private Function PrepareText() As String
    'Prepare element data for rendering

    Dim text As String
    If _element.Spec("ConstantData").Length > 0 Then
      text = _element.Spec("ConstantData")
    Else
      text = _element.ParsedString
    End If

    ' Texts of one or two characters are upper-cased, so "ab" becomes "AB" while "abc" stays as
    ' is.
    If text.Length <= 2 Then text = text.ToUpper
    Return text

  End Function
  ''' <summary>
  ''' Looks up the colour dictionary row whose MatchString equals ColorParsedString. Single quotes
  ''' are doubled so the DataTable filter expression stays valid. The first match's RGB becomes the
  ''' text colour.
  ''' </summary>
  Private Function CreateTextBrush() As Brush
    'Create the brush for foreground text
    Dim credDataRows As DataRow() = Common._dictionaryText.Select("MatchString='" & Replace(_element.ColorParsedString, "'", "''") & "'")
    If credDataRows.Count > 0 Then
      Return New SolidBrush(Color.FromArgb(255, CInt(credDataRows(0)("Red")), _
             CInt(credDataRows(0)("Green")), CInt(credDataRows(0)("Blue"))))
    Else
      ' Without a match, TextFlags 1 draws text in BackColor; otherwise ForeColor is used.
      If _element.Spec("TextFlags") = 1 Then
        Return New SolidBrush(_element.BackColor)
      Else
        Return New SolidBrush(_element.ForeColor)
      End If
    End If
  End Function
  ''' <summary>
  ''' Background colour for text bitmaps. Flag 0 and unlisted values give fully transparent black, 1
  ''' gives BackColor and 5 the custom RGB.
  ''' </summary>
  Private Function CalcBackColor() As Color
    'Background color logic
    'background color source for text. 3=color matching and grabbing, 5=custom background color
    Select Case _element.Spec("BackgroundFlags")
      Case 0 'No fill, use transparent
        Return Color.FromArgb(0, 0, 0, 0)
      Case 1 'Use color from dictionary
        Return _element.BackColor
      ' Case 3 reaches End Function and returns the default Color, whose ToArgb is 0, the same
      ' value as the transparent result.
      Case 3 'Use credential data table background color
        'do nothing here
      Case 5 'Use custom background color
        Return Color.FromArgb(255, CInt(_element.Spec("BackGroundRed")), CInt(_element.Spec("BackGroundGreen")), CInt(_element.Spec("BackGroundBlue")))
      Case Else 'use transparent
        Return Color.FromArgb(0, 0, 0, 0)
    End Select
  End Function
  ''' <summary>
  ''' Picks one renderer in priority order: outlined when BorderFlag is 1, then stacked for
  ''' DictionaryType 1, then angled for a nonzero Angle, else plain.
  ''' </summary>
  Private Function CreateCleanTextBitmap(ByVal text As String) As Bitmap
    'Render text to bitmap
    If _element.Spec("BorderFlag") = 1 Then
      Return DrawOutlineText(text)
    ElseIf _element.Spec("DictionaryType") = 1 Then
      Return DrawStackedText(text)
    ElseIf _element.Spec("Angle") <> 0 Then
      Return DrawAngledText(text)
    Else
      Return DrawPlainText(text)
    End If
  End Function
  ''' <summary>
  ''' Draws the whole string in one call on a canvas one font height square per character. Font
  ''' height 40 with "ABC" gives 120 by 40. The unused right part is trimmed afterwards.
  ''' </summary>
  Private Function DrawPlainText(ByVal text As String) As Bitmap
    Dim foreBrush As Brush = CreateTextBrush()
    Dim backColor As Color = CalcBackColor()
    Dim format As StringFormat = StringFormat.GenericTypographic
    Dim textBitMap As New Bitmap(_element.Font.Height * text.Length, _
                                 _element.Font.Height)
    textBitMap.SetResolution(508, 508)
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)
    textGraphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
    textGraphics.Clear(backColor)

    textGraphics.DrawString(text, _element.Font, _
                            foreBrush, 0, 0, format)

    'correct for bug in six and nine rendering on 417 scanners in last 2 or 3 characters.
    If CBool(_element.Spec("Underline6and9")) Then
      ' The white band is 40 pixels tall at the doubled Height minus 40, starting at x=20. It
      ' applies only when the text is exactly "6" or "9".
      If text = "6" Or text = "9" Then
        textGraphics.FillRectangle(Brushes.White, New Rectangle(20, CInt(_element.Spec("Height") * 2 - 40), CInt(_element.Spec("Width") * 2 + 20), 40))
      End If
    End If

    textGraphics.Dispose()

    ' The trim compares pixels against the same backColor the canvas was cleared to, so only the
    ' cleared area counts as empty.
    Return TrimWhiteSpaceRight(textBitMap, backColor)
  End Function
  ''' <summary>
  ''' Draws the characters one by one along a fixed 45-degree diagonal, each moved by the same
  ''' amount right and down. The canvas is twice the font height tall to leave room for the descent.
  ''' The Angle value only selects this path; it does not set the slope.
  ''' </summary>
  Private Function DrawAngledText(ByVal text As String) As Bitmap
    Dim foreBrush As Brush = CreateTextBrush()
    Dim backColor As Color = CalcBackColor()
    Dim x As Integer
    Dim format As StringFormat = StringFormat.GenericTypographic
    Dim textBitMap As New Bitmap(_element.Font.Height * text.Length, _
                                 _element.Font.Height * 2)
    textBitMap.SetResolution(508, 508)
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)
    textGraphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
    textGraphics.Clear(backColor)

    For Each c As Char In text.ToArray
      textGraphics.DrawString(c, _element.Font, _
                              foreBrush, x, x, format)
      ' Each step is 55% of the character's measured width, rounded to an Integer. A measured
      ' width of 30 gives 16.5, which rounds to 16.
      x += _elementGraphics.MeasureString(c, _element.Font).Width * 0.55
    Next
    textGraphics.Dispose()
    Return TrimWhiteSpaceRight(textBitMap, backColor)
  End Function
  ''' <summary>
  ''' Fits the characters side by side in a square one font height wide, shrinking the font by the
  ''' text length.
  ''' </summary>
  Private Function DrawStackedTextHorizontal(ByVal text As String) As Bitmap

    If Debugger.IsAttached AndAlso _element.Spec("ElementID") = 170845 Then Stop

    Dim foreBrush As Brush = CreateTextBrush()
    Dim backColor As Color = CalcBackColor()
    Dim format As StringFormat = StringFormat.GenericTypographic
    Dim textBitMap As New Bitmap(_element.Font.Height, _
                                 _element.Font.Height)
    textBitMap.SetResolution(508, 508)
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)
    textGraphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
    textGraphics.Clear(backColor)

    Dim fontBase As Font
    Dim y As Integer
    Dim scale As Single
    Select Case text.Length
      ' A single character keeps the full font size and leaves scale at 0, so the loop below draws
      ' it at the origin. Lengths from 2 up use scale 1 and Size/length.
      Case 1
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size, _
                            _element.Font.Style, GraphicsUnit.Pixel)

      Case 0 To 1
        scale = 2
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size / text.Length * scale, _
                            _element.Font.Style, GraphicsUnit.Pixel)
      Case Else
        scale = 1
        fontBase = New Font(_element.Font.Name, _
             _element.Font.Size / text.Length * scale, _
              _element.Font.Style, GraphicsUnit.Pixel)
    End Select

    ' With scale 1 the character at index i is drawn at x = i*Size/length/1.6 and y = 80. For Size
    ' 60 and "AB" the font is 30 and the x values are 0 and 18.75.
    For Each c As Char In text
      textGraphics.DrawString(c, _
                              fontBase, _
                              foreBrush, (y * _element.Font.Size / text.Length * scale / 1.6), scale * 80, _
                              format)
      y += 1
    Next
    textGraphics.Dispose()
    Return TrimWhiteSpaceRight(textBitMap, backColor)
  End Function
  ''' <summary>
  ''' Stacks the characters down a square canvas one font height wide. One character keeps the full
  ''' size, two use half, three or more use Size/length*1.2.
  ''' </summary>
  Private Function DrawStackedTextVertical(ByVal text As String) As Bitmap
    Dim foreBrush As Brush = CreateTextBrush()
    Dim backColor As Color = CalcBackColor()
    Dim format As StringFormat = StringFormat.GenericTypographic
    Dim textBitMap As New Bitmap(_element.Font.Height, _
                                 _element.Font.Height)
    textBitMap.SetResolution(508, 508)
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)
    textGraphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
    textGraphics.Clear(backColor)

    Dim fontBase As Font
    Dim y As Integer

    Select Case text.Length - 1
      Case 0
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size, _
                            _element.Font.Style, GraphicsUnit.Pixel)
      Case 1
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size / text.Length, _
                            _element.Font.Style, GraphicsUnit.Pixel)
      Case 2
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size / text.Length * 1.2, _
                            _element.Font.Style, GraphicsUnit.Pixel)
      Case Else
        fontBase = New Font(_element.Font.Name, _
                            _element.Font.Size / text.Length * 1.2, _
                            _element.Font.Style, GraphicsUnit.Pixel)
    End Select

    ' The character at index i is drawn at x 0 and y = i*Size/length. Size 60 with "ABC" gives a
    ' 24-pixel font at y 0, 20 and 40.
    For Each c As Char In text
      textGraphics.DrawString(c, _
                              fontBase, _
                              foreBrush, 0, y * _element.Font.Size / text.Length, _
                              format)
      y += 1
    Next
    textGraphics.Dispose()

    textBitMap = TrimWhiteSpaceRight(textBitMap, backColor)

    Return textBitMap

  End Function
  ''' <summary>
  ''' TextFlags 1 selects vertical stacking; any other value stacks horizontally.
  ''' </summary>
  Private Function DrawStackedText(ByVal text As String) As Bitmap
    If _element.Spec("TextFlags") = 1 Then
      Return DrawStackedTextVertical(text)
    Else
      Return DrawStackedTextHorizontal(text)
    End If
  End Function
  ''' <summary>
  ''' Outlined lettering built by drawing two fonts over each other per character: black background
  ''' glyph then white foreground for upper case, white outline then black base glyph otherwise. The
  ''' canvas is one font height per character and is trimmed afterwards.
  ''' </summary>
  Private Function DrawOutlineText(ByVal text As String) As Bitmap
    Dim x As Integer
    Dim foreBrush As Brush = CreateTextBrush()
    Dim backColor As Color = CalcBackColor()
    Dim format As StringFormat = StringFormat.GenericTypographic
    Dim textBitMap As New Bitmap(_element.Font.Height * text.Length, _
                                 _element.Font.Height)
    textBitMap.SetResolution(508, 508)
    Dim textGraphics As Graphics = Graphics.FromImage(textBitMap)
    textGraphics.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
    textGraphics.Clear(backColor)

    Dim FreeFloat As Integer
    Dim fontBase, fontOutline, fontFore, fontBack As Font
    ' DictionaryType 0 uses fixed size factors and lifts glyphs by 20% of fontHeight. Other types
    ' shrink the fonts with text length and shift glyphs down by the font height minus its share
    ' per character.
    If _element.Spec("DictionaryType") = 0 Then
      'Legacy style for objects recut from older merged credentials
      fontBase = New Font("Dfile Oline Front", _
                          _element.Spec("fontHeight") * 2 * 0.975, _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      fontOutline = New Font("Dfile Oline Back", _
                             _element.Spec("fontHeight") * 2 * 0.975, _
                             FontStyle.Regular, GraphicsUnit.Pixel)
      fontFore = New Font("TAB Foreground", _
                          _element.Spec("fontHeight") * 2 * 0.9, _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      fontBack = New Font("TAB Background", _
                          _element.Spec("fontHeight") * 2 * 0.9, _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      ' fontHeight 40 gives sizes 78 and 72 pixels and a FreeFloat of -8.
      FreeFloat = -_element.Spec("fontHeight") * 0.2
    Else
      ' Choose gives a scale for 1 to 3 characters; longer text takes the scale of 3.
      fontBase = New Font("Dfile Oline Front", _
                          _element.Spec("fontHeight") * 2 * Choose(Math.Min(text.Length, 3), 0.975, 0.35, 0.27), _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      fontOutline = New Font("Dfile Oline Back", _
                             _element.Spec("fontHeight") * 2 * Choose(Math.Min(text.Length, 3), 0.975, 0.35, 0.27), _
                             FontStyle.Regular, GraphicsUnit.Pixel)
      fontFore = New Font("TAB Foreground", _
                          _element.Spec("fontHeight") * 2 * Choose(Math.Min(text.Length, 3), 0.9, 0.35, 0.27), _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      fontBack = New Font("TAB Background", _
                          _element.Spec("fontHeight") * 2 * Choose(Math.Min(text.Length, 3), 0.9, 0.35, 0.27), _
                          FontStyle.Regular, GraphicsUnit.Pixel)
      ' With 3 or more characters the fonts use factor 0.27. For two characters, FreeFloat is half
      ' the background font height.
      FreeFloat = fontBack.Height - fontBack.Height / text.Length
    End If

    For Each c As Char In text.ToArray
      Select Case c
        ' The ampersand and underscore come from image resources, scaled from fontHeight, instead
        ' of from a font.
        Case "&"
          textGraphics.DrawImage(My.Resources.amp, _
                  x, -CInt(_element.Spec("fontHeight") * 2 * 0.07), _
                  CInt(_element.Spec("fontHeight") * 1.4), _
                  CInt(_element.Spec("fontHeight") * 2 * 0.92))
        Case "_"
          textGraphics.DrawImage(My.Resources.UnderScore, _
                  x, -CInt(_element.Spec("fontHeight") * 2 * 0.35), _
                  CInt(_element.Spec("fontHeight") * 1.5), _
                  CInt(_element.Spec("fontHeight") * 2 * 1.19))
        ' Accented capitals are drawn as a plain layered E, with the accent painted as filled
        ' black rectangles that each have a smaller white rectangle inside.
        Case "Ë"
          textGraphics.DrawString("E", fontBack, _
                                       Brushes.Black, x, _
                                       _element.Spec("fontHeight") * 0.15, _
                                       format)
          textGraphics.DrawString("E", fontFore, _
                                       Brushes.White, x, _
                                       _element.Spec("fontHeight") * 0.15, _
                                       format)

          Dim umlaut As Integer = _element.Spec("fontHeight") * 0.35
          textGraphics.FillRectangle(Brushes.Black, New Rectangle(_element.Spec("fontHeight") * 0.2, 0, umlaut, umlaut * 0.4))
          textGraphics.FillRectangle(Brushes.Black, New Rectangle(_element.Spec("fontHeight") * 0.7, 0, umlaut, umlaut * 0.4))

          textGraphics.FillRectangle(Brushes.White, New Rectangle(_element.Spec("fontHeight") * 0.3, 8, umlaut * 0.45, umlaut * 0.2))
          textGraphics.FillRectangle(Brushes.White, New Rectangle(_element.Spec("fontHeight") * 0.8, 8, umlaut * 0.45, umlaut * 0.2))

        Case "É"
          textGraphics.DrawString("E", fontBack, _
                                        Brushes.Black, x, _
                                        _element.Spec("fontHeight") * 0.15, _
                                        format)
          textGraphics.DrawString("E", fontFore, _
                                        Brushes.White, x, _
                                        _element.Spec("fontHeight") * 0.15, _
                                        format)

          Dim acute As Integer = _element.Spec("fontHeight") * 0.35
          textGraphics.FillRectangle(Brushes.Black, New Rectangle(_element.Spec("fontHeight") * 0.5, 0, acute, acute * 0.4))
          textGraphics.FillRectangle(Brushes.White, New Rectangle(_element.Spec("fontHeight") * 0.6, 8, acute * 0.45, acute * 0.2))

        Case Else
          ' Only Char.IsUpper characters get the black-on-white layering; digits and punctuation
          ' count as not upper and take the outline path.
          If Char.IsUpper(c) Then
            'upper case
            textGraphics.DrawString(c, fontBack, _
                                        Brushes.Black, x, _
                                        _element.Spec("fontHeight") * 0.15 + FreeFloat, _
                                        format)
            textGraphics.DrawString(c, fontFore, _
                                         Brushes.White, x, _
                                         _element.Spec("fontHeight") * 0.15 + FreeFloat, _
                                         format)
          Else
            'lower case
            textGraphics.DrawString(c, fontOutline, _
                                         Brushes.White, x, _
                                         _element.Spec("fontHeight") * 0.15 + FreeFloat, _
                                         format)
            textGraphics.DrawString(c, fontBase, _
                                         Brushes.Black, x, _
                                         _element.Spec("fontHeight") * 0.15 + FreeFloat, _
                                         format)
          End If
      End Select
      ' The step is 65% of the character's width measured with the base font, whichever fonts drew
      ' it.
      x = x + Me._elementGraphics.MeasureString(c, fontBase).Width * 0.65
    Next
    textGraphics.Dispose()
    Return TrimWhiteSpaceRight(textBitMap, backColor)

  End Function
  ''' <summary>
  ''' Cuts off the right-hand columns that match the background colour and keeps the full height. It
  ''' returns the same bitmap when every sampled pixel matches.
  ''' </summary>
  Private Function TrimWhiteSpaceRight(ByVal bitmap As Bitmap, ByVal color As Color) As Bitmap


    Dim i As Integer
    ' Scans columns from the right in steps of 2 and rows from the bottom in steps of 3, so it
    ' samples instead of reading every pixel. The first non-background sample sets the cut.
    For i = bitmap.Width - 1 To 0 Step -2
      Dim Y As Integer
      For Y = bitmap.Height - 1 To 0 Step -3
        If bitmap.GetPixel(i, Y).ToArgb <> color.ToArgb Then
          Dim trimmedWidth As Integer
          ' Keeps 8 columns past the hit when they fit, otherwise up to the hit itself. In a
          ' 100-wide bitmap a hit at column 49 gives width 57, and a hit at column 95 gives 96.
          If i + 8 > bitmap.Width Then
            trimmedWidth = i + 1
          Else
            trimmedWidth = i + 8
          End If
          Dim trimRectangle As New Rectangle(0, 0, _
                                             trimmedWidth, bitmap.Height)

          ' Clone makes a new bitmap; the uncut one is not disposed here.
          bitmap = bitmap.Clone(trimRectangle, bitmap.PixelFormat)

          Return bitmap
        End If
      Next
    Next
    Return bitmap

  End Function
  ''' <summary>
  ''' Stretches or squeezes the rendered text to the Spec width. It passes the bitmap through
  ''' unchanged for multi-character stacked text, "I", "|", a zero fontWidth or any nonzero Angle.
  ''' </summary>
  Private Function CompressTextBitmap(ByVal cleanBitMap As Bitmap, ByVal text As String) As Bitmap
    'compress text depending on the type of text compressing.
    'not valid for compression
    If _element.Spec("DictionaryType") = 1 And text.Length > 1 Then
      Return cleanBitMap
    End If

    If text.ToUpper = "I" Then
      Return cleanBitMap
    End If

    If text.ToUpper = "|" Then
      Return cleanBitMap
    End If

    If _element.Spec("fontWidth") = 0 Then
      Return cleanBitMap
    End If

    If _element.Spec("Angle") <> 0 Then
      Return cleanBitMap
    End If

    ' DrawImage takes the destination rectangle first, so the rectangle named src sets the output
    ' size and dest selects the part of the rendered text that is read. fontWidth 10 with three
    ' characters gives an output 66 pixels wide and the doubled fontHeight tall.
    Dim src As New Rectangle(0, 0, _
                             _element.Spec("fontWidth") * 2 * text.Length * 1.1, _
                             _element.Spec("fontHeight") * 2)
    Dim dest As New Rectangle(0, 0, cleanBitMap.Width, cleanBitMap.Height)

    Dim bitmap As New Bitmap(src.Width, src.Height)
    bitmap.SetResolution(508.0, 508.0)
    Dim g As Graphics = Graphics.FromImage(bitmap)

    If text.ToUpper = "1" Then
      ' For "1" the source area is widened by 1.2, beyond the bitmap, so the glyph fills only part
      ' of the output width.
      dest.Width *= 1.2
      g.DrawImage(cleanBitMap, _
                src, dest, GraphicsUnit.Pixel)
    Else
      g.DrawImage(cleanBitMap, _
             src, dest, GraphicsUnit.Pixel)
    End If

    g.Dispose()

    Return bitmap

  End Function
  ''' <summary>
  ''' Rotates in place and returns the same bitmap object. Rotation values other than 0, 90, 180 and
  ''' 270 leave it unchanged.
  ''' </summary>
  Public Function RotateBitmap(ByVal bitmap As Bitmap) As Bitmap

    Select Case _element.Spec("Rotation")
      Case 0
        Return bitmap
      Case 90
        ' Rotation 90 maps to Rotate270 and 270 to Rotate90, so the direction is the reverse of
        ' GDI+'s clockwise convention.
        bitmap.RotateFlip(RotateFlipType.Rotate270FlipNone)
      Case 180
        bitmap.RotateFlip(RotateFlipType.Rotate180FlipNone)
      Case 270
        bitmap.RotateFlip(RotateFlipType.Rotate90FlipNone)
    End Select

    Return bitmap
  End Function

End Class
