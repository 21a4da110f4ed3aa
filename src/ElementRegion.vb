''' <summary>
''' The area an element's render covers in the preview, used to find the element under a click.
''' </summary>
Public Class ElementRegion
    Private _element As element
    Private _rectangle As Rectangle

    ''' <summary>
    ''' The point and bitmap are in print-size pixels; the rectangle is kept in preview pixels.
    ''' </summary>
    Public Sub New(ByVal location As Point, ByVal render As Bitmap, ByVal element As element)
        _element = element
        _rectangle = New Rectangle(location.X * DESIGN_RATIO, location.Y * DESIGN_RATIO, render.Width * DESIGN_RATIO, render.Height * DESIGN_RATIO)
    End Sub

    Public ReadOnly Property Element() As element
        Get
            Return _element
        End Get
    End Property

    Public Property Rectangle() As Rectangle
        Get
            Return _rectangle
        End Get
        Set(ByVal value As Rectangle)
            _rectangle = value
        End Set
    End Property

    ''' <summary>
    ''' The element's ID when the preview point lies in the region, else 0.
    ''' </summary>
    Public Function GetActiveElementID(ByVal point As Point) As Integer
        If _rectangle.Contains(point) Then Return _element.Spec("ElementID")
        Return 0
    End Function
End Class
