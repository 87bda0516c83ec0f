''' <summary>
''' Holds the sizes and wording of the feedback prompt window; RandomFeedbackForm copies these
''' strings onto its title, body, two buttons and link, while colors and fonts come from the
''' inherited config.
''' </summary>
Public Class RandomFeedbackConfig
    Inherits GuideWizardConfig

    Public Property ContentText As String
    Public Property YesButtonText As String
    Public Property LaterButtonText As String
    Public Property DoNotAskText As String

    Public Sub New()
        WidthPercent = 40
        HeightPercent = 25
        TitleBarHeight = 15
        VerticalGap = 4

        TitleText = "WOULD YOU LIKE TO PROVIDE FEEDBACK ON KINDLE CREATE ADD-IN?"
        ContentText = "Your feedback helps us improve our products."
        YesButtonText = "YES"
        LaterButtonText = "MAY BE LATER"
        DoNotAskText = "Do not ask again"

    End Sub
End Class
