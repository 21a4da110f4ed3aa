Namespace GenCode128
''' <summary>
''' Draws Code 128 barcodes in code sets A and B: start code, data, modulo-103 check symbol and
''' stop pattern.
''' </summary>
Public NotInheritable Class Code128Rendering
    ' Bar and space widths in modules of symbol values 0 to 106; 103-105 start A/B/C, 106 stop.
    Private Shared ReadOnly Patterns() As String = { _
        "212222", "222122", "222221", "121223", "121322", "131222", "122213", "122312", "132212", "221213", _
        "221312", "231212", "112232", "122132", "122231", "113222", "123122", "123221", "223211", "221132", _
        "221231", "213212", "223112", "312131", "311222", "321122", "321221", "312212", "322112", "322211", _
        "212123", "212321", "232121", "111323", "131123", "131321", "112313", "132113", "132311", "211313", _
        "231113", "231311", "112133", "112331", "132131", "113123", "113321", "133121", "313121", "211331", _
        "231131", "213113", "213311", "213131", "311123", "311321", "331121", "312113", "312311", "332111", _
        "314111", "221411", "431111", "111224", "111422", "121124", "121421", "141122", "141221", "112214", _
        "112412", "122114", "122411", "142112", "142211", "241211", "221114", "413111", "241112", "134111", _
        "111242", "121142", "121241", "114212", "124112", "124211", "411212", "421112", "421211", "212141", _
        "214121", "412121", "111143", "111341", "131141", "114113", "114311", "411113", "411311", "113141", _
        "114131", "311141", "411131", "211412", "211214", "211232", "2331112"}
    ''' <summary>
    ''' The start value is both the first symbol drawn and the first term of the check sum, where it
    ''' carries weight 1, the same as the symbol after it.
    ''' </summary>
    Private Const StartA As Integer = 103
    Private Const StartB As Integer = 104
    ''' <summary>
    ''' A switch code changes the set for every later character, not just the next one, and it is
    ''' counted in the check sum at its position like a data symbol.
    ''' </summary>
    Private Const SwitchToA As Integer = 101
    Private Const SwitchToB As Integer = 100
    Private Const StopCode As Integer = 106
    ''' <summary>
    ''' Width of each quiet zone in modules, so it scales with barWeight the same way the bars do.
    ''' </summary>
    Private Const QuietModules As Integer = 10
    ''' <summary>
    ''' The height is fixed in pixels and does not depend on barWeight; bars run the full height and
    ''' no readable text is drawn under them.
    ''' </summary>
    Private Const BarHeight As Integer = 60

    ''' <summary>
    ''' Control characters need set A, lower case needs set B; the symbol switches set when a
    ''' character needs the other one. Each module is barWeight pixels wide.
    ''' </summary>
    Public Shared Function MakeBarcodeImage(ByVal text As String, ByVal barWeight As Integer, ByVal addQuietZone As Boolean) As Image
        Dim codes As New List(Of Integer)
        ' Only the first character picks the start set: set A when it is a control character
        ' (below 32), otherwise set B. Empty text also gets set B and gives a symbol of start,
        ' check (104 Mod 103 = 1) and stop only.
        Dim codeSet As CodeSet = IIf(text.Length > 0 AndAlso AscW(text(0)) < 32, CodeSet.CodeA, CodeSet.CodeB)
        codes.Add(IIf(codeSet = CodeSet.CodeA, StartA, StartB))
        For Each c As Char In text
            Dim ascii As Integer = AscW(c)
            ' Characters 32 to 95 exist in both sets, so they never cause a switch. A switch code
            ' is added only for a character of 96 or more while in A, or a control character while
            ' in B.
            If codeSet = CodeSet.CodeA AndAlso ascii >= 96 Then
                codes.Add(SwitchToB)
                codeSet = CodeSet.CodeB
            ElseIf codeSet = CodeSet.CodeB AndAlso ascii < 32 Then
                codes.Add(SwitchToA)
                codeSet = CodeSet.CodeA
            End If
            ' Set A puts control characters at 64 to 95, and both sets put printable characters at
            ' their code minus 32: a tab (9) becomes 73, A (65) becomes 33 and a (97) becomes 65.
            codes.Add(IIf(ascii < 32, ascii + 64, ascii - 32))
        Next
        ' For "AB" in set B the codes are 104, 33 and 34, so the sum is 104 + 1 x 33 + 2 x 34 =
        ' 205, and 205 Mod 103 gives the check symbol 102. The stop code added after it is not
        ' part of the sum.
        Dim checksum As Integer = codes(0)
        For i As Integer = 1 To codes.Count - 1
            checksum += i * codes(i)
        Next
        codes.Add(checksum Mod 103)
        codes.Add(StopCode)

        Dim quiet As Integer = IIf(addQuietZone, QuietModules * barWeight, 0)
        Dim modules As Integer = 0
        ' This first pass only adds up module widths, so the bitmap can be sized exactly before
        ' anything is drawn. Each digit of a pattern is one bar or space width.
        For Each code As Integer In codes
            For Each width As Char In Patterns(code)
                modules += Val(width)
            Next
        Next
        ' Symbols totalling 68 modules at barWeight 2 with a quiet zone give 68 x 2 + 20 x 2 = 176
        ' pixels.
        Dim image As New Bitmap(modules * barWeight + quiet * 2, BarHeight)
        Using g As Graphics = Graphics.FromImage(image)
            ' Clearing to white is what draws the spaces and both quiet zones, because only bars
            ' are filled below.
            g.Clear(Color.White)
            Dim x As Integer = quiet
            For Each code As Integer In codes
                ' Patterns alternate bar, space, bar ... starting with a bar.
                Dim bar As Boolean = True
                For Each width As Char In Patterns(code)
                    ' A width of w modules covers w x barWeight pixels whether it is a bar or a
                    ' space, and x advances in either case.
                    Dim pixels As Integer = Val(width) * barWeight
                    If bar Then g.FillRectangle(Brushes.Black, x, 0, pixels, BarHeight)
                    x += pixels
                    bar = Not bar
                Next
            Next
        End Using
        ' The caller gets the only reference to the bitmap and is responsible for disposing it.
        Return image
    End Function
End Class
End Namespace
