''' <summary>
''' Reuses the Get Started window but shows only its trim size panel. After the base parents all
''' controls, the tab strip and content panel are taken off the form and the trim options panel sits
''' right under the title bar. The panel's title, separator and text are laid out top-down, then
''' positionTrimSizePanel places the size images below the text. On load, the configured default
''' size is highlighted and the arrow keys step through the sizes. Apply returns DialogResult OK and
''' anything else Cancel, each logged as a metric.
''' </summary>
Public Class TrimSizeWindow
    Inherits GetStartedWindow

    Private m_trimSizeConfig As TrimSizeConfig

    Public Sub New(ByVal trimSizeConfig As TrimSizeConfig)
        MyBase.New(trimSizeConfig)
        m_trimSizeConfig = trimSizeConfig
    End Sub

    Public Overrides Sub addProperties()
        MyBase.addProperties()
        m_trimOptionsPanel.BackColor = m_parentContentPanel.BackColor
    End Sub

    Public Overrides Sub positionControls()
        MyBase.positionControls()
        ' Both gaps are derived from this width, so it is set before they are computed; the
        ' vertical gap also uses the width.
        m_trimOptionsPanel.Width = Me.Width
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_trimSizeConfig.VerticalGap,
                                                                      m_trimOptionsPanel.Width)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_trimSizeConfig.HorizontalPadding,
                                                                           m_trimOptionsPanel.Width)
        ' TrimOptionsPanelIndex selects matching entries from the base's parallel title, separator
        ' and text lists.
        Dim trimSizeTitle As Label = m_panelTitleLabels(m_trimSizeConfig.TrimOptionsPanelIndex)
        Dim trimSizeSeparator As PictureBox = m_separatorImageList(m_trimSizeConfig.TrimOptionsPanelIndex)
        Dim trimSizeText As Label = m_panelTextLabels(m_trimSizeConfig.TrimOptionsPanelIndex)

        'Trim Size Panel title
        trimSizeTitle.Top = CInt(verticalGap * 2)
        FormControlUtility.horizontalCenterAlign(trimSizeTitle, m_trimOptionsPanel)

        'trimSize separator position
        FormControlUtility.positionControlDownLabelWithGap(trimSizeSeparator, trimSizeTitle, m_trimOptionsPanel, verticalGap)
        FormControlUtility.horizontalCenterAlign(trimSizeSeparator, m_trimOptionsPanel)

        ' Capping the width with no height limit makes the text wrap inside the panel, leaving one
        ' padding.
        trimSizeText.MaximumSize = New Size(CInt(m_trimOptionsPanel.Width - horizontalPadding), 0)
        trimSizeText.Width = CInt(m_trimOptionsPanel.Width - horizontalPadding)
        FormControlUtility.positionControlDownWithGap(trimSizeText, trimSizeSeparator, verticalGap, Nothing)
        FormControlUtility.horizontalCenterAlign(trimSizeText, m_trimOptionsPanel)

        ' The size images go below the text, which must already be positioned.
        positionTrimSizePanel(trimSizeText, verticalGap, horizontalPadding)

        FormControlUtility.positionControlDown(m_trimOptionsPanel, m_titlePanel)
    End Sub

    Public Overrides Sub connectParentAndChildControls()
        MyBase.connectParentAndChildControls()
        ' The base's tab strip and content panel are taken off the form so that only the trim
        ' options panel shows under the title.
        Me.Controls.Remove(m_tabsPanel)
        Me.Controls.Remove(m_parentContentPanel)
        Me.Controls.Add(m_trimOptionsPanel)
    End Sub

    Public Overrides Sub onFormLoad(sender As Object, e As EventArgs)
        MyBase.onFormLoad(sender, e)
        ' The highlight runs after the base load so the saved trim size is shown selected when the
        ' dialog opens.
        highlightTrimSize(m_trimSizeImageList(m_trimSizeConfig.DefaultTrimSizeIndex), EventArgs.Empty)
        ' Set after the base load so that APPLY is the button text left showing.
        m_navigateBtn.Text = m_trimSizeConfig.NavigateButtonText
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Right
                ' Stops at the ends: with six sizes and index 5, 5 + 1 < 6 fails and Right does
                ' nothing; Left at index 0 is ignored the same way.
                If (m_selectedTrimSizeIndex + 1 < m_trimSizeImageList.Count) Then
                    highlightTrimSize(m_trimSizeImageList(m_selectedTrimSizeIndex + 1), EventArgs.Empty)
                End If
            Case Keys.Left
                If (m_selectedTrimSizeIndex - 1 >= 0) Then
                    highlightTrimSize(m_trimSizeImageList(m_selectedTrimSizeIndex - 1), EventArgs.Empty)
                End If
        End Select
        ' The base still gets every key, so the arrows are not consumed here.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Public Overrides Sub navigationHandler(sender As Object, e As EventArgs)
        If sender.Equals(m_navigateBtn) Then
            Me.DialogResult = DialogResult.OK
            ' Apply logs FormName plus "-viewed"; the cancel path logs "-cancelled".
            MetricManager.logMetric(New Metric(m_FormProperties.FormName + "-viewed", "", ""))
        Else
            MetricManager.logMetric(New Metric(m_FormProperties.FormName + "-cancelled", "", ""))
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Dispose()
        Me.Close()
    End Sub
End Class
