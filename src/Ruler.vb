''' <summary>
''' A scale along the preview's edge: inch numbers with tenth-inch ticks, at the preview's scale of
''' 254 spec units to the inch and spec units x 2 x DESIGN_RATIO pixels.
''' </summary>
Public Class Ruler
    Inherits UserControl

    Public Enum OrientationEnum
        Horizontal
        Vertical
    End Enum

    Private Const PixelsPerInch As Double = 254 * 2 * DESIGN_RATIO
    Private _orientation As OrientationEnum

    Public Sub New()
        Me.DoubleBuffered = True
        ' The arrow keys stay with the preview, which nudges the picked element.
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub

    Public Property Orientation() As OrientationEnum
        Get
            Return _orientation
        End Get
        Set(ByVal value As OrientationEnum)
            _orientation = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim length As Integer = IIf(_orientation = OrientationEnum.Horizontal, Me.Width, Me.Height)
        Dim depth As Integer = IIf(_orientation = OrientationEnum.Horizontal, Me.Height, Me.Width)
        Using pen As New Pen(Me.ForeColor), brush As New SolidBrush(Me.ForeColor), font As New Font("Arial", 7, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim tick As Integer = 0
            Do While tick * PixelsPerInch / 10 <= length
                Dim at As Integer = CInt(tick * PixelsPerInch / 10)
                ' Inches get a full-depth tick and their number, half inches half depth.
                Dim size As Integer = IIf(tick Mod 10 = 0, depth, IIf(tick Mod 5 = 0, depth \ 2, depth \ 4))
                If _orientation = OrientationEnum.Horizontal Then
                    e.Graphics.DrawLine(pen, at, depth - size, at, depth)
                    If tick Mod 10 = 0 Then e.Graphics.DrawString(CStr(tick \ 10), font, brush, at + 1, 0)
                Else
                    e.Graphics.DrawLine(pen, depth - size, at, depth, at)
                    If tick Mod 10 = 0 Then e.Graphics.DrawString(CStr(tick \ 10), font, brush, 0, at + 1)
                End If
                tick += 1
            Loop
        End Using
    End Sub
End Class
