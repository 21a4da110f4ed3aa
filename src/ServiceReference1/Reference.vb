' Declares the service's action and editor-type enums as data contracts, so each value is
' exchanged by the name the service uses. Each member carries EnumMember, which lets it be
' serialized by name. ActionsEnum matches the public ActionsEnum through SaveLabel = 8 and adds
' PrintLabelFailed = 9, which the public enum lacks. Both enums are Friend and so are visible only
' inside this assembly.
Namespace ServiceReference1
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ActionsEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/MelteLio.Service")>  _
    Friend Enum ActionsEnum
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SignIn = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SignOut = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        LoadDesign = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        PrintLabel = 3
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        PrintTestLabel = 4
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        FailedSignIn = 5
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        DeleteLabel = 6
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        ImportLabel = 7
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        SaveLabel = 8
        
        ''' <summary>
        ''' The public ActionsEnum has no member for this value, so a cast from it to the public
        ''' enum yields an unnamed 9.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        PrintLabelFailed = 9
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EditorTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/MelteLio.Service")>  _
    Friend Enum EditorTypeEnum
        
        ''' <summary>
        ''' Numbering starts at 1, so the default value 0 matches no member of this enum.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Element = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Schema = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Dictionary = 3
    End Enum
End Namespace
