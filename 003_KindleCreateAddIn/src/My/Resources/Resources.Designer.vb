Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("KindleCreateAddIn.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A_ChapterAA() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_ChapterAA", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A_FirstParaA() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_FirstParaA", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property A_SubtitleAa() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_SubtitleAa", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property AddPage() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AddPage", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property ChapterStart_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ChapterStart_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Classic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Classic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property copyright_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copyright_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Dedication_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dedication_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property finalizeImage1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("finalizeImage1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property finalizeImage2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("finalizeImage2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property finalizeImage3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("finalizeImage3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property finalizeImage4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("finalizeImage4", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property FinalizingYourBook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FinalizingYourBook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property GetStarted() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GetStarted", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_128x128() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_128x128", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_16x16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_16x16", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_256x256() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_256x256", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_32x32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_32x32", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_512x512() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_512x512", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property icon_64x64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icon_64x64", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Introduction() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Introduction", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KC_WatsonElement_Assets_Modern_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KC_WatsonElement_Assets_Modern_2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KindleTab() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KindleTab", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore__separator_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore__separator_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_authorname() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_authorname", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_blockquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_blockquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_booksubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_booksubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_booktitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_booktitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_chapterfirstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_chapterfirstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_chapterquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_chapterquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_chaptersubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_chaptersubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_chaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_chaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_copyrighttext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_copyrighttext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_dedication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_dedication", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_firstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_firstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_openingquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_openingquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_openingquotecredit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_openingquotecredit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_pagetitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_pagetitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_partsubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_partsubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_parttitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_parttitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_poem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_poem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_separatorBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_separatorBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTAmore_subchaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTAmore_subchaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic__separator_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic__separator_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_authorname() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_authorname", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_blockquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_blockquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_booksubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_booksubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_booktitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_booktitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_chapterfirstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_chapterfirstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_chapterquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_chapterquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_chaptersubt_itle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_chaptersubt_itle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_chaptersubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_chaptersubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_chaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_chaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_copyrighttext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_copyrighttext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_dedication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_dedication", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_firstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_firstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_openingquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_openingquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_openingquotecredit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_openingquotecredit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_pagetitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_pagetitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_partsubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_partsubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_parttitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_parttitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_poem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_poem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_separator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_separator", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_separatorBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_separatorBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTClassic_subchaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTClassic_subchaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos__separator_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos__separator_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_authorname() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_authorname", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_blockquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_blockquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_booksubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_booksubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_booktitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_booktitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_chapterfirstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_chapterfirstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_chapterquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_chapterquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_chaptersubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_chaptersubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_chaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_chaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_copyrighttext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_copyrighttext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_dedication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_dedication", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_firstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_firstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_openingquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_openingquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_openingquotecredit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_openingquotecredit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_pagetitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_pagetitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_partsubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_partsubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_parttitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_parttitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_poem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_poem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_separatorBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_separatorBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTCosmos_subchaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTCosmos_subchaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern__separator_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern__separator_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_authorname() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_authorname", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_blockquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_blockquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_booksubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_booksubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_booktitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_booktitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_chapterfirstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_chapterfirstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_chapterquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_chapterquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_chaptersubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_chaptersubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_chaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_chaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_copyrighttext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_copyrighttext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_dedication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_dedication", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_firstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_firstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_openingquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_openingquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_openingquotecredit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_openingquotecredit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_pagetitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_pagetitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_partsubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_partsubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_parttitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_parttitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_poem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_poem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_separatorBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_separatorBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTModern_subchaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTModern_subchaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger__separator_() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger__separator_", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_authorname() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_authorname", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_blockquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_blockquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_booksubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_booksubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_booktitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_booktitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_chapterfirstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_chapterfirstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_chapterquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_chapterquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_chaptersubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_chaptersubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_chaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_chaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_copyrighttext() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_copyrighttext", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_dedication() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_dedication", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_firstparagraph() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_firstparagraph", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_openingquote() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_openingquote", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_openingquotecredit() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_openingquotecredit", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_pagetitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_pagetitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_partsubtitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_partsubtitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_parttitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_parttitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_poem() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_poem", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_separator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_separator", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_separatorBtn() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_separatorBtn", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property KTStranger_subchaptertitle() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("KTStranger_subchaptertitle", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property MarkingElements() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MarkingElements", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property modern() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("modern", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PanelSeparator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PanelSeparator", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PaperbackOptions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PaperbackOptions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property paragraph_marks() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("paragraph_marks", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PartPage_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PartPage_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property preview_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("preview_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property PreviewingYourBook() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PreviewingYourBook", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SelectATheme() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectATheme", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property SelectedStar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SelectedStar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Separator() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Separator", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StartEnd_Elements() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StartEnd_Elements", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property StartEnd_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("StartEnd_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TemplateIcon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TemplateIcon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Amour() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Amour", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Amour_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Amour_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Classic() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Classic", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Classic_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Classic_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Cosmos() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Cosmos", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Cosmos_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Cosmos_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Modern() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Modern", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Theme_Modern_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Theme_Modern_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TitlePage_Elements() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TitlePage_Elements", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TitlePage_Elements_half() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TitlePage_Elements_half", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property TrimOptions() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TrimOptions", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Trimsize_6x9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Trimsize_6x9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Trimsize_6x9_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Trimsize_6x9_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Trimsize_85x11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Trimsize_85x11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Trimsize_85x11_Selected() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Trimsize_85x11_Selected", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property UnselectedStar() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("UnselectedStar", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property warning() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("warning", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property warning_icon() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("warning_icon", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
