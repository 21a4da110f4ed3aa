''' <summary>
''' Declares LabelPanel with no members of its own here.
''' </summary>
Public Class LabelPanel
End Class
