' Shows a modal feedback dialog with a star rating, a comment box, a conditions link and a contact
' link. displayWindow runs the base wizard steps in a fixed order: texts and star boxes are
' created, styled, sized, positioned, wired to handlers and attached to the panels before
' ShowDialog. The current rating lives in FHandler.Ratings; star clicks change it, and
' highlightRatings repaints the stars from it and enables Submit only when it is nonzero. Submit
' and the contact link both queue the feedback file and switch feedback off in the app data.
' Cancel drops FHandler instead, and every exit disposes the form.
Partial Public Class UserFeedbackWindow
    Inherits GuideWizard

    ''' <summary>
    ''' Captured by the constructor; every layout, style and text value below is read from it.
    ''' </summary>
    Dim m_userFeedbackConfig As UserFeedbackConfig
    ''' <summary>
    ''' Carries Ratings and Comments between the controls and the upload step. cancelFeedback sets
    ''' it to Nothing.
    ''' </summary>
    Private m_fHandler As FeedbackHandler = New FeedbackHandler
    Public Property FHandler() As FeedbackHandler
        Get
            Return m_fHandler
        End Get
        Set(value As FeedbackHandler)
            m_fHandler = value
        End Set
    End Property

    Public Sub New(ByVal userFeedbackConfig As UserFeedbackConfig)
        MyBase.New(userFeedbackConfig)
        m_userFeedbackConfig = userFeedbackConfig
    End Sub

    Public Overrides Sub initializeControls()
        m_titleTextLabel.Text = m_userFeedbackConfig.TitleText
        m_ratingsQuestionLabel.Text = m_userFeedbackConfig.RatingQuestion
        m_commentsHeaderLabel.Text = m_userFeedbackConfig.CommentsHeader
        m_conditionsLinkLabel.Text = m_userFeedbackConfig.ConditionsText
        m_contactLinkLabel.Text = m_userFeedbackConfig.FeedbackMail
        m_submitButton.Text = m_userFeedbackConfig.SubmitBtnText
        m_cancelButton.Text = m_userFeedbackConfig.CancelButtonText

        ' List order is rating order: the box at index i stands for a rating of i + 1. All boxes
        ' start unselected until onFormLoad repaints them.
        Dim index As Integer = 0
        While index < m_userFeedbackConfig.MaxRating
            Dim ratingPictureBox As PictureBox = New PictureBox()
            ratingPictureBox.BackgroundImage = m_userFeedbackConfig.RatingUnselectedImage
            ratingPictureBox.BackgroundImageLayout = ImageLayout.Stretch
            m_ratingsImageList.Add(ratingPictureBox)
            index = index + 1
        End While

    End Sub

    Public Overrides Sub addProperties()
        m_titlePanel.BackColor = m_userFeedbackConfig.TitleBarColor
        m_contentPanel.ForeColor = Color.Black

        m_titleTextLabel.ForeColor = m_userFeedbackConfig.TitleLabelColor
        m_titleTextLabel.Font = m_userFeedbackConfig.DefaultBoldFont
        m_ratingsQuestionLabel.Font = m_userFeedbackConfig.DefaultBoldFont
        m_commentsHeaderLabel.Font = m_userFeedbackConfig.DefaultBoldFont
        m_commentsTextBox.Multiline = True

        m_conditionsLinkLabel.Font = m_userFeedbackConfig.DefaultFont
        m_contactLinkLabel.Font = m_userFeedbackConfig.ContactLabelFont
        ' With the defaults, the link area covers only the 10 characters of "click here" where
        ' they occur in the sentence. The text must contain ContactLinkText, or IndexOf returns -1
        ' and no valid area can be set.
        Dim linkIndex As Integer = m_contactLinkLabel.Text.IndexOf(m_userFeedbackConfig.ContactLinkText)
        m_contactLinkLabel.LinkArea = New LinkArea(linkIndex, m_userFeedbackConfig.ContactLinkText.Length)

        m_submitButton.Font = m_userFeedbackConfig.DefaultFont
        m_submitButton.ForeColor = m_userFeedbackConfig.NavigateButtonForeColor
        m_submitButton.BackColor = m_userFeedbackConfig.NavigateButtonBackColor
        m_submitButton.FlatStyle = FlatStyle.Flat
        m_submitButton.FlatAppearance.BorderColor = m_userFeedbackConfig.NavigateButtonBackColor
        m_submitButton.TextAlign = ContentAlignment.MiddleCenter
        m_cancelButton.Font = m_submitButton.Font
        m_cancelButton.ForeColor = m_userFeedbackConfig.CancelButtonForeColor
        ' Cancel takes the panel's own background, so only Submit shows the accent colour.
        m_cancelButton.BackColor = m_contentPanel.BackColor
        m_cancelButton.FlatStyle = m_submitButton.FlatStyle
        m_cancelButton.TextAlign = m_submitButton.TextAlign
        m_horizontalLine.BorderStyle = BorderStyle.Fixed3D
    End Sub

    Public Overrides Sub resizeControls()
        'declaring common spacing values
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_userFeedbackConfig.VerticalGap, m_contentPanel.Height)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_userFeedbackConfig.HorizontalPadding, m_contentPanel.Width)

        m_titleTextLabel.Width = FormControlUtility.getWidthFromString(m_titleTextLabel)
        m_titleTextLabel.MaximumSize = New Size(m_titleTextLabel.Width, 0)
        m_titleTextLabel.AutoSize = True
        ' The title panel is at least as wide as the form, and the form widens to fit a longer
        ' title. The content panel then matches that width.
        m_titlePanel.Width = Math.Max(m_titleTextLabel.Width + horizontalPadding, Me.Width)
        If m_titlePanel.Width > Me.Width Then
            Me.Width = m_titlePanel.Width
        End If
        m_contentPanel.Width = m_titlePanel.Width

        ' The title height adds the width-based padding twice, once above and once below the
        ' label.
        m_titlePanel.Height = FormControlUtility.getLabelHeight(m_titleTextLabel, m_titlePanel) + horizontalPadding * 2
        m_contentPanel.Height = Me.Height - m_titlePanel.Height

        m_ratingsQuestionLabel.Width = m_contentPanel.Width - horizontalPadding
        m_ratingsQuestionLabel.MaximumSize = New Size(m_ratingsQuestionLabel.Width, 0)
        m_ratingsQuestionLabel.AutoSize = True

        For Each ratingPictureBox In m_ratingsImageList
            ' Each star is capped at 4% of the panel width and 5% of its height, and never exceeds
            ' its image's own size; Stretch scales the image to fit.
            ratingPictureBox.Width = Math.Min(KindleAddInUtility.getPercentValue(4, m_contentPanel.Width), ratingPictureBox.BackgroundImage.Width)
            ratingPictureBox.Height = Math.Min(KindleAddInUtility.getPercentValue(5, m_contentPanel.Height), ratingPictureBox.BackgroundImage.Height)
        Next

        m_commentsTextBox.Width = Me.Width - horizontalPadding
        m_commentsTextBox.Height = KindleAddInUtility.getPercentValue(30, m_contentPanel.Height)
        m_commentsHeaderLabel.Width = FormControlUtility.getWidthFromString(m_commentsHeaderLabel)
        m_commentsHeaderLabel.MaximumSize = New Size(m_commentsHeaderLabel.Width, 0)
        m_commentsHeaderLabel.AutoSize = True

        m_conditionsLinkLabel.Width = FormControlUtility.getWidthFromString(m_conditionsLinkLabel)
        m_conditionsLinkLabel.MaximumSize = New Size(m_conditionsLinkLabel.Width, 0)
        m_conditionsLinkLabel.AutoSize = True

        m_contactLinkLabel.Width = m_contentPanel.Width - horizontalPadding
        m_contactLinkLabel.MaximumSize = New Size(m_contactLinkLabel.Width, 0)
        m_contactLinkLabel.AutoSize = True

        ' Each button's text width gets one padding on each side.
        m_cancelButton.Width = FormControlUtility.getWidthFromString(m_cancelButton) + (horizontalPadding * 2)
        m_submitButton.Width = FormControlUtility.getWidthFromString(m_submitButton) + (horizontalPadding * 2)

        m_cancelButton.Height = FormControlUtility.getHeightFromString(m_cancelButton) + verticalGap
        m_submitButton.Height = FormControlUtility.getHeightFromString(m_submitButton) + verticalGap

        m_horizontalLine.Height = 2
        m_horizontalLine.Width = Me.Width

    End Sub

    Public Overrides Sub positionControls()
        ' Recomputed here because resizeControls changed the content panel's height, so
        ' verticalGap can differ from the value used there.
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_userFeedbackConfig.VerticalGap, m_contentPanel.Height)
        Dim horizontalPadding As Double = KindleAddInUtility.getPercentValue(m_userFeedbackConfig.HorizontalPadding, m_contentPanel.Width)

        FormControlUtility.positionControlDown(m_contentPanel, m_titlePanel)
        FormControlUtility.verticalCenterAlign(m_titleTextLabel, m_titlePanel)

        m_ratingsQuestionLabel.Top = verticalGap
        Dim anchor As Control = m_ratingsQuestionLabel
        ' The first star sits one gap below the question at the left padding, and each later star
        ' chains to the right of the previous one. anchor ends on the last star, so the comments
        ' header goes below the row. With no stars, it stays on the question label.
        For index = 0 To m_ratingsImageList.Count - 1
            If index = 0 Then
                FormControlUtility.positionControlDownWithGap(m_ratingsImageList(index), anchor, verticalGap, m_contentPanel)
                m_ratingsImageList(index).Left = horizontalPadding
                anchor = m_ratingsImageList(index)
            Else
                FormControlUtility.positionControlToRight(m_ratingsImageList(index), m_ratingsImageList(index - 1))
                anchor = m_ratingsImageList(index)
            End If
        Next

        FormControlUtility.positionControlDownWithGap(m_commentsHeaderLabel, anchor, verticalGap, m_contentPanel)
        m_commentsHeaderLabel.Left = m_ratingsQuestionLabel.Left
        FormControlUtility.positionControlDownWithGap(m_commentsTextBox, m_commentsHeaderLabel, verticalGap, m_contentPanel)
        FormControlUtility.horizontalCenterAlign(m_commentsTextBox, m_contentPanel)

        ' The conditions link and Cancel share the same top, four gaps below the comment box.
        FormControlUtility.positionControlDownWithGap(m_conditionsLinkLabel, m_commentsTextBox, verticalGap * 4, Nothing)
        FormControlUtility.positionControlDownWithGap(m_cancelButton, m_commentsTextBox, verticalGap * 4, Nothing)
        ' Right-aligns the button pair with one padding at the right edge. For a 400-wide panel
        ' with padding 16, Submit 80 and Cancel 70: Cancel.Left = 400 − (32 + 80 + 70) = 218.
        ' Submit then starts at 218 + 70 + 16 = 304 and ends at 384.
        m_cancelButton.Left = m_contentPanel.Width - (horizontalPadding * 2 + m_submitButton.Width + m_cancelButton.Width)
        FormControlUtility.positionControlRightWithGap(m_submitButton, m_cancelButton, horizontalPadding)

        FormControlUtility.positionControlDownWithGap(m_horizontalLine, m_conditionsLinkLabel, verticalGap, m_contentPanel)
        FormControlUtility.positionControlDownWithGap(m_contactLinkLabel, m_horizontalLine, verticalGap, m_contentPanel)

        ' Shrinks the panel to end one gap below the contact label, then sizes the form to title
        ' plus content.
        m_contentPanel.Height = m_contactLinkLabel.Top + FormControlUtility.getLabelHeight(m_contactLinkLabel, m_contentPanel) + verticalGap
        Me.Height = m_contentPanel.Top + m_contentPanel.Height

    End Sub

    Public Overrides Sub connectParentAndChildControls()
        m_titlePanel.Controls.Add(m_titleTextLabel)
        m_contentPanel.Controls.Add(m_ratingsQuestionLabel)
        For Each ratingPictureBox In m_ratingsImageList
            m_contentPanel.Controls.Add(ratingPictureBox)
        Next
        m_contentPanel.Controls.Add(m_commentsHeaderLabel)
        m_contentPanel.Controls.Add(m_commentsTextBox)
        m_contentPanel.Controls.Add(m_conditionsLinkLabel)
        m_contentPanel.Controls.Add(m_contactLinkLabel)
        m_contentPanel.Controls.Add(m_submitButton)
        m_contentPanel.Controls.Add(m_cancelButton)
        m_contentPanel.Controls.Add(m_horizontalLine)

        Me.Controls.Add(m_titlePanel)
        Me.Controls.Add(m_contentPanel)
    End Sub

    Public Overrides Sub displayWindow()
        initializeControls()
        addProperties()
        ' Sizes must be set before positioning, because positioning reads the widths and heights
        ' set here.
        resizeControls()
        positionControls()
        ' Handlers are attached before ShowDialog so that Load runs onFormLoad and paints the
        ' stars. ShowDialog blocks until one of the exit handlers closes the form.
        registerEventHandlers()
        connectParentAndChildControls()
        Me.ShowDialog()
    End Sub

    Public Overrides Sub registerEventHandlers()
        AddHandler m_submitButton.Click, AddressOf submitFeedback
        AddHandler m_submitButton.EnabledChanged, AddressOf onSubmitEnabledChanged
        AddHandler m_cancelButton.Click, AddressOf cancelFeedback
        AddHandler m_conditionsLinkLabel.LinkClicked, AddressOf showConditionPolicy
        AddHandler m_contactLinkLabel.LinkClicked, AddressOf contactMe
        For Each ratingPictureBox In m_ratingsImageList
            AddHandler ratingPictureBox.Click, AddressOf handleRatings
        Next
        AddHandler Me.Load, AddressOf onFormLoad
    End Sub

    ''' <summary>
    ''' Queues the feedback, turns feedback off in the app data, sets OK as the dialog result and
    ''' logs the metric before disposing.
    ''' </summary>
    Private Sub submitFeedback()
        prepareDataToSend()
        updateAppData()
        Me.DialogResult = DialogResult.OK
        MetricManager.logMetric(New Metric("User-Feedback-submit", "", ""))
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clicking an already selected star sets the rating to that star's index, which clears it.
    ''' Clicking an unselected star sets the rating to index + 1. With rating 3, clicking the third
    ''' star (index 2) gives 2 and clicking the fourth gives 4. Clicking the first star at rating 1
    ''' gives 0, which disables Submit.
    ''' </summary>
    Private Sub handleRatings(sender As Object, e As EventArgs)
        For index = 0 To m_ratingsImageList.Count - 1
            If sender.Equals(m_ratingsImageList(index)) Then
                'Checks if the clicked image is already selected or not
                If m_ratingsImageList(index).BackgroundImage.Equals(m_userFeedbackConfig.RatingSelectedImage) Then
                    FHandler.Ratings = index
                Else
                    FHandler.Ratings = index + 1
                End If
            End If
        Next
        highlightRatings()
    End Sub

    ''' <summary>
    ''' Runs only when Enabled actually changes. The disabled look blends the button into the panel
    ''' with a gray border and leaves ForeColor as it was.
    ''' </summary>
    Private Sub onSubmitEnabledChanged()
        If m_submitButton.Enabled Then
            m_submitButton.ForeColor = m_userFeedbackConfig.NavigateButtonForeColor
            m_submitButton.BackColor = m_userFeedbackConfig.NavigateButtonBackColor
            m_submitButton.FlatAppearance.BorderColor = m_userFeedbackConfig.NavigateButtonBackColor
        Else
            m_submitButton.BackColor = m_contentPanel.BackColor
            m_submitButton.FlatAppearance.BorderColor = Color.Gray
        End If
    End Sub

    Public Overrides Sub onFormLoad(sender As Object, e As EventArgs)
        highlightRatings()
    End Sub

    Private Sub cancelFeedback()
        FHandler = Nothing
        MetricManager.logMetric(New Metric("User-Feedback-cancel", "", ""))
        Me.DialogResult = DialogResult.Cancel
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the message body by hand, with "%0D" as a percent-encoded carriage return. The rating
    ''' line "Ratings/MaxRating" is included only while Submit is enabled, which means the rating is
    ''' above zero. Comments are escaped with Uri.EscapeDataString. The result is placed into
    ''' Common.FEEDBACK_MESSAGE through String.Format and passed to Process.Start. After that, the
    ''' method finishes like submitFeedback, with its own metric name.
    ''' </summary>
    Private Sub contactMe()
        ' Starts as Nothing; VB string concatenation with + treats Nothing as an empty string.
        Dim content As String = Nothing
        Dim subject As String
        If m_submitButton.Enabled Then
            content = content + FHandler.Ratings.ToString() + "/" + m_userFeedbackConfig.MaxRating.ToString() + "%0D%0D"
        End If
        FHandler.Comments = m_commentsTextBox.Text
        content = content + Uri.EscapeDataString(FHandler.Comments) + "%0D%0D"
        content = String.Format(Common.FEEDBACK_MESSAGE, content)
        subject = Common.FEEDBACK_SUBJECT & " " & KindleAddInUtility.getCurrentVersion()
        Dim body As String = content + "%0D%0D Application-Id: " & KindleAddInUtility.GetAppID()
        Process.Start(Common.FEEDBACK_MAIL_ID & "?subject=" & subject & "&body=" & body)
        prepareDataToSend()
        updateAppData()
        Me.DialogResult = DialogResult.OK
        MetricManager.logMetric(New Metric("User-Feedback-email", "", ""))
        Me.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets FeedbackEnabled to False and persists it at once, on both the submit path and the
    ''' contact path.
    ''' </summary>
    Private Sub updateAppData()
        ThisAddIn.appData.FeedbackEnabled = False
        ThisAddIn.appData.persistAppData()
    End Sub

    Private Sub showConditionPolicy()
        MetricManager.logMetric(New Metric("User-Feedback-conditions-url", "", ""))
        KindleAddInUtility.openUrl(m_userFeedbackConfig.ConditionsUrl)
    End Sub

    ''' <summary>
    ''' Marks the first Ratings stars selected and the rest unselected, so Ratings is expected to
    ''' stay between 0 and the number of stars. Enabling Submit first and disabling it only for zero
    ''' means EnabledChanged fires only on a real change.
    ''' </summary>
    Private Sub highlightRatings()
        m_submitButton.Enabled = True
        For index = 0 To FHandler.Ratings - 1
            m_ratingsImageList(index).BackgroundImage = m_userFeedbackConfig.RatingSelectedImage
        Next
        For index = FHandler.Ratings To m_ratingsImageList.Count - 1
            m_ratingsImageList(index).BackgroundImage = m_userFeedbackConfig.RatingUnselectedImage
        Next
        If FHandler.Ratings = 0 Then
            m_submitButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the current comment text into the handler first so the zip includes it. When
    ''' getFeedbackZipFile returns Nothing, nothing is queued.
    ''' </summary>
    Private Sub prepareDataToSend()
        FHandler.Comments = m_commentsTextBox.Text
        Dim feedbackZipFile As String = FHandler.getFeedbackZipFile()
        If Not IsNothing(feedbackZipFile) Then
            FileUploadManager.AddToUploadsQueue(feedbackZipFile)
        End If
    End Sub

End Class
