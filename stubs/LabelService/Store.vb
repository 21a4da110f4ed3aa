' Stand-in for the label service's database, not the real one: the data that the stand-in serves.
Imports System.IO

''' <summary>
''' The stand-in's database: one DataSet shared by the label service and the SQL listener, loaded
''' from its data file and written back after every change.
''' </summary>
Public Module Store
    ' Table|column:type,... with I Int32, S String, B Boolean, D Double, X bytes, T date; * marks
    ' the identity column that numbers new rows.
    Private ReadOnly Tables() As String = { _
        "Contact|ContactID:I*,CustomerID:I,FullName:S,Email:S,Password:S,SecurityLevel:I", _
        "Customer|CustomerID:I*,AccountNo:S,CompanyName:S,Credits:I,Prints:I", _
        "Activity|ActivityID:I*,ContactID:I,Action:I,SessionID:I,DesignID:I,Count:I,Logged:T", _
        "Design|DesignID:I*,CustomerID:I,DesignName:S,Description:S,Color:S,SampleDat:S,DefaultStock:S,IsMulChild:B", _
        "Element|ElementID:I*,DesignID:I,PaletteID:I,ColorTypeID:I,ElementType:S,DictionaryType:I,Top:I,Left:I," & _
            "Width:I,Height:I,Rounding:I,TextAlignment:I,TextFlags:I,TextWidth:I,FontName:S,FontHeight:I,FontWeight:I," & _
            "FontItalic:I,FontUnderline:I,FontWidth:I,ZOrder:D,Rotation:I,DataFieldNo:I,DataOffset:I,DataLength:I," & _
            "ColorFieldNo:I,ColorOffset:I,ColorLength:I,ConstantData:S,TextColorR:I,TextColorG:I,TextColorB:I,Angle:I," & _
            "Highlighted:I,ComboRowFlag:D,BorderWidth:I,BarCodeType:I,BackGroundFlags:I,BackGroundRed:I," & _
            "BackGroundGreen:I,BackGroundBlue:I,BorderExtend:I,BorderSide:I,Comment:S,NarrowBarWidth:I,WideBarWidth:I," & _
            "BorderFlag:I,ExtendSide1:I,ExtendSide2:I,ExtendSide3:I,ExtendSide4:I,StripeFlag:I,StripeHeight:I," & _
            "StripeLength:I,StripeRed:I,StripeGreen:I,StripeBlue:I,StripeBorder:I,CodedRectFlags:I,Underline6and9:I," & _
            "ColumnSQL:S,Bitmap:X", _
        "DesignSchema|DesignID:I,FieldID:I,FieldName:S,FormatCode:I,MaxLength:I,DataType:S,ReadOnly:B,Data:S,DefaultValue:S", _
        "DesignDictionary|DesignID:I,MatchString:S,ColorIndex:I,Stripes:I", _
        "DesignDictionaryText|DesignID:I,MatchString:S,Red:I,Green:I,Blue:I", _
        "Increment|DesignID:I,FieldID:I,Value:I", _
        "Mul|MulID:I*,CustomerID:I", _
        "MulLabel|MulID:I,DesignID:I", _
        "ColorMap|ColorID:I*,Brand:S,Printer:S,ColorType:S,IndexValue:I,MatchString:S,BackColorR:I,BackColorG:I,BackColorB:I,Stripes:I", _
        "Stock|ModelNo:S,Country:S,Laser:B,Portrait:B,PageWidth:I,PageHeight:I,LeftMargin:I,TopMargin:I,LabelWidth:I," & _
            "LabelHeight:I,LabelsPerPage:I,VertLabelDistance:I,MultipleLabel:B"}

    Public ReadOnly Data As New DataSet("LabelData")
    Private _file As String

    Public Sub Load(ByVal file As String)
        _file = file
        For Each definition As String In Tables
            Dim parts() As String = definition.Split("|"c)
            Dim table As DataTable = Data.Tables.Add(parts(0))
            For Each column As String In parts(1).Split(","c)
                Dim name As String = column.Split(":"c)(0)
                Dim kind As String = column.Split(":"c)(1)
                Dim type As Type = Choose(InStr("ISBDXT", kind(0)), GetType(Integer), GetType(String), GetType(Boolean), GetType(Double), GetType(Byte()), GetType(DateTime))
                Dim c As DataColumn = table.Columns.Add(name, type)
                c.ColumnMapping = MappingType.Attribute
                If kind.EndsWith("*") Then
                    table.ExtendedProperties("Identity") = name
                ElseIf type Is GetType(String) Then
                    ' Columns an INSERT leaves out get an empty string or zero here, whereas a SQL
                    ' Server column with no default gets NULL.
                    c.DefaultValue = ""
                ElseIf type IsNot GetType(Byte()) AndAlso type IsNot GetType(DateTime) Then
                    c.DefaultValue = Convert.ChangeType(0, type)
                End If
            Next
        Next
        Data.ReadXml(file, XmlReadMode.IgnoreSchema)
        Data.AcceptChanges()
    End Sub

    Public Sub Save()
        Data.AcceptChanges()
        Data.WriteXml(_file)
    End Sub

    ''' <summary>The next number of a table's identity column.</summary>
    Public Function NextID(ByVal table As DataTable) As Integer
        Dim column As String = table.ExtendedProperties("Identity")
        ' MAX plus one gives a deleted last row's number to the next new row, whereas a SQL Server
        ' identity column does not reuse a number after a delete.
        Dim max As Object = table.Compute("MAX(" & column & ")", "")
        Return If(IsDBNull(max), 1, CInt(max) + 1)
    End Function

    ''' <summary>Adds a row with its identity numbered and returns it.</summary>
    Public Function AddRow(ByVal tableName As String, ByVal ParamArray values() As Object) As DataRow
        Dim table As DataTable = Data.Tables(tableName)
        Dim row As DataRow = table.NewRow()
        If table.ExtendedProperties.Contains("Identity") Then row(table.ExtendedProperties("Identity")) = NextID(table)
        For i As Integer = 0 To values.Length - 1 Step 2
            row(values(i)) = values(i + 1)
        Next
        table.Rows.Add(row)
        Return row
    End Function

    Public Function Quote(ByVal text As String) As String
        Return "'" & text.Replace("'", "''") & "'"
    End Function

    ''' <summary>A named copy of the rows that match the filter, with the columns asked for.</summary>
    Public Function Query(ByVal tableName As String, ByVal filter As String, ByVal sort As String, ByVal ParamArray columns() As String) As DataTable
        Dim view As New DataView(Data.Tables(tableName), filter, sort, DataViewRowState.CurrentRows)
        If columns.Length = 0 Then Return view.ToTable(tableName)
        Return view.ToTable(tableName, False, columns)
    End Function
End Module
