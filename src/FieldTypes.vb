''' <summary>
''' Declares the FieldTypes class, which has no members.
''' </summary>
Public Class FieldTypes

End Class
