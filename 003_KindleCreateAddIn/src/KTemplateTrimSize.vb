Imports System.Text.RegularExpressions
''' <summary>
''' Supported trim sizes are exact strings compared with default string equality. So "6x9" passes,
''' while "6 x 9" or "6.0x9" do not.
''' </summary>
Public Class KTemplateTrimSize

    '    constants for trim  sizes
    Public Shared ReadOnly SIX_CROSS_NINE As String = "6x9"
    Public Shared ReadOnly EIGHTPOINTFIVE_CROSS_ELEVEN As String = "8.5x11"
    Private Shared _mTrimSizeList As List(Of String)

    '    list of the trim sizes of templates
    '    simple list with no name
    Shared Sub New()

        _mTrimSizeList = New List(Of String)
        '   6 x 9
        _mTrimSizeList.Add(SIX_CROSS_NINE)
        '   8.5 x 11 trims size
        _mTrimSizeList.Add(EIGHTPOINTFIVE_CROSS_ELEVEN)
    End Sub

    '    return false if trimSize in null or not found in the list
    '    return true otherwise
    '    
    Public Shared Function isTrimSizeSupported(ByVal trimSize As String) As Boolean
        ' List.Contains accepts Nothing without throwing, so this check only returns False early.
        If IsNothing(trimSize) OrElse
                Not _mTrimSizeList.Contains(trimSize) Then
            Return False
        End If
        Return True
    End Function

    '    API to return trim size from the attached template returned by word file.
    '    it will return null if either attached template is null or not of required format.
    '
    Public Shared Function getTemplateTrimSizeFromAttachedTemplate(ByVal attachedTemplate As String) As String
        attachedTemplate = KindleAddInUtility.getTemplateNameWithoutExtension(attachedTemplate)
        If IsNothing(attachedTemplate) Then
            Return Nothing
        End If
        '
        '    find if the name matches the format and pick the value of page size from 2nd group
        '    ^ and $ characters are also part of regex string to avoid a partial match
        '    ^(KINDLE_TEMPLATE_BASE_NAME)-([1-9]+\.?[1-9]+x[1-9]+\.?[1-9]+)-([0-9]+\.[0-9]+)$ 
        '
        '    1ST GROUP - value of template - see REGEX_TEMPLATE_BASE_NAME_PATTERN
        '    2nd GROUP - trim size
        '    3rd GROUP - version number
        '
        Dim result As String = Nothing
        ' A value returned here is not checked against the supported list; pass it through
        ' isTrimSizeSupported for that. It matches
        ' KindleTemplateHelper.getTrimSizeFromAttachedTemplate.
        Dim match As Match = Regex.Match(attachedTemplate, Common.KINDLE_TEMPLATE_NAME_REGEX)
        If match.Groups.Count >= Common.KINDLE_TEMPLATE_PAGE_SIZE_GROUP_NUMBER Then
            result = match.Groups(Common.KINDLE_TEMPLATE_PAGE_SIZE_GROUP_NUMBER).Value
        End If
        Return result
    End Function
End Class
