''' <summary>
''' One template entry as read from the template info file. The properties are plain fields with no
''' validation, so callers check for Nothing or 0 themselves.
''' </summary>
<Serializable()> Public Class KTemplate
    Private _mTemplateName As String
    Private _mDisplayName As String
    Private _mSeparator As Integer
    Private _mDropCapFont As String
    ''' <summary>
    ''' The unit is picas, and 1 pica is 12 points, so 1.5 means 18 points once converted by the
    ''' setting API.
    ''' </summary>
    Private _mDropCapDistanceFromText As Single
    ''' <summary>
    ''' Keyed by style id. It may be Nothing, which getAssetForStyle checks before any lookup.
    ''' </summary>
    Private _mAssetMap As Dictionary(Of String, String)
    Private _mWizardImage As String
    Private _mWizardImageSelected As String

    '    template name
    Public Property TemplateName() As String
        Get
            Return _mTemplateName
        End Get
        Set
            _mTemplateName = Value
        End Set
    End Property

    '    display name for UI 
    Public Property DisplayName() As String
        Get
            Return _mDisplayName
        End Get
        Set
            _mDisplayName = Value
        End Set
    End Property

    '   stores separator information number for template
    '   number explains pattern of text tags - 1, 2, 3 etc. with specific meaning
    Public Property Separator() As Integer
        Get
            Return _mSeparator
        End Get
        Set
            _mSeparator = Value
        End Set
    End Property

    ' drop cap font for templates where it is applicable in string format
    Public Property DropCapFont() As String
        Get
            Return _mDropCapFont
        End Get
        Set
            _mDropCapFont = Value
        End Set
    End Property

    ' drop cap distance from text for a template where it is applicable. unit is in pica.
    Public Property DropCapDistanceFromText() As Single
        Get
            Return _mDropCapDistanceFromText
        End Get
        Set
            _mDropCapDistanceFromText = Value
        End Set
    End Property

    '    assets map - tag -> asset information present in styleAssets.xml
    Public Property AssetMap() As Dictionary(Of String, String)
        Get
            Return _mAssetMap
        End Get
        Set
            _mAssetMap = Value
        End Set
    End Property

    '    wizard white image
    Public Property WizardImage() As String
        Get
            Return _mWizardImage
        End Get
        Set
            _mWizardImage = Value
        End Set
    End Property

    '    wizard color image
    Public Property WizardImageSelected() As String
        Get
            Return _mWizardImageSelected
        End Get
        Set
            _mWizardImageSelected = Value
        End Set
    End Property

    ''' <summary>
    ''' The parameterless constructor lets an entry be created empty and filled through the setters.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
