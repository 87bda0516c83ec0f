''' <summary>
''' Configures the trim size dialog. The constructor picks as default the TrimSizeOptions index
''' equal to the given size; with no match, DefaultTrimSizeIndex keeps its inherited value.
''' </summary>
Public Class TrimSizeConfig
    Inherits GetStartedConfig

    Public Sub New(ByVal currentTrimSize As String)
        WidthPercent = 45
        HeightPercent = 70
        NavigateButtonText = "APPLY"
        TitleText = "TRIM SIZE OPTIONS"
        FormName = "TrimSizeWindow"
        For i As Integer = 0 To TrimSizeOptions.Count - 1 Step 1
            If currentTrimSize.Equals(TrimSizeOptions.Item(i)) Then
                DefaultTrimSizeIndex = i
                Exit For
            End If
        Next
    End Sub

End Class
