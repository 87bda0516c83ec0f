''' <summary>
''' Implements OOBE window UI
''' </summary>
Public Class ShowOOBEWindow
    Inherits GuideWizard

    Private m_OOBEConfig As OOBEConfig

    Public Sub New(ByVal OOBEConfigObj As OOBEConfig)
        MyBase.New(OOBEConfigObj)
        m_OOBEConfig = OOBEConfigObj
    End Sub

    ''' <summary>
    ''' Initializes controls for all UI elements in OOBE window
    ''' </summary>
    Public Overrides Sub initializeControls()
        MyBase.initializeControls()

        m_titleLabel.Text = m_OOBEConfig.TitleText
        m_navigateBtn.Text = m_OOBEConfig.NavigateButtonText
        m_cancelNavigationBtn.Text = m_OOBEConfig.CancelButtonText

        'Adds tabs for each title in left
        For Each guideTitle As String In m_OOBEConfig.ContentTitles
            Dim UIControl As New Button
            UIControl.Text = guideTitle
            m_tabButtons.Add(UIControl)
        Next

        'Adds details panels
        For i As Integer = 0 To m_tabButtons.Count - 1
            Dim UIControl As New Panel
            m_contentChildren.Add(UIControl)
        Next

        'Adds panel title labels in details panel
        For Each guideTitle As String In m_OOBEConfig.PanelTitles
            Dim UIControl As New Label
            UIControl.Text = guideTitle
            m_panelTitleLabels.Add(UIControl)
        Next

        'Adds separator line between panel title and text
        For Each ImageItem As Bitmap In m_OOBEConfig.SeparatorImageList
            Dim UIControl As New PictureBox
            UIControl.BackgroundImage = ImageItem
            ' Stretch scales the bitmap to whatever size the PictureBox is given later in layout.
            UIControl.BackgroundImageLayout = ImageLayout.Stretch
            m_separatorImageList.Add(UIControl)
        Next

        'Add text for panel beside the separator
        For Each overview As String In m_OOBEConfig.PanelTextList
            Dim UIControl As New Label
            UIControl.Text = overview
            m_panelTextLabels.Add(UIControl)
        Next

        ' No list lengths are compared here. Each collection gets exactly as many controls as its
        ' config list has entries.
        For Each ImageItem As Bitmap In m_OOBEConfig.ContentImages
            Dim UIControl As New PictureBox
            UIControl.BackgroundImage = ImageItem
            UIControl.BackgroundImageLayout = ImageLayout.Stretch
            m_panelImages.Add(UIControl)
        Next

        'Add additional text at the bottom of the details panel
        For Each overview As String In m_OOBEConfig.PanelFooterText
            Dim UIControl As New Label
            UIControl.Text = overview
            m_panelFooterLabels.Add(UIControl)
        Next
    End Sub
End Class
