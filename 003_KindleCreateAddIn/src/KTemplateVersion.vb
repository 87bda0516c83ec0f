Imports System.Text.RegularExpressions
''' <summary>
''' Version support is an exact string match, so "1.0" passes but "1.00" or "1" do not. Adding a
''' version means adding its string in Shared Sub New.
''' </summary>
Public Class KTemplateVersion

    ' template version
    Public Shared ReadOnly TEMPLATE_VERSION As String = "1.0"
    Private Shared _mTemplateVersionList As List(Of String)

    '
    '    list of the versions of templates
    '    simple list with no value and just a version check
    '
    Shared Sub New()
        _mTemplateVersionList = New List(Of String)
        _mTemplateVersionList.Add(TEMPLATE_VERSION)
    End Sub

    '
    '    return false if template version is null or not found in the list
    '    return true otherwise
    '    
    Public Shared Function isTemplateVersionSupported(ByVal version As String) As Boolean
        ' Nothing is rejected here before the list lookup.
        If IsNothing(version) OrElse
                Not _mTemplateVersionList.Contains(version) Then
            Return False
        End If
        Return True
    End Function
    '
    '    API to return template version from the attached template returned by word file.
    '    it will return null if either attached template is null or not of required format.
    '
    Public Shared Function getTemplateVersionFromAttachedTemplate(ByVal attachedTemplate As String) As String
        ' A Nothing input returns Nothing before Regex.Match, which throws on Nothing.
        attachedTemplate = KindleAddInUtility.getTemplateNameWithoutExtension(attachedTemplate)
        If IsNothing(attachedTemplate) Then
            Return Nothing
        End If
        '
        '   find if the name matches the format and pick the value of version from 3rd group
        '   ^ and $ characters are also part of regex string to avoid a partial match 
        '   ^(KINDLE_TEMPLATE_BASE_NAME)-([1-9]+\.?[1-9]+x[1-9]+\.?[1-9]+)-([0-9]+\.[0-9]+)$ 
        '
        '   1ST GROUP - value of template - see REGEX_TEMPLATE_BASE_NAME_PATTERN
        '   2nd GROUP - trim size
        '   3rd GROUP - version number
        '
        Dim result As String = Nothing
        Dim match As Match = Regex.Match(attachedTemplate, Common.KINDLE_TEMPLATE_NAME_REGEX)
        ' result stays Nothing when the match exposes fewer groups than the version group number.
        If match.Groups.Count >= Common.KINDLE_TEMPLATE_VERSION_GROUP_NUMBER Then
            result = match.Groups(Common.KINDLE_TEMPLATE_VERSION_GROUP_NUMBER).Value
        End If
        Return result
    End Function
End Class
