''' <summary>
''' Base of the wizard window configs: sizes are percentages of the form (or of the panel that
''' holds the control), with texts, colours, fonts and the per-page lists that the windows read.
''' The defaults lay a window out as a title bar, a tabs column beside the content and a
''' navigation bar below them.
''' </summary>
Public Class GuideWizardConfig
    Public Property FormName As String = "GuideWizard"
    Public Property WidthPercent As Double = 60
    Public Property HeightPercent As Double = 70
    Public Property TitleText As String = ""
    Public Property NavigateButtonText As String = "NEXT"
    Public Property CancelButtonText As String = "CANCEL"
    Public Property StopNavigationText As String = "FINISH"

    Public Property TitleBarWidth As Double = 100
    Public Property TitleBarHeight As Double = 10
    Public Property TabsPanelWidth As Double = 25
    Public Property ContentPanelWidth As Double = 75
    Public Property ContentPanelHeight As Double = 80
    Public Property TabButtonsWidth As Double = 100
    Public Property TabButtonsHeight As Double = 10
    Public Property CurrentPanelIndicatorWidth As Double = 3
    Public Property CurrentPanelIndicatorHeight As Double = 100
    Public Property NavButtonHeight As Double = 60
    Public Property HorizontalPadding As Double = 6
    Public Property VerticalGap As Double = 3

    Public Property TitleBarColor As Color = Color.FromArgb(35, 47, 62)
    Public Property TitleLabelColor As Color = Color.White
    Public Property TabsPanelColor As Color = Color.FromArgb(237, 246, 247)
    Public Property TabsButtonLabelColor As Color = Color.FromArgb(35, 47, 62)
    Public Property CurrentPanelIndicatorColor As Color = Color.FromArgb(0, 113, 133)
    Public Property NavigateButtonBackColor As Color = Color.FromArgb(0, 113, 133)
    Public Property NavigateButtonForeColor As Color = Color.White
    Public Property CancelButtonForeColor As Color = Color.White
    Public Property PanelTitleColor As Color = Color.FromArgb(35, 47, 62)

    Public Property DefaultFont As Font = New Font("Open Sans", 10, FontStyle.Regular)
    Public Property DefaultBoldFont As Font = New Font("Open Sans", 10, FontStyle.Bold)
    Public Property PanelTitleFont As Font = New Font("Open Sans", 14, FontStyle.Bold)

    ' One entry a page, in page order.
    Public Property ContentTitles As List(Of String) = New List(Of String)
    Public Property ContentImages As List(Of Bitmap) = New List(Of Bitmap)
    Public Property PanelTitles As List(Of String) = New List(Of String)
    Public Property SeparatorImageList As List(Of Bitmap) = New List(Of Bitmap)
    Public Property PanelTextList As List(Of String) = New List(Of String)
    Public Property PanelFooterText As List(Of String) = New List(Of String)
End Class
