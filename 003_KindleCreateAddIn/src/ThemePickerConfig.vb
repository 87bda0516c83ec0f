''' <summary>
''' Configures the book theme dialog. The constructor picks as default the KTemplateObjList index
''' whose TemplateName equals the given name; with no match, DefaultThemeIndex keeps its inherited
''' value.
''' </summary>
Public Class ThemePickerConfig
    Inherits GetStartedConfig

    Public Sub New(ByVal currentTemplate As String)
        WidthPercent = 45
        HeightPercent = 70
        NavigateButtonText = "APPLY"
        TitleText = "BOOK THEME"
        FormName = "ThemePicker"
        For i As Integer = 0 To KTemplateObjList.Count - 1 Step 1
            If currentTemplate.Equals(KTemplateObjList(i).TemplateName) Then
                DefaultThemeIndex = i
                Exit For
            End If
        Next
    End Sub
End Class
