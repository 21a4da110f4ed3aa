Namespace GenCode128
''' <summary>
''' The % suffix types each literal as Integer.
''' </summary>
Public Enum CodeSet As Integer
    CodeA = 0%
    CodeB = 1%
End Enum
End Namespace
