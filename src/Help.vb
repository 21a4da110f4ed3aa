''' <summary>
''' Declares Help with no members of its own here.
''' </summary>
Public Class Help

End Class
