''' <summary>Job 17: the classes a caller uses directly.</summary>
Module LibraryTests
    Public Sub SqlWriterBuildsSocialDateCasingPaddingAndParsing()
        ' With Social set, the field is cut into 3, 2 and 4 characters joined by hyphens, and the
        ' Upper casing is dropped.
        Equal("SUBSTRING([3], 1, 3) + '-' + SUBSTRING([3], 4, 2) + '-' + SUBSTRING([3], 6,4)", New SQLWriter With {.FieldNum = 3, .Social = True, .Casing = CasingEnum.Upper}.SQL, "social wins")
        ' FieldNum defaults to 0. DD-MM-YYYY becomes CONVERT style 103, and parsing then wraps it
        ' as SUBSTRING(…,2,4).
        Equal("SUBSTRING(CONVERT(datetime,[0], 103),2,4)", New SQLWriter With {.DateFormat = "DD-MM-YYYY", .ParseStartingPoint = 2, .ParseLength = 4}.SQL, "date, then parsing")
        ' An unrecognised date format leaves the bare field, and the Lower casing is not applied
        ' either.
        Equal("[0]", New SQLWriter With {.DateFormat = "yyyy.mm.dd", .Casing = CasingEnum.Lower}.SQL, "unknown date format")
        ' Left padding puts five zeros in front and keeps the rightmost five characters, so "42"
        ' would become "00042".
        Equal("RIGHT(REPLICATE('0',5)+UPPER([1]),5)", New SQLWriter With {.FieldNum = 1, .Casing = CasingEnum.Upper, .Padding = Padding.Left, .PaddingChar = "0"c, .PaddingLength = 5}.SQL, "casing and left padding")
        ' Right padding appends three spaces and keeps the leftmost three characters.
        Equal("LEFT(LOWER([2])+REPLICATE(' ',3),3)", New SQLWriter With {.FieldNum = 2, .Casing = CasingEnum.Lower, .Padding = Padding.Right, .PaddingChar = " "c, .PaddingLength = 3}.SQL, "right padding")
    End Sub

    Public Sub InsertStatementSizesEscapesAndLeavesOutAMissingBitmap()
        ' The constructor's 7 is the first value, DesignID. "Arial Bold" is written as 'arial' in
        ' lower case, without the "Bold".
        Dim text As New ConversionElement(7) With {.ElementType = "text", .ConstantData = "AB'C", .TextWidth = 12, .FontName = "Arial Bold", .FontItalic = True}
        text.Comment = "Don't"
        Dim sql As String = text.InsertStatement
        ' The Comment is set after the initializer, and the expected SQL must also carry its quote
        ' doubled.
        Check(sql.StartsWith("INSERT INTO [Element] ([DesignID],") AndAlso sql.Contains("[CodedRectFlags]) VALUES (7,15,0,'text',0,0,0,48,0,"), sql)
        ' Single quotes in text values are doubled, so AB'C becomes AB''C and Don't becomes
        ' Don''t.
        Check(sql.Contains(",'arial',0,500,-1,0,0,0,") AndAlso sql.Contains(",'AB''C',") AndAlso sql.Contains(",'Don''t',"), sql)
        Dim line As New ConversionElement(7) With {.ElementType = "line", .Left = 300, .Top = 20, .Width = 100, .Height = 80, .BitmapPath = "missing.bmp", .StripeHeight = 7, .StripeLength = 33}
        ' Drawn right to left: the end point is the left edge.
        Check(line.InsertStatement.Contains("'line',0,20,100,200,60,"), line.InsertStatement)
        ' StripeHeight 7 and StripeLength 33 follow a StripeFlag of 0.
        Check(line.InsertStatement.Contains("[StripeFlag],[StripeHeight],[StripeLength],") AndAlso line.InsertStatement.Contains(",0,7,33,255,255,255,"), "stripe height and length in their columns")
        ' A BitmapPath that names a missing file adds no @Picture parameter.
        Check(Not line.InsertStatement.Contains("@Picture"), "no bitmap column without the file")
    End Sub

    Public Sub FieldValueTypeSplitsAtTheFirstGap()
        ' The field is the first word. The value is the rest, trimmed, with its inner gap cut to
        ' one space.
        Dim font As New FieldValueType("  Font" & vbTab & "  Arial   Narrow ")
        Equal("Font|Arial Narrow", font.Field & "|" & font.Value, "field and value")
        Dim word As New FieldValueType(".text")
        ' With no gap there is no split, and even the single word is not kept as the field.
        Equal("|", word.Field & "|" & word.Value, "a single word")
    End Sub

    Public Sub DesignDataFilesKeepRowsAndCrumbsIsSafeForScripting()
        ' The Local store type makes GetDesignData read "<id>.dat" from _localDataPath.
        Common._storeType = "Local"
        Directory.CreateDirectory(Common._localDataPath)
        File.WriteAllText(Common._localDataPath & "77.dat", " A~B " & vbCrLf & vbCrLf & "C~D" & vbCrLf)
        ' " A~B " is trimmed, the blank line is skipped, and the trailing line break adds no row.
        Equal("A~B|C~D", String.Join("|", Business.GetDesignData(77).Select(Function(r) String.Join("~", r))), "trimmed rows, blank lines skipped")
        ' A missing file gives an empty result rather than an error.
        Equal(0, Business.GetDesignData(78).Count, "no file")
        Dim supported, enabled As IObjectSafetyOptions
        Dim crumbs As New Crumbs
        Equal(IObjectSafetyReturnValues.Ok, crumbs.GetInterfaceSafetyOptions(Guid.Empty, supported, enabled), "answer")
        Equal(0, CInt(enabled), "nothing enabled before the host asks")
        ' A page's host asks for scripting (IDispatch), then for initialisation (IPersistPropertyBag).
        Equal(IObjectSafetyReturnValues.Ok, crumbs.SetInterfaceSafetyOptions(New Guid("00020400-0000-0000-C000-000000000046"), 1, 1), "scripting")
        Equal(IObjectSafetyReturnValues.Ok, crumbs.SetInterfaceSafetyOptions(New Guid("37D84F60-42CB-11CE-8135-00AA004BB851"), 2, 2), "initialisation")
        ' An option outside the supported ones gives Fail and leaves the enabled options as they
        ' were.
        Equal(IObjectSafetyReturnValues.Fail, crumbs.SetInterfaceSafetyOptions(Guid.Empty, IObjectSafetyOptions.UsesSecurityManager, IObjectSafetyOptions.UsesSecurityManager), "an option it does not support")
        crumbs.GetInterfaceSafetyOptions(Guid.Empty, supported, enabled)
        ' The two successful calls add to each other, so both options end up enabled.
        Equal(IObjectSafetyOptions.ForUntrustedCallers Or IObjectSafetyOptions.ForUntrustedData, enabled, "safe for untrusted callers and data, as asked")
    End Sub
End Module
