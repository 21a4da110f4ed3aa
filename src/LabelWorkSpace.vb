' A Windows Forms control that renders one data-grid row as a label image built from a table of
' design elements, and lets the user select elements with the mouse and nudge them with the arrow
' keys. LoadDesign or ReloadDesign builds the element list from the element table, and LabelData
' supplies the row to show. CreateLabel draws each element's render into a large print-scale
' bitmap and records one hit region per drawn image. It then adds extension lines and scales the
' result by DESIGN_RATIO into the design bitmap, which DrawDesignLabel clones onto the panel.
' FindRegion matches the last mouse-down point against the recorded regions and raises
' LabelPanelClicked. Elements must be loaded before CreateLabel draws anything, and CreateLabel
' must run before FindRegion or DrawDesignLabel can reflect current data.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms

Public Class LabelWorkSpace
    Private _contextPoint As Point
    ''' <summary>
    ''' Element objects built one per table row; while this is Nothing, CreateLabel clears the panel
    ''' and draws nothing.
    ''' </summary>
    Private _elements As List(Of element)
    ''' <summary>
    ''' Regions from the last CreateLabel, in drawing order; FindRegion scans from the end, so the
    ''' last-drawn image wins where images overlap.
    ''' </summary>
    Private _elementRegions As New List(Of ElementRegion)
    ''' <summary>
    ''' Panel coordinates of the last mouse press; until the first click it is (0,0), so earlier
    ''' FindRegion calls test the panel origin.
    ''' </summary>
    Private _mouseDown As Point
    ''' <summary>
    ''' Region picked by FindRegion, whose element the arrow keys move; it is cleared when a click
    ''' hits nothing or an element is removed.
    ''' </summary>
    Private _activeRegion As ElementRegion
    Private _region As ElementRegion
    ''' <summary>
    ''' Arrow-key step: it grows by one per key-down up to 40 and is reset to 0 on key-up, so
    ''' holding a key speeds the movement.
    ''' </summary>
    Private _tickSize As Integer
    Private _random As New Random

#Region "Properties"
    ''' <summary>
    ''' Row index last drawn, or -1 after an empty or new row; CreateLabel compares it with
    ''' _currentRow to tell each render whether the row changed.
    ''' </summary>
    Private _lastRow As Integer
    Private _currentRow As Integer
    Public DataRowNumber As Integer
    ''' <summary>
    ''' Raised once by every FindRegion call, with the hit element or with Nothing when no region
    ''' contains the mouse-down point.
    ''' </summary>
    Public Event LabelPanelClicked(ByVal element As element)

    Private _labelData As DataGridViewRow
    Private _elementTable As DataTable

    ''' <summary>
    ''' Copy taken in LoadDesign, so later edits to _elementTable leave it as the service returned
    ''' it.
    ''' </summary>
    Private _originalElementTable As DataTable

    ''' <summary>
    ''' Column index handed to every element render; setting it through ChangedColIndex redraws the
    ''' label.
    ''' </summary>
    Private _changedColIndex As Integer

    Public RowChanged As Boolean

#End Region

    Private _designSizeLabelBitMap As Bitmap ' full-scale label bitmap
    ''' <summary>
    ''' Print-scale canvas, 5000 by 1000 pixels at 508 dpi, replaced on every CreateLabel; element
    ''' specs are doubled when drawn into it.
    ''' </summary>
    Private _printSizeLabelBitMap As Bitmap

#Region "Designer"

    Public Sub New()
        ' This call is required by the InitializeComponent() method.
        InitializeComponent()
        ' Layout is applied here and again on Load and on every Resize, so the panel and rulers
        ' always track the control's size.
        SetupWorkspace()
    End Sub

    ''' <summary>
    ''' For a real row this rebuilds the bitmap, re-runs hit testing against the stored mouse point
    ''' (raising LabelPanelClicked), and shows the result. Recording _lastRow afterwards means a
    ''' later render of the same row gets False as its row-changed argument.
    ''' </summary>
    Public Sub LabelData(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
        _labelData = row
        _currentRow = rowIndex
        ' An empty or new grid row shows the placeholder text instead of a label. The row typed
        ' next, even at the index last shown (as after Clear), is then drawn anew.
        If _labelData Is Nothing OrElse _labelData.IsNewRow Then
            LabelPanel1.BackgroundImage = Nothing
            lblNewRow.Visible = True
            _lastRow = -1
        Else
            Me.CreateLabel()
            Me.FindRegion()
            Me.DrawDesignLabel(False)
            _lastRow = _currentRow
        End If
    End Sub

#Region "Accessors"

    ''' <summary>
    ''' The setter only swaps the working table and does not rebuild _elements; the label keeps the
    ''' old elements until ReloadDesign or LoadDesign runs.
    ''' </summary>
    Public Property ElementTable() As DataTable
        Get
            Return _elementTable
        End Get
        Set(ByVal value As DataTable)
            _elementTable = value
        End Set
    End Property

    Public ReadOnly Property OriginalElementTable() As DataTable
        Get
            Return _originalElementTable
        End Get
    End Property

    ''' <summary>
    ''' Any assignment, even of the same value, rebuilds the label and re-runs FindRegion once a row
    ''' has been supplied.
    ''' </summary>
    Public Property ChangedColIndex() As Integer
        Get
            Return _changedColIndex
        End Get
        Set(ByVal value As Integer)
            _changedColIndex = value
            If _labelData Is Nothing Then Exit Property
            Me.CreateLabel()
            Me.FindRegion()
            Me.DrawDesignLabel(False)
        End Set

    End Property

#End Region


#End Region

#Region "Methods"

    ''' <summary>
    ''' create a label from the element data
    ''' </summary>
    Public Sub CreateLabel()

        ' Hide the new row label
        lblNewRow.Visible = False

        ' Erase the image
        LabelPanel1.BackgroundImage = Nothing

        ' Regions are reset before any early return, so with no elements or no real row,
        ' FindRegion finds nothing to select.
        _elementRegions = New List(Of ElementRegion)
        If _elements Is Nothing Then Return

        If _labelData Is Nothing Then
            lblNewRow.Visible = True
            Exit Sub
        End If
        If _labelData.IsNewRow Then
            lblNewRow.Visible = True
            Exit Sub
        End If

        ' The shared shift is reset to zero at the start of each label build, before any element
        ' is rendered.
        Common._dictionaryShift = 0

        ' Open new dimensions for the bitmap; the previous one is released first.
        If _printSizeLabelBitMap IsNot Nothing Then _printSizeLabelBitMap.Dispose()
        ' The canvas size does not depend on the design; anything drawn beyond 5000 by 1000 pixels
        ' is clipped.
        _printSizeLabelBitMap = New Bitmap(5000, 1000)

        ' draw with inches
        _printSizeLabelBitMap.SetResolution(508, 508)

        ' Iterate the elements and draw rendered text and logo objects
        ' into the region bitmap
        Dim g As Graphics = Graphics.FromImage(_printSizeLabelBitMap)
        For Each el As element In _elements
            ' Specs are doubled into print-bitmap pixels, e.g. a Left of 2000 becomes x 4000;
            ' DESIGN_RATIO later scales the whole canvas for display.
            Dim left As Integer = el.Spec("left") * 2
            Dim top As Integer = el.Spec("top") * 2
            Dim height As Integer = el.Spec("height") * 2
            Dim width As Integer = el.Spec("Width") * 2
            Dim bw As Integer = el.Spec("BorderWidth") * 2
            Dim b As Bitmap

            ' Each element gets the current grid row before its render is requested; the render's
            ' second argument is True only when _currentRow differs from _lastRow.
            el.Data = _labelData
            ' Get the element render
            b = el(_changedColIndex, Not _currentRow = _lastRow)

            ' Offset from the font table, used only by the 270-degree placements below; e.g. Arial
            ' without a border and Height 100 gives 100 * 2 * 0.18 = 36 pixels.
            Dim offset As Double = GetFontVertOffset(el)
            Dim p As Point

            ' Angled elements at 270 degrees shift left by 60% of the font height before
            ' placement, which reads el.Font.Height.
            If CBool(el.Spec("Angle")) Then
                Select Case True
                    Case el.Spec("Rotation") = 270
                        left = left - (el.Font.Height * 0.6)
                End Select
            End If

            ' An element whose render is Nothing is neither drawn nor given a region, so it cannot
            ' be clicked.
            If b IsNot Nothing Then

                ' position it
                Select Case el.Spec("ElementType")

                    ' For text, left and top form an anchor, and the image is offset from it
                    ' according to TextAlignment (0, 1, 2 or 4) and Rotation (0, 180 or 270).
                    Case "text"
                        Select Case el.Spec("TextAlignment")
                            Case 0
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        ' At rotation 0 the image top sits 80% of the element
                                        ' height above the anchor, e.g. top 400 and height 200
                                        ' give y 240.
                                        p = New Point(left, (top - (height * 0.8)))

                                    Case 180
                                        ' At 180 degrees the image ends at the anchor x and starts
                                        ' 20% of the height above top.
                                        p = New Point((left - b.Width), (top - (height * 0.2)))

                                    Case 270
                                        ' At 270 degrees the image moves left by the font offset,
                                        ' and its top is at the anchor.
                                        p = New Point((left - offset), top)

                                End Select
                            Case 1
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        p = New Point(left, (top - (height * 0.8)))

                                    Case 180
                                        p = New Point((left - b.Width), (top - ((height * 0.2) - 20)))

                                    Case 270
                                        ' top of bitmap, not bottom
                                        p = New Point((left - offset), top)

                                End Select
                            Case 2
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        ' Centered alignment moves x left by half the image width,
                                        ' e.g. left 4000 with a 300-pixel image gives x 3850.
                                        p = New Point((left - (b.Width / 2)), (top - (height * 0.8)))

                                    Case 180
                                        p = New Point((left - (b.Width / 2)), top - (height * 0.2))

                                    Case 270
                                        If el.Spec("BorderFlag") = 1 Then
                                            p = New Point(left - offset, top - (b.Height / 2))
                                        Else
                                            p = New Point(left - offset, top - (b.Height / 2))
                                        End If

                                End Select

                            Case 4
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        ' Alignment 4 right-aligns the image at the anchor x, with
                                        ' 80% of the image height above top.
                                        p = New Point(left - b.Width, (top) - (b.Height * 0.8))

                                    Case 270
                                        ' Same as the barcode 270 case, but 5 pixels higher.
                                        p = New Point(left - offset, top - b.Height - 5)

                                    Case 180
                                        p = New Point(left, (top - (height * 0.2)))

                                End Select

                        End Select

                    ' Code-128 barcodes ignore alignment and rotation, and are placed half the
                    ' element height above top.
                    Case "barcode128"
                        p = New Point(left, (top - (height / 2)))
                    ' Barcodes follow the text table except for alignment 1, where rotation 0 sits
                    ' 20% of the height below top and 180 sits 120% above it.
                    Case "barcode"
                        Select Case el.Spec("TextAlignment")
                            Case 0
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        p = New Point(left, (top - (height * 0.8)))

                                    Case 180
                                        p = New Point((left - b.Width), (top - (height * 0.2)))

                                    Case 270
                                        p = New Point((left - offset), top)

                                End Select
                            Case 1
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        p = New Point(left, (top + (height * 0.2)))

                                    Case 180
                                        p = New Point((left - b.Width), (top - (height * 1.2)))

                                    Case 270
                                        p = New Point(left - offset, top)

                                End Select
                            Case 2
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        p = New Point((left - (b.Width / 2)), (top - (height * 0.8)))

                                    Case 180
                                        p = New Point((left - (b.Width / 2)), top - (height * 0.2))

                                    Case 270
                                        If el.Spec("BorderFlag") = 1 Then
                                            p = New Point(left - offset, top - (b.Height / 2))
                                        Else
                                            p = New Point(left - offset, top - (b.Height / 2))
                                        End If

                                End Select

                            Case 4
                                Select Case el.Spec("Rotation")

                                    Case 0
                                        p = New Point(left - b.Width, (top) - (b.Height * 0.8))

                                    Case 270
                                        p = New Point(left - offset, top - b.Height)

                                    Case 180
                                        p = New Point(left, (top - (height * 0.2)))

                                End Select

                        End Select

                    Case "bitmap"
                        ' The bottom edge of a bitmap element rests on the top anchor.
                        p = New Point(left, top - b.Height)
                    Case Else
                        ' Other types are offset up and left by the doubled border width.
                        p = New Point(left - bw, top - bw)
                End Select

                ' Plunk the element render in the bitmap
                g.DrawImage(b, p)

                ' Create a region that represents this image so we
                ' can identify selected elements later on and handle
                ' events that occur in this portion of the bitmap

                _region = New ElementRegion(p, b, el)
                ' Each region is built from the final position and the image, in drawing order,
                ' which FindRegion depends on.
                _elementRegions.Add(_region)


            End If

        Next

        g.Dispose()
        ' Extension lines go over all element images, and the scaled copy is made last. Nothing is
        ' shown until a caller runs DrawDesignLabel.
        Me.DrawExtensions()
        Me.GenerateDesignScaleBitmap(_printSizeLabelBitMap)

    End Sub

    ''' <summary>
    ''' For each element with non-empty parsed text, this draws two lines running right from the
    ''' element box, level with its top and bottom edges. They are ExtendSide1 * 2 pixels long and
    ''' use a pen of doubled border width.
    ''' </summary>
    Private Sub DrawExtensions()
        ' This reads _labelData without a null check; CreateLabel calls it only after ruling out a
        ' missing row.
        If _labelData.IsNewRow Then Exit Sub

        Dim g As Graphics = Graphics.FromImage(_printSizeLabelBitMap)

        For Each el As element In _elements

            If el.ParsedString = "" Then
            Else

                If el.Spec("ExtendSide1") Is DBNull.Value Then

                    ' This ends the whole loop, so later elements get no extension lines either.
                    Exit For

                End If

                Dim e1 As Integer = CInt(el.Spec("ExtendSide1") * 2)
                Dim e2 As Integer = CInt(el.Spec("ExtendSide2") * 2)
                Dim e3 As Integer = CInt(el.Spec("ExtendSide3") * 2)
                Dim e4 As Integer = CInt(el.Spec("ExtendSide4") * 2)

                Dim p As New Pen(Color.Black, CSng(el.Spec("BorderWidth") * 2))

                Dim left As Integer = CInt(el.Spec("Left") * 2)
                Dim width As Integer = CInt(el.Spec("Width") * 2)
                Dim top As Integer = CInt(el.Spec("Top") * 2)
                Dim height As Integer = CInt(el.Spec("Height") * 2)

                ' This equals the border width: with BorderWidth 3 the pen is 6 wide and the
                ' offset is 3, so the lines start 6 pixels past the box's right edge and 3 pixels
                ' outside its top and bottom.
                Dim fudge As Integer = CInt(el.Spec("BorderWidth") * 2 / 2)

                If e1 > 0 Then
                    ' E.g. doubled left 1000, width 400, e1 100 and offset 3 give a line from x
                    ' 1406 to 1506 at y top - 3.
                    g.DrawLine(p, left + width + (fudge * 2), top - fudge, left + width + (fudge * 2) + e1, top - fudge)
                    g.DrawLine(p, left + width + (fudge * 2), top + height + fudge, left + width + (fudge * 2) + e1, top + height + fudge)
                End If
                p.Dispose()

            End If

        Next

        g.Dispose()

    End Sub

    ''' <summary>
    ''' Sizes come from the argument and content from the print bitmap field; CreateLabel passes
    ''' that same field, so the two match. The previous design bitmap is disposed first.
    ''' </summary>
    Private Function GenerateDesignScaleBitmap(ByVal bitmap As Bitmap) As Bitmap

        If _printSizeLabelBitMap Is Nothing Then Return Nothing

        If _designSizeLabelBitMap IsNot Nothing Then _designSizeLabelBitMap.Dispose()
        ' With ratio r, the 5000 by 1000 canvas becomes CInt(5000 * r) by CInt(1000 * r), and
        ' DrawImage stretches the print bitmap to fill it.
        _designSizeLabelBitMap = New Bitmap(CInt(bitmap.Width * DESIGN_RATIO), CInt(bitmap.Height * DESIGN_RATIO))
        Dim g As Graphics = Graphics.FromImage(_designSizeLabelBitMap)
        g.DrawImage(_printSizeLabelBitMap, 0, 0, _designSizeLabelBitMap.Width, _designSizeLabelBitMap.Height)
        g.Dispose()
        Return _designSizeLabelBitMap

    End Function

#Region "Accessors"
    ''' <summary>
    ''' An assigned bitmap becomes owned by this control: the next CreateLabel disposes it before
    ''' making a new canvas.
    ''' </summary>
    Public Property PrintSizeLabelBitmap() As Bitmap
        Get
            Return _printSizeLabelBitMap
        End Get
        Set(ByVal value As Bitmap)
            _printSizeLabelBitMap = value
        End Set
    End Property

    Public ReadOnly Property DesignID() As Integer
        Get
            ' Shared value set by LoadDesign.
            Return Common._designID
        End Get
    End Property
#End Region

    ''' <summary>
    ''' vertical offset of rotated text, depending on the element's font
    ''' </summary>
    Private Function GetFontVertOffset(ByVal el As element) As Double
        ' Fonts outside the list, and elements with no font, get 0; names are compared in lower
        ' case. E.g. Clarendon Condensed at Height 100 gives 100 * 2 * 0.25 = 50.
        Dim offset As Double
        If el.Font Is Nothing Then
            offset = 0
        Else
            Dim fontName As String = el.Font.Name.ToLower
            Select Case fontName
                Case "arial", "arial narrow"
                    ' A set border flag raises the Arial factor from 0.18 to 0.3, e.g. 60 instead
                    ' of 36 pixels at Height 100.
                    If CBool(el.Spec("BorderFlag")) Then
                        offset = el.Spec("Height") * 2.0 * 0.3
                    Else
                        offset = el.Spec("Height") * 2.0 * 0.18
                    End If
                Case "tab foreground", "tab background"
                    offset = el.Spec("Height") * 2.0 * 0.21
                Case "clarendon condensed"
                    offset = el.Spec("Height") * 2.0 * 0.25
            End Select
        End If
        Return offset
    End Function

#Region "Data Initializers"

    ''' <summary>
    ''' retrieve a new design from the database and load it into the element array
    ''' </summary>
    Public Sub LoadDesign(ByVal designID As Integer)
        ' An ID of 0 leaves all current state untouched.
        If designID = 0 Then
            Exit Sub
        End If

        ' Stored in shared state, where AddElement, RemoveElement, ReloadDesign and
        ' AddTableElement read it.
        Common._designID = designID

        ' Clear all element array's elements and re-initialize the array
        _elements = New List(Of element)
        Me.Cursor = Cursors.WaitCursor
        ' Get the data Table from the DB as the design table
        ' The service's table becomes the working table; every edit below goes to this instance.
        _elementTable = Common._service.GetDesignElements(designID)

        ' Create a copy of the original data to refer back to, before server optimizations have been done
        _originalElementTable = _elementTable.Copy

        ' Iterate the data table and build the element array from the database information
        For Each r As DataRow In _elementTable.Rows
            ' One element per row, in row order, which is also the drawing order: later rows draw
            ' on top and win hit tests.
            Dim el As New element(r)
            _elements.Add(el)
        Next
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Refresh the internal list of element objects. Necessary after changing server-side data
    ''' that impacts the client. Check fields like colorFieldNumber, checksumFlag, etc.
    ''' </summary>
    Public Sub ReloadDesign()

        ' Both a loaded design ID and a working table are needed; otherwise the element list is
        ' kept as it is.
        If Common._designID = 0 Or _elementTable Is Nothing Then
            Exit Sub
        End If

        _elements = New List(Of element)

        Me.Cursor = Cursors.WaitCursor

        For Each r As DataRow In _elementTable.Rows
            ' Deleted rows stay in the table until changes are accepted, and their fields cannot
            ' be read, so they are skipped and vanish from the label.
            If Not r.RowState = DataRowState.Deleted Then
                Dim el As New element(r)
                _elements.Add(el)
            End If
        Next
        Me.Cursor = Cursors.Arrow

    End Sub

#End Region

#Region "Element Manipulation"

    ''' <summary>
    ''' Service path: the element is added through the service, then LoadDesign replaces both the
    ''' working table and its copy with fresh service data, so local table edits are lost.
    ''' </summary>
    Public Function AddElement(ByVal elementType As String) As Integer

        Dim designID As Integer = Common._designID
        Dim elementID As Integer = Common._service.AddDesignElement(designID, elementType)

        ' Refresh the element array
        Me.LoadDesign(designID)

        ' Redraw the label including the new element(s)
        Me.CreateLabel()
        Me.FindRegion()
        Me.DrawDesignLabel(True)
        Return elementID

    End Function

    ''' <summary>
    ''' Service path like AddElement; FindRegion is not re-run, so LabelPanelClicked is not raised
    ''' here.
    ''' </summary>
    Public Sub RemoveElement(ByVal elementID As Integer)

        ' Delete the element
        Common._service.DeleteDesignElement(Common._designID, elementID)

        ' Refresh the element array
        Me.LoadDesign(Common._designID)

        ' De-select any active region that may have been selected by the user
        _activeRegion = Nothing

        ' Create a new label to reflect the removal of the element
        Me.CreateLabel()
        Me.DrawDesignLabel(False)

    End Sub

    ''' <summary>
    ''' Local path: the row is added only to the in-memory table. New IDs count down from -1: a
    ''' minimum of 12 gives -1, and a minimum of -3 gives -4, so they never collide with IDs of 0 or
    ''' above.
    ''' </summary>
    Public Function AddTableElement(ByVal elementType As String) As Integer

        Dim newRow As DataRow = _elementTable.NewRow()


        ' On an empty table, Compute returns DBNull, which counts as no stored ID.
        Dim minID As Object = _elementTable.Compute("min(ElementID)", String.Empty)
        Dim smallestID As Integer = If(IsDBNull(minID), 0, Convert.ToInt32(minID))
        If smallestID > -1 Then
            newRow("ElementID") = -1
        Else
            newRow("ElementID") = smallestID - 1
        End If

        newRow("ElementType") = elementType

        newRow("DesignID") = Common._designID
        newRow("PaletteID") = 15
        newRow("ColorTypeID") = 0
        newRow("DictionaryType") = 0

        ' Random.Next's upper bound is exclusive, so the new element lands between -20 and +19
        ' units around (2000, 200).
        newRow("Top") = 200 + _random.Next(-20, 20)
        newRow("Left") = 2000 + _random.Next(-20, 20)
        newRow("Width") = 200
        newRow("Height") = 100
        newRow("Rounding") = 0
        newRow("TextAlignment") = 1
        newRow("FontName") = "Arial"
        newRow("FontHeight") = 50
        newRow("FontWeight") = 400
        newRow("FontItalic") = 0
        newRow("FontUnderline") = 0
        newRow("FontWidth") = 20
        newRow("ZOrder") = 0
        newRow("Rotation") = 0
        newRow("DataFieldNo") = 0
        newRow("DataOffset") = 0
        newRow("DataLength") = 0
        newRow("ColorFieldNo") = -1
        newRow("ColorOffset") = -1
        newRow("ColorLength") = -1
        newRow("ConstantData") = "(New Element)"
        newRow("TextColorR") = 0
        newRow("TextColorG") = 0
        newRow("TextColorB") = 0
        newRow("Highlighted") = 0
        newRow("ComboRowFlag") = 0
        newRow("BorderWidth") = 0
        newRow("BarCodeType") = 0
        newRow("TextFlags") = 0
        newRow("BackGroundFlags") = 0
        newRow("BackGroundRed") = 255
        newRow("BackGroundGreen") = 255
        newRow("BackGroundBlue") = 0
        ' No border flags on new line
        newRow("BorderExtend") = 0
        newRow("TextWidth") = 20
        newRow("BorderSide") = 0
        newRow("Comment") = "New"

        newRow("NarrowBarWidth") = 0
        newRow("WideBarWidth") = 0

        newRow("CodedRectFlags") = 0
        newRow("StripeBorder") = 0
        newRow("StripeHeight") = 0
        newRow("StripeLength") = 0
        newRow("StripeRed") = 0
        newRow("StripeGreen") = 0
        newRow("StripeBlue") = 0
        newRow("StripeFlag") = 0
        newRow("BorderFlag") = 0
        newRow("ExtendSide1") = 0
        newRow("ExtendSide2") = 0
        newRow("ExtendSide3") = 0
        newRow("ExtendSide4") = 0
        newRow("Angle") = 0
        newRow("Underline6and9") = 0

        ' The row must be in the table before ReloadDesign, which adds the new element last, so it
        ' draws on top.
        _elementTable.Rows.Add(newRow)

        Me.ReloadDesign()

        Me.CreateLabel()
        Me.FindRegion()
        Me.DrawDesignLabel(True)

        Return newRow("ElementID")

    End Function

    ''' <summary>
    ''' Delete removes a row added since the last AcceptChanges outright, and marks a stored row
    ''' Deleted, which ReloadDesign skips. An unknown ID changes nothing.
    ''' </summary>
    Public Sub RemoveTableElement(ByVal elementID As Integer)

        ' The filter is built from an integer, so negative local IDs yield valid expressions such
        ' as ElementID=-4.
        Dim selectedRow As DataRow() = _elementTable.Select("ElementID=" & elementID.ToString)

        If selectedRow.Count > 0 Then

            selectedRow(0).Delete()
            _activeRegion = Nothing

            Me.ReloadDesign()
            Me.CreateLabel()

            Me.DrawDesignLabel(False)

        End If

    End Sub

#End Region

#End Region

#Region "Interaction Events"

    ''' <summary>
    ''' A region counts as hit when its GetActiveElementID for the mouse-down point is not 0;
    ''' scanning from the last region picks the topmost image.
    ''' </summary>
    Public Sub FindRegion()
        Dim m As Integer = _elementRegions.Count - 1
        Do While (m >= 0)
            Dim r As ElementRegion = _elementRegions(m)

            ' If the point was inside this region, set the
            ' active region to be this region and redraw, breaking
            ' out of the loop.  Else, set active region to nothing
            ' and redraw
            If Not r.GetActiveElementID(_mouseDown) = 0 Then
                _activeRegion = _elementRegions(m)
                RaiseEvent LabelPanelClicked(_activeRegion.Element)
                Exit Sub
            End If
            m -= 1
        Loop

        _activeRegion = Nothing
        RaiseEvent LabelPanelClicked(Nothing)

    End Sub

    ''' <summary>
    ''' Releasing any key restarts the nudge step at 1 on the next key-down.
    ''' </summary>
    Private Sub LabelPanel1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LabelPanel1.KeyUp
        ' Allows the arrow key movements rate to start slow and increase speed after holding down
        _tickSize = 0

    End Sub

    ''' <summary>
    ''' The press point is kept for later FindRegion calls as well, e.g. the one made by LabelData
    ''' when the row changes.
    ''' </summary>
    Private Sub LabelPanel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelPanel1.MouseDown

        ' Store the coordinates of the mouse click
        _mouseDown.X = e.X
        _mouseDown.Y = e.Y

        Me.FindRegion()

        Me.DrawDesignLabel(True)

    End Sub

    ''' <summary>
    ''' Every mouse move assigns a fresh clone of the design bitmap to the panel.
    ''' </summary>
    Private Sub LabelPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelPanel1.MouseMove
        ' Gets rid of the image editing when mouse dragging - may make region activation more efficient
        Me.DrawDesignLabel(True)
    End Sub

    ''' <summary>
    ''' A clone is shown, so the panel's image survives when GenerateDesignScaleBitmap disposes and
    ''' replaces the design bitmap.
    ''' </summary>
    Public Sub DrawDesignLabel(ByVal drawRegion As Boolean)

        If _designSizeLabelBitMap Is Nothing Then Exit Sub

        Me.LabelPanel1.BackgroundImage = _designSizeLabelBitMap.Clone

    End Sub

#End Region

#Region "LabelWorkSpace"

    Private Sub LabelWorkSpace_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetupWorkspace()

    End Sub

    Private Sub LabelWorkSpace_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        SetupWorkspace()

    End Sub

    ''' <summary>
    ''' The panel fills the control except for 20-pixel ruler strips on the left and bottom. E.g. a
    ''' 600 by 400 control gives a 580 by 380 panel at (20,0), a horizontal ruler at (20,380) sized
    ''' 580 by 20, and a vertical ruler at (0,0) sized 20 by 380.
    ''' </summary>
    Private Sub SetupWorkspace()

        ' Layout is suspended so the position and size changes below apply together.
        Me.SuspendLayout()

        Me.LabelPanel1.Location = New Point(20, 0)
        Me.LabelPanel1.Size = New Size(Me.Width - 20, Me.Height - 20)
        Me.LabelPanel1.BorderStyle = BorderStyle.FixedSingle

        Me.Ruler1.Orientation = Ruler.OrientationEnum.Horizontal
        Me.Ruler1.Location = New Point(20, Me.Height - 20)
        Me.Ruler1.Size = New Size(Me.Width - 20, 20)
        Me.Ruler1.BorderStyle = BorderStyle.FixedSingle


        Me.Ruler2.Orientation = Ruler.OrientationEnum.Vertical
        Me.Ruler2.Location = New Point(0, 0)
        Me.Ruler2.Size = New Size(20, Me.Height - 20)
        Me.Ruler2.BorderStyle = BorderStyle.FixedSingle

        Me.lblNewRow.Left = Me.Width / 2 - Me.lblNewRow.Width / 2
        ' The placeholder is centered in the whole control, rulers included.
        Me.lblNewRow.Top = Me.Height / 2 - Me.lblNewRow.Height / 2

        Me.ResumeLayout()
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Each key-down, including auto-repeat, adds one to the step up to 40: the first press moves 1
    ''' unit (2 print pixels), and a tenth consecutive one moves 10.
    ''' </summary>
    Private Sub LabelPanel1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles LabelPanel1.PreviewKeyDown

        ' Make sure an element is active
        If _activeRegion Is Nothing Then
            Return
        End If

        ' Any other key also advances the step and redraws the label.
        _tickSize += 1

        If _tickSize > 40 Then
            _tickSize = 40
        End If

        ' Change the element data table to reflect the
        ' arrow key based in/decrementing of the element location
        Select Case e.KeyCode.ToString.ToLower
            Case "right"
                _activeRegion.Element.Spec("Left") += _tickSize
            Case "left"
                _activeRegion.Element.Spec("Left") -= _tickSize
            Case "up"
                _activeRegion.Element.Spec("Top") -= _tickSize
            Case "down"
                _activeRegion.Element.Spec("Top") += _tickSize
            Case "delete"
                ' Delete only raises DeletePressed; removing the element is left to the event's
                ' handler.
                RaiseEvent DeletePressed()
        End Select

        ' Update the active region to the element's new location
        _activeRegion.Rectangle = New Rectangle((_activeRegion.Element.Spec("Left") * DESIGN_RATIO) * 2, ((_activeRegion.Element.Spec("Top") * DESIGN_RATIO) * 2) - 1, (_activeRegion.Element(-1, True).Width) * DESIGN_RATIO, (_activeRegion.Element(-1, True).Height) * DESIGN_RATIO)

        ' CreateLabel rebuilds every region from the new specs, while _activeRegion keeps pointing
        ' at its old object until the next FindRegion.
        Me.CreateLabel()

        Me.DrawDesignLabel(True)

    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' Raised by the Delete key while an element is selected.
    ''' </summary>
    Public Event DeletePressed()

#End Region

End Class
