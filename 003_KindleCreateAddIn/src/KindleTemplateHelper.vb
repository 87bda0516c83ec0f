Imports System.Dynamic
Imports System.Text.RegularExpressions
Imports System.IO

''' <summary>
''' Lookups are keyed by the exact TemplateName with the default case-sensitive comparer. Every
''' getter returns Nothing, 0 or False for an unknown name, so callers cannot tell an unloaded map
''' from an unsupported template.
''' </summary>
Public Class KindleTemplateHelper
    '
    '    map for the caching the template info
    '    defaults to empty map
    '
    Public Shared _mTemplateMap As Dictionary(Of String, KTemplate) = New Dictionary(Of String, KTemplate)()

    '
    '    static constructor to be called automatically before first access on calling thread
    '    the template information is loaded from template-info.json file and cached here
    '    use readAllText instead of readAllLines as whole string is required for the jsonDeserializer
    '    parse json string into KindleTemplate objects and populate template info map
    '
    Shared Sub New()
        ' Any failure lands in the Catch: a missing file, bad JSON, or a duplicate TemplateName,
        ' since Add throws on a repeated key. Templates added before the failure stay in the map,
        ' so it may be partial rather than empty.
        Try
            Dim contents As String = System.IO.File.ReadAllText(System.IO.Path.Combine(KindleAddInUtility.getProgramFolder(), Common.TEMPLATE_INFO_JSON))

            ' If the parser returns Nothing, the For Each below throws and the map stays empty.
            Dim templates As List(Of KTemplate) = JsonParser.getObjectFromJsonString(Of List(Of KTemplate))(contents)

            For Each template As KTemplate In templates
                _mTemplateMap.Add(template.TemplateName, template)
            Next

        Catch ex As Exception
            MsgBox(Common.TEMPLATE_PROPERTIES_NOT_LOADED)
            ' This goes through the Metric overload with an empty book id, so it reaches the
            ' metrics store but not the error log.
            MetricManager.logMetric(New Metric("ERROR", ex.Message, ""))
            ' Do nothing to un-initialized map in case of an error
        End Try

    End Sub

    '
    '    return list of all supported Kindle Templates.
    '    return a list of template in order of insertion in the map.
    '    it is important to maintain order of array, hence put the list of templates in helper class as wrong order will show in word control.
    '
    Public Shared Function getTemplatesList() As List(Of KTemplate)

        ' create a list of templates
        Return _mTemplateMap.Values.ToList()

    End Function

    '
    '    returns the KindleTemplate object for a given one.
    '    accepts template name as parameter and returns null if parameter is null or template information is not found
    '    NOTE: This returns the object which will be mutated by the caller.
    '          Hence the caller MUST NOT MUTATE THE OBJECT RECEIVED FROM THE MAP.
    '
    Public Shared Function getKindleTemplate(ByVal templateName As String) As KTemplate
        ' The Nothing check must come before ContainsKey, which throws ArgumentNullException on a
        ' Nothing key.
        If IsNothing(templateName) OrElse
            Not _mTemplateMap.ContainsKey(templateName) Then
            Return Nothing
        End If
        Return _mTemplateMap(templateName)
    End Function

    '
    '    return asset for the given tag for a given template
    '    return null if either of inputs is null or asset/style id is not found
    '    it does not check or validate the asset type/category of asset
    '    this API can be used to get the assets for different kind of tags
    '
    Public Shared Function getAssetForStyle(ByVal styleId As String, ByVal templateName As String) As String
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        ' Order matters here. styleId is checked before ContainsKey for the same reason, and
        ' AssetMap can be Nothing for a template entry without assets.
        If Not IsNothing(kTemplate) AndAlso
                Not IsNothing(styleId) AndAlso
                Not IsNothing(kTemplate.AssetMap) AndAlso
                kTemplate.AssetMap.ContainsKey(styleId) Then
            Return kTemplate.AssetMap(styleId)
        End If
        Return Nothing
    End Function

    '
    '  return separator number
    '  return 0 in case template is not found
    '
    Public Shared Function getSeparatorNumber(ByVal templateName As String) As Integer
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        ' A template whose Separator is 0 also yields 0, so 0 alone does not mean the template is
        ' missing.
        If IsNothing(kTemplate) Then
            Return 0
        End If
        Return kTemplate.Separator
    End Function

    ' 
    '      returns the font to be used for drop cap for a given template
    '      return null in case template or property is not found
    '      This is applicable only for certain number of templates only
    '  
    Public Shared Function getDropCapFont(ByVal templateName As String) As String
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        If IsNothing(kTemplate) Then
            Return Nothing
        End If
        Return kTemplate.DropCapFont
    End Function

    ' 
    '      returns the distance from the text for drop cap for a given template
    '      return 0 in case template or property is not found
    '      Unit is picas and will be converted internally by specific API to set it.
    ' 
    Public Shared Function getDropCapDistanceFromText(ByVal templateName As String) As Single
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        ' Same ambiguity as the separator: a stored distance of 0 is indistinguishable from a
        ' missing template.
        If IsNothing(kTemplate) Then
            Return 0.0F
        End If
        Return kTemplate.DropCapDistanceFromText
    End Function

    ' 
    '      returns the theme name to be used to set the document theme
    '      it returns the display name of the template after removing any trim size
    '      pass theme name along with trim size to applyDocumentTheme() API to actually set the theme.
    '      returns null if template not supported
    ' 
    Public Shared Function getThemeName(ByVal templateName As String) As String
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        If IsNothing(kTemplate) Then
            Return Nothing
        End If
        Return kTemplate.DisplayName
    End Function

    '
    '    returns if the template name maps to a Kindle template or not
    '    invokes getKindleTemplate API and returns false if not found or null input
    '
    Public Shared Function isKindleTemplate(ByVal templateName As String) As Boolean
        Dim kTemplate As KTemplate = getKindleTemplate(templateName)
        If IsNothing(kTemplate) Then
            Return False
        End If
        Return True
    End Function

    '
    '    API to return template from the attached template returned by word file.
    '    it will return null if either attached template is null or not of required format. 
    '
    Public Shared Function getTemplateNameFromAttachedTemplate(ByVal attachedTemplate As String) As String
        ' The extension is stripped first. A Nothing input or result returns Nothing before
        ' Regex.Match, which throws on a Nothing input.
        attachedTemplate = KindleAddInUtility.getTemplateNameWithoutExtension(attachedTemplate)
        If IsNothing(attachedTemplate) Then
            Return Nothing
        End If
        '
        '   find if the name matches the format and pick the value of template from 1st group
        '   ^ and $ characters are also part of regex string to avoid a partial match 
        '   ^(KINDLE_TEMPLATE_BASE_NAME)-([1-9]+\.?[1-9]+x[1-9]+\.?[1-9]+)-([0-9]+\.[0-9]+)$
        '
        '   1ST GROUP - value of template - see REGEX_TEMPLATE_BASE_NAME_PATTERN
        '   2nd GROUP - trim size
        '   3rd GROUP - version number
        '
        Dim result As String = Nothing
        Dim match As Match = Regex.Match(attachedTemplate, Common.KINDLE_TEMPLATE_NAME_REGEX)
        ' The count check only guards the group index. result stays Nothing when the match exposes
        ' fewer groups than the configured group number.
        If match.Groups.Count >= Common.KINDLE_TEMPLATE_BASE_NAME_GROUP_NUMBER Then
            result = match.Groups(Common.KINDLE_TEMPLATE_BASE_NAME_GROUP_NUMBER).Value
        End If
        Return result

    End Function

    '
    '    API to return trim size from the attached template returned by word file.
    '    it will return null if either attached template is null or not of required format. 
    '
    Public Shared Function getTrimSizeFromAttachedTemplate(ByVal attachedTemplate As String) As String
        attachedTemplate = KindleAddInUtility.getTemplateNameWithoutExtension(attachedTemplate)
        If IsNothing(attachedTemplate) Then
            Return Nothing
        End If
        '
        '   find if the name matches the format and pick the value of page size from 2nd group
        '   ^ and $ characters are also part of regex string to avoid a partial match 
        '   ^(KINDLE_TEMPLATE_BASE_NAME)-([1-9]+\.?[1-9]+x[1-9]+\.?[1-9]+)-([0-9]+\.[0-9]+)$ 
        '
        '   1ST GROUP - value of template - see REGEX_TEMPLATE_BASE_NAME_PATTERN
        '   2nd GROUP - trim size
        '   3rd GROUP - version number
        '
        Dim result As String = Nothing
        Dim match As Match = Regex.Match(attachedTemplate, Common.KINDLE_TEMPLATE_NAME_REGEX)
        ' This uses the same regex and group as
        ' KTemplateTrimSize.getTemplateTrimSizeFromAttachedTemplate, so both must change together
        ' to keep returning the same trim size.
        If match.Groups.Count >= Common.KINDLE_TEMPLATE_PAGE_SIZE_GROUP_NUMBER Then
            result = match.Groups(Common.KINDLE_TEMPLATE_PAGE_SIZE_GROUP_NUMBER).Value
        End If
        Return result

    End Function

End Class
