''' <summary>
''' These are assembly-qualified type names resolved by name at design time. The version and public
''' key token must match the designer assembly exactly, or the type will not load.
''' </summary>
Module DesignTimeConstants

    'variables taken from Microsoft.VisualStudio.Tools.Office.Context.cs
    ' These constants represent where the code for serializing the file is stored.
    Public Const RibbonTypeSerializer As String = "Microsoft.VisualStudio.Tools.Office.Ribbon.Serialization.RibbonTypeCodeDomSerializer, Microsoft.VisualStudio.Tools.Office.Designer, Version=10.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
    Public Const RibbonBaseTypeSerializer As String = "System.ComponentModel.Design.Serialization.TypeCodeDomSerializer, System.Design"

    ' The Ribbon designer name is the Ribbon class itself. The serialization doesn't assume a
    ' default, so unless it sees 2 pieces of information in the constructor it won't write out the
    ' code to initialize the class.
    Public Const RibbonDesigner As String = "Microsoft.VisualStudio.Tools.Office.Ribbon.Design.RibbonDesigner, Microsoft.VisualStudio.Tools.Office.Designer, Version=10.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"


End Module
