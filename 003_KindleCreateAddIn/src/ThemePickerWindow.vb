''' <summary>
''' Reuses the Get Started window but shows only its theme panel. The base builds every control,
''' then this class takes the tab strip and content panel off the form and puts the themes panel
''' right under the title bar. The panel's title, separator and text are laid out top-down before
''' positionThemesPanel places the theme images below the text. On load, the configured default
''' theme is highlighted, and the Left and Right keys move the highlight along the image list. Apply
''' sets DialogResult to OK and any other button sets Cancel, each logged as a metric before the
''' form closes.
''' </summary>
Public Class ThemePickerWindow
    Inherits GetStartedWindow

    Private m_themePickerConfig As ThemePickerConfig

    Public Sub New(ByVal themePickerConfig As ThemePickerConfig)
        MyBase.New(themePickerConfig)
        m_themePickerConfig = themePickerConfig
    End Sub

    Public Overrides Sub addProperties()
        MyBase.addProperties()
        m_themesPanel.BackColor = m_parentContentPanel.BackColor
    End Sub

    Public Overrides Sub positionControls()
        MyBase.positionControls()
        ' The gaps below are derived from this width, so it must be set first; even the vertical
        ' gap uses the width, not the height.
        m_themesPanel.Width = Me.Width
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_themePickerConfig.VerticalGap,
                                                                      m_themesPanel.Width)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_themePickerConfig.HorizontalPadding,
                                                                            m_themesPanel.Width)
        ' One ThemesPanelIndex picks the title, separator and text out of the base's parallel
        ' lists.
        Dim themesTitle As Label = m_panelTitleLabels(m_themePickerConfig.ThemesPanelIndex)
        Dim themesSeparator As PictureBox = m_separatorImageList(m_themePickerConfig.ThemesPanelIndex)
        Dim themesText As Label = m_panelTextLabels(m_themePickerConfig.ThemesPanelIndex)

        'Themes panel title
        themesTitle.Top = CInt(verticalGap * 2)
        FormControlUtility.horizontalCenterAlign(themesTitle, m_themesPanel)

        'theme separator position
        FormControlUtility.positionControlDownLabelWithGap(themesSeparator, themesTitle, m_themesPanel, verticalGap)
        FormControlUtility.horizontalCenterAlign(themesSeparator, m_themesPanel)

        ' The text wraps at the panel width minus one padding.
        themesText.MaximumSize = New Size(CInt(m_themesPanel.Width - horizontalPadding), 0)
        themesText.Width = CInt(m_themesPanel.Width - horizontalPadding)
        FormControlUtility.positionControlDownWithGap(themesText, themesSeparator, verticalGap, Nothing)
        FormControlUtility.horizontalCenterAlign(themesText, m_themesPanel)

        ' The themes are placed below the text label, so the text has to be positioned first.
        positionThemesPanel(themesText, verticalGap, horizontalPadding)

        FormControlUtility.positionControlDown(m_themesPanel, m_titlePanel)
    End Sub

    Public Overrides Sub connectParentAndChildControls()
        MyBase.connectParentAndChildControls()
        ' The base has already parented everything; only these two panels are taken off the form,
        ' and the themes panel takes their place.
        Me.Controls.Remove(m_tabsPanel)
        Me.Controls.Remove(m_parentContentPanel)

        Me.Controls.Add(m_themesPanel)
    End Sub

    Public Overrides Sub onFormLoad(sender As Object, e As EventArgs)
        MyBase.onFormLoad(sender, e)
        ' The highlight runs after the base load, with the default theme's image passed as the
        ' sender.
        highlightThemeImage(m_themesImageList(m_themePickerConfig.DefaultThemeIndex), EventArgs.Empty)
        ' Set after MyBase.onFormLoad so that APPLY is the text left showing.
        m_navigateBtn.Text = m_themePickerConfig.NavigateButtonText
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Right
                ' Bounds check: with four images and index 3, 3 + 1 < 4 fails, so Right at the
                ' last theme does nothing.
                If (m_selectedThemeIndex + 1 < m_themesImageList.Count) Then
                    highlightThemeImage(m_themesImageList(m_selectedThemeIndex + 1), EventArgs.Empty)
                End If
            Case Keys.Left
                If (m_selectedThemeIndex - 1 >= 0) Then
                    highlightThemeImage(m_themesImageList(m_selectedThemeIndex - 1), EventArgs.Empty)
                End If
        End Select
        ' The key is still passed to the base, so arrow handling does not consume it.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Public Overrides Sub navigationHandler(sender As Object, e As EventArgs)
        If sender.Equals(m_navigateBtn) Then
            Me.DialogResult = DialogResult.OK
            ' Apply is logged as FormName plus "-viewed"; any other sender is logged as
            ' "-cancelled".
            MetricManager.logMetric(New Metric(m_FormProperties.FormName + "-viewed", "", ""))
        Else
            MetricManager.logMetric(New Metric(m_FormProperties.FormName + "-cancelled", "", ""))
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Dispose()
        Me.Close()
    End Sub
End Class
