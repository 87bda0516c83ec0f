''' <summary>
''' Shows a modal prompt asking the user for feedback. displayWindow runs the inherited hooks in a
''' fixed order: texts, then colors and fonts, sizes, positions, event handlers and parenting, and
''' only then ShowDialog blocks. Sizing must come before positioning because the positions use the
''' widths and heights computed there. Each choice logs a metric and closes the form: Yes sets
''' ShowUserFeedback for the caller to read, Later stores the date of the next prompt, and Do not
''' ask turns the prompt off, the last two through ThisAddIn.appData.
''' </summary>
Public Class RandomFeedbackForm
    Inherits GuideWizard

    ''' <summary>
    ''' The controls exist from construction on; m_titlePanel comes from the base class.
    ''' </summary>
    Friend m_contentPanel As New Panel
    Friend m_titleTextLabel As New Label
    Friend m_contentTextLabel As New Label
    Friend m_doNotAskTextLabel As New LinkLabel
    Friend m_yesButton As New Button
    Friend m_laterButton As New Button

    Private m_randomFeedbackConfig As RandomFeedbackConfig
    ''' <summary>
    ''' Only the Yes button sets this to True; the caller reads it once ShowDialog returns.
    ''' </summary>
    Public Property ShowUserFeedback As Boolean

    Public Sub New(ByVal randomFeedbackConfig As RandomFeedbackConfig)
        MyBase.New(randomFeedbackConfig)
        m_randomFeedbackConfig = randomFeedbackConfig
    End Sub

    ''' <summary>
    ''' Initializes controls for all UI elements in feedback window
    ''' </summary>
    Public Overrides Sub initializeControls()
        m_titleTextLabel.Text = m_randomFeedbackConfig.TitleText
        m_contentTextLabel.Text = m_randomFeedbackConfig.ContentText
        m_yesButton.Text = m_randomFeedbackConfig.YesButtonText
        m_laterButton.Text = m_randomFeedbackConfig.LaterButtonText
        m_doNotAskTextLabel.Text = m_randomFeedbackConfig.DoNotAskText
    End Sub

    Public Overrides Sub addProperties()
        m_titlePanel.BackColor = m_randomFeedbackConfig.TitleBarColor
        ' The content panel uses the title label color, so the body background matches the title
        ' text color; the Later button copies this background further down.
        m_contentPanel.BackColor = m_randomFeedbackConfig.TitleLabelColor
        m_titleTextLabel.ForeColor = m_randomFeedbackConfig.TitleLabelColor
        m_titleTextLabel.Font = m_randomFeedbackConfig.DefaultBoldFont
        m_contentTextLabel.ForeColor = m_randomFeedbackConfig.PanelTitleColor
        m_contentTextLabel.Font = m_randomFeedbackConfig.DefaultFont
        m_doNotAskTextLabel.Font = m_randomFeedbackConfig.DefaultFont

        m_yesButton.Font = m_randomFeedbackConfig.DefaultFont
        m_yesButton.ForeColor = m_randomFeedbackConfig.NavigateButtonForeColor
        m_yesButton.BackColor = m_randomFeedbackConfig.NavigateButtonBackColor
        m_yesButton.FlatStyle = FlatStyle.Flat
        m_yesButton.FlatAppearance.BorderColor = m_randomFeedbackConfig.NavigateButtonBackColor
        m_yesButton.TextAlign = ContentAlignment.MiddleCenter

        ' Later copies Yes's font, flat style and alignment, so these lines must stay after the
        ' Yes settings.
        m_laterButton.Font = m_yesButton.Font
        m_laterButton.ForeColor = m_randomFeedbackConfig.CancelButtonForeColor
        m_laterButton.BackColor = m_contentPanel.BackColor
        m_laterButton.FlatStyle = m_yesButton.FlatStyle
        m_laterButton.TextAlign = m_yesButton.TextAlign
    End Sub

    Public Overrides Sub resizeControls()
        ' Both gaps are derived from the content panel's current size, so they scale with the
        ' window.
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_randomFeedbackConfig.VerticalGap,
                                                                       m_contentPanel.Height)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_randomFeedbackConfig.
                                                                             HorizontalPadding,
                                                                             m_contentPanel.Width)

        m_titleTextLabel.Width = FormControlUtility.getWidthFromString(m_titleTextLabel)
        ' Capping the width while the height stays 0, which means no limit, makes AutoSize wrap
        ' the text and grow it downward instead of widening the label.
        m_titleTextLabel.MaximumSize = New Size(m_titleTextLabel.Width, 0)
        m_titleTextLabel.AutoSize = True
        ' The title panel takes the larger of title width plus padding and form width, and the
        ' form widens to match; for example, a 500 px title with 20 px padding on a 400 px form
        ' gives a 520 px panel and a 520 px form.
        m_titlePanel.Width = Math.Max(m_titleTextLabel.Width + horizontalPadding, Me.Width)
        If m_titlePanel.Width > Me.Width Then
            Me.Width = m_titlePanel.Width
        End If

        ' The content panel spans the same width as the title panel, so both fill the form.
        m_contentPanel.Width = m_titlePanel.Width

        m_contentTextLabel.Width = CInt(m_contentPanel.Width - horizontalPadding)
        m_contentTextLabel.MaximumSize = New Size(m_contentTextLabel.Width, 0)
        m_contentTextLabel.AutoSize = True
        m_contentTextLabel.TextAlign = ContentAlignment.MiddleCenter

        m_titlePanel.Height = CInt(FormControlUtility.getLabelHeight(m_titleTextLabel, m_titlePanel) + (horizontalPadding * 2))
        ' This height is provisional; positionControls recomputes Me.Height from where the link
        ' ends up.
        m_contentPanel.Height = Me.Height - m_titlePanel.Height

        ' Button width is the text width plus one padding on each side; height is the text height
        ' plus one vertical gap.
        m_laterButton.Width = CInt(FormControlUtility.getWidthFromString(m_laterButton) + (horizontalPadding * 2))
        m_yesButton.Width = CInt(FormControlUtility.getWidthFromString(m_yesButton) + (horizontalPadding * 2))
        m_laterButton.Height = CInt(FormControlUtility.getHeightFromString(m_laterButton) + verticalGap)
        m_yesButton.Height = CInt(FormControlUtility.getHeightFromString(m_yesButton) + verticalGap)

        m_doNotAskTextLabel.Width = FormControlUtility.getWidthFromString(m_doNotAskTextLabel)
        m_doNotAskTextLabel.MaximumSize = New Size(m_doNotAskTextLabel.Width, 0)
        m_doNotAskTextLabel.AutoSize = True
    End Sub

    Public Overrides Sub positionControls()
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_randomFeedbackConfig.VerticalGap,
                                                                       m_contentPanel.Height)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_randomFeedbackConfig.
                                                                             HorizontalPadding,
                                                                             m_contentPanel.Width)

        'Title
        FormControlUtility.verticalCenterAlign(m_titleTextLabel, m_titlePanel)

        FormControlUtility.positionControlDown(m_contentPanel, m_titlePanel)
        ' Top is relative to the content panel, the label's parent once
        ' connectParentAndChildControls has run.
        m_contentTextLabel.Top = CInt(verticalGap)
        FormControlUtility.positionControlDownLabelWithGap(m_laterButton, m_contentTextLabel,
                                                           m_contentPanel, verticalGap)
        ' Two paddings are reserved, one for the gap before Yes and one for the right margin; with
        ' a 520 px panel, 20 px padding, 120 px Later and 80 px Yes, Later starts at 280 and Yes
        ' ends at 500.
        m_laterButton.Left = CInt(m_contentPanel.Width - ((horizontalPadding * 2) + m_laterButton.Width +
                                                          m_yesButton.Width))
        FormControlUtility.positionControlRightWithGap(m_yesButton, m_laterButton, horizontalPadding)
        FormControlUtility.positionControlDownWithGap(m_doNotAskTextLabel, m_yesButton, verticalGap, Nothing)
        ' Right-aligns the link, leaving one padding before the panel edge.
        m_doNotAskTextLabel.Left = CInt(m_contentPanel.Width - horizontalPadding - m_doNotAskTextLabel.Width)
        ' The link's Top is inside the content panel, so the panel's own Top is added; the form is
        ' sized to end two gaps below the link.
        Me.Height = CInt(m_contentPanel.Top + m_doNotAskTextLabel.Top + FormControlUtility.getControlHeight(m_doNotAskTextLabel,
                                                                                                            m_contentPanel) +
                         (verticalGap * 2))
    End Sub

    Public Overrides Sub connectParentAndChildControls()
        m_titlePanel.Controls.Add(m_titleTextLabel)
        m_contentPanel.Controls.Add(m_contentTextLabel)
        m_contentPanel.Controls.Add(m_yesButton)
        m_contentPanel.Controls.Add(m_laterButton)
        m_contentPanel.Controls.Add(m_doNotAskTextLabel)
        ' Panels are added to the form after their children are attached.
        Me.Controls.Add(m_titlePanel)
        Me.Controls.Add(m_contentPanel)
    End Sub

    Public Overrides Sub registerEventHandlers()
        ' These handlers take no parameters; VB's relaxed delegate conversion lets a parameterless
        ' Sub handle the Click and LinkClicked events.
        AddHandler m_yesButton.Click, AddressOf enableUserFeedback
        AddHandler m_laterButton.Click, AddressOf remindFeedbackLater
        AddHandler m_doNotAskTextLabel.LinkClicked, AddressOf disableFeedback
    End Sub

    Public Overrides Sub displayWindow()
        initializeControls()
        addProperties()
        resizeControls()
        positionControls()
        registerEventHandlers()
        connectParentAndChildControls()
        ' ShowDialog blocks until one of the three handlers closes the form.
        Me.ShowDialog()
    End Sub

    Private Sub enableUserFeedback()
        ShowUserFeedback = True
        MetricManager.logMetric(New Metric("Random-Feedback-Yes", "", ""))
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub remindFeedbackLater()
        ' The prompt is put off by FEEDBACK_POP_UP_DURATION_DAYS from now, and the date is written
        ' out with the rest of the app data.
        ThisAddIn.appData.NextFeedbackPopup = Now.AddDays(Common.FEEDBACK_POP_UP_DURATION_DAYS)
        ThisAddIn.appData.persistAppData()
        MetricManager.logMetric(New Metric("Random-Feedback-Later", "", ""))
        Me.Dispose()
        Me.Close()
    End Sub

    Private Sub disableFeedback()
        ' ShowUserFeedback stays False on this path, so the caller shows no feedback form.
        ThisAddIn.appData.FeedbackEnabled = False
        ThisAddIn.appData.persistAppData()
        MetricManager.logMetric(New Metric("Random-Feedback-DoNotAsk", "", ""))
        Me.Dispose()
        Me.Close()
    End Sub
End Class
