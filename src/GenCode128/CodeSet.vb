Namespace GenCode128
''' <summary>
''' Integer-backed, so casting yields 0 for CodeA and 1 for CodeB.
''' </summary>
Public Enum CodeSet As Integer
    CodeA = 0
    CodeB = 1
End Enum
End Namespace
