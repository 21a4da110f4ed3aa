''' <summary>
''' Declares the numbering shared by callers for logged actions, text casing, padding side and
''' element text alignment. Casing and CasingEnum, like Padding and PaddingEnum, hold identical
''' values, so a cast between the two types of a pair keeps its meaning.
''' </summary>
Public Enum ActionsEnum
    SignIn = 0
    SignOut = 1
    LoadDesign = 2
    PrintLabel = 3
    PrintTestLabel = 4
    FailedSignIn = 5
    DeleteLabel = 6
    ImportLabel = 7
    SaveLabel = 8
End Enum

Public Enum CasingEnum
    None = 0
    Upper = 1
    Lower = 2
End Enum
Public Enum Casing
    None = 0
    Upper = 1
    Lower = 2
End Enum

Public Enum Padding
    None = 0
    Left = 1
    Right = 2
End Enum
Public Enum PaddingEnum
    None = 0
    Left = 1
    Right = 2
End Enum

Public Enum ElementTextAlignmentEnum
    TopLeft = 0
    BaseLineLeft = 1
    BaseLineCenter = 2
    TopRight = 3
    BaseLineRight = 4
    BottomLeft = 5
    BottomCenter = 6
    BottomRight = 7
End Enum
