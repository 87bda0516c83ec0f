''' <summary>
''' A borderless, centered modal dialog that walks the user through a series of content pages, each
''' paired with a tab button in a left-hand column. displayWindow runs the IFormWindow steps in a
''' fixed order: set properties, size controls, position them, wire events, attach children to
''' parents, and then show the dialog modally. The title, separator, text, image and footer controls
''' for each page sit in parallel lists indexed by page number, and m_lastControlList records the
''' lowest control placed on each page so the next control stacks below it.
''' m_currentFocussedPanelIndex is the shared selection state: a tab click sets it, and the arrow
''' keys, the navigate button and scrolling move the selection by clicking a neighbouring tab. On
''' the last page the navigate button closes the dialog with OK, the cancel button closes it with
''' Cancel, and both log a metric.
''' </summary>
Public Class GuideWizard
    Implements IFormWindow

    ''' <summary>
    ''' Logger used only to record when the dialog is shown and when it is closed.
    ''' </summary>
    Protected LOG As KCALogger = LoggerInstance.getLogger

    ''' <summary>
    ''' Parallel per-page lists: item i of each list belongs to content page m_contentChildren(i),
    ''' and the sizing and positioning steps index them with that same i.
    ''' </summary>
    Friend m_panelTitleLabels As New List(Of Label)
    Friend m_separatorImageList As New List(Of PictureBox)
    Friend m_panelTextLabels As New List(Of Label)
    Friend m_panelImages As New List(Of PictureBox)
    Friend m_panelFooterLabels As New List(Of Label)

    ''' <summary>
    ''' Read once from the config in the constructor and used only to size the form against the
    ''' primary screen.
    ''' </summary>
    Friend ReadOnly m_widthPercent As Double
    Friend ReadOnly m_heightPercent As Double

    ''' <summary>
    ''' Per page, the control most recently stacked on that page; positionControls fills it with one
    ''' entry per title label, so the later per-page loops expect that many title labels to exist.
    ''' </summary>
    Friend m_lastControlList As New List(Of Control)

    Friend m_FormProperties As GuideWizardConfig
    ''' <summary>
    ''' Index of the selected tab and page; it starts at 0 and is changed only by
    ''' contentFocusHandler.
    ''' </summary>
    Friend m_currentFocussedPanelIndex As Integer

    ''' <summary>
    ''' The config object drives every colour, font, size and text used later, so it must be stored
    ''' before any of the IFormWindow steps run.
    ''' </summary>
    Public Sub New(ByVal guideConfigObj As GuideWizardConfig)
        Me.m_FormProperties = guideConfigObj
        m_widthPercent = Me.m_FormProperties.WidthPercent
        m_heightPercent = Me.m_FormProperties.HeightPercent
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowIcon = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' The form size comes from the configured width and height percentages applied through
        ' getPercentValue to the primary screen's bounds.
        Me.Size = New Size(KindleAddInUtility.getPercentValue(m_widthPercent, Screen.PrimaryScreen.Bounds.Width), KindleAddInUtility.getPercentValue(m_heightPercent, Screen.PrimaryScreen.Bounds.Height))
    End Sub

    ''' <summary>
    ''' Empty hook that subclasses override to create the tab buttons, pages and per-page controls
    ''' before the other steps use them.
    ''' </summary>
    Public Overridable Sub initializeControls() Implements IFormWindow.initializeControls
        'This method contains design logic for configuring Controls on the dialog
    End Sub
    Public Overridable Sub addProperties() Implements IFormWindow.addProperties
        'View design logic for setting individual properties on controls.

        For index = 0 To m_tabButtons.Count - 1
            ' Tab buttons are taken out of the Tab order, so page changes go only through clicks,
            ' arrow keys, the navigate button or scrolling.
            m_tabButtons(index).TabStop = False
        Next

        m_titlePanel.BackColor = m_FormProperties.TitleBarColor
        m_tabsPanel.BackColor = m_FormProperties.TabsPanelColor
        ' The navigation bar reuses the title bar colour, and the cancel button later takes this
        ' same colour so it blends into the bar.
        m_navigationPanel.BackColor = m_titlePanel.BackColor

        'We are doing this to remove scroll bars from panels.
        m_parentContentPanel.HorizontalScroll.Maximum = 0
        ' The horizontal maximum is zeroed before AutoScroll is turned on, which leaves only
        ' vertical scrolling through the stacked pages; the scroll handlers map that scroll
        ' position back to a tab.
        m_parentContentPanel.AutoScroll = True

        m_titleLabel.Font = m_FormProperties.DefaultFont
        m_titleLabel.ForeColor = m_FormProperties.TitleLabelColor
        ' The width is measured from the label's text in its new font, the height is set to 0, and
        ' AutoSize then lets the label size itself.
        m_titleLabel.Width = FormControlUtility.getWidthFromString(m_titleLabel)
        m_titleLabel.Size = New Size(m_titleLabel.Width, 0)
        m_titleLabel.AutoSize = True

        m_currentPanelIndicator.BackColor = m_FormProperties.CurrentPanelIndicatorColor

        For Each button In m_tabButtons
            button.Font = m_FormProperties.DefaultFont
            button.ForeColor = m_FormProperties.TabsButtonLabelColor
            button.FlatAppearance.BorderSize = 0
            button.FlatStyle = FlatStyle.Flat
            button.TextAlign = ContentAlignment.MiddleLeft
        Next

        m_navigateBtn.Font = m_FormProperties.DefaultFont
        m_navigateBtn.ForeColor = m_FormProperties.NavigateButtonForeColor
        m_navigateBtn.BackColor = m_FormProperties.NavigateButtonBackColor
        m_navigateBtn.FlatStyle = FlatStyle.Flat
        m_navigateBtn.FlatAppearance.BorderColor = m_FormProperties.NavigateButtonBackColor
        m_navigateBtn.TextAlign = ContentAlignment.MiddleCenter
        m_cancelNavigationBtn.Font = m_navigateBtn.Font
        m_cancelNavigationBtn.ForeColor = m_FormProperties.CancelButtonForeColor
        m_cancelNavigationBtn.BackColor = m_navigationPanel.BackColor
        m_cancelNavigationBtn.FlatStyle = m_navigateBtn.FlatStyle
        m_cancelNavigationBtn.TextAlign = m_navigateBtn.TextAlign

        m_parentContentPanel.BackColor = Color.White

        For Each label In m_panelTitleLabels
            ' Labels with empty text are left unstyled; connectParentAndChildControls never adds
            ' them to a page either.
            If label.Text = String.Empty Then
                Continue For
            End If
            label.ForeColor = m_FormProperties.PanelTitleColor
            label.Font = m_FormProperties.PanelTitleFont
            label.Width = FormControlUtility.getWidthFromString(label)
            label.Size = New Size(label.Width, 0)
            label.AutoSize = True
        Next

        For Each label In m_panelTextLabels
            If label.Text = String.Empty Then
                Continue For
            End If
            ' Text labels share the panel title colour but keep the default font.
            label.ForeColor = m_FormProperties.PanelTitleColor
            label.Font = m_FormProperties.DefaultFont
        Next

        For Each label In m_panelFooterLabels
            If label.Text = String.Empty Then
                Continue For
            End If
            label.ForeColor = m_FormProperties.PanelTitleColor
            label.Font = m_FormProperties.DefaultFont
        Next
    End Sub
    ''' <summary>
    ''' Sizes come from config percentages relative to the form or to a parent panel; text-based
    ''' widths depend on the fonts set in addProperties, which is why displayWindow calls this step
    ''' afterwards.
    ''' </summary>
    Public Overridable Sub resizeControls() Implements IFormWindow.resizeControls
        'View Design logic for setting sizes for controls

        m_titlePanel.Size = FormControlUtility.getSize(m_FormProperties.TitleBarWidth, m_FormProperties.TitleBarHeight, Me)
        m_navigationPanel.Size = m_titlePanel.Size
        ' The tabs column uses the content panel height, so the tab column and the content area
        ' line up at the same height.
        m_tabsPanel.Size = FormControlUtility.getSize(m_FormProperties.TabsPanelWidth, m_FormProperties.ContentPanelHeight, Me)

        m_parentContentPanel.Size = FormControlUtility.getSize(m_FormProperties.ContentPanelWidth, m_FormProperties.ContentPanelHeight, Me)

        m_titleLabel.Width = FormControlUtility.getWidthFromString(m_titleLabel)

        For Each button In m_tabButtons
            button.Size = FormControlUtility.getSize(m_FormProperties.TabButtonsWidth, m_FormProperties.TabButtonsHeight, m_tabsPanel)
        Next

        ' Each page and its direct children first take the full content panel size; a later loop
        ' then narrows the pages.
        For Each panel In m_contentChildren
            panel.Size = m_parentContentPanel.Size
            For Each control As Control In panel.Controls
                control.Size = panel.Size
            Next
        Next

        ' Each button is as wide as its measured text plus a horizontal padding taken from the
        ' navigation panel width.
        m_navigateBtn.Width = FormControlUtility.getWidthFromString(m_navigateBtn) + KindleAddInUtility.getPercentValue(m_FormProperties.HorizontalPadding, m_navigationPanel.Width)
        m_navigateBtn.Height = KindleAddInUtility.getPercentValue(m_FormProperties.NavButtonHeight, m_navigationPanel.Height)
        m_cancelNavigationBtn.Width = FormControlUtility.getWidthFromString(m_cancelNavigationBtn) + KindleAddInUtility.getPercentValue(m_FormProperties.HorizontalPadding, m_navigationPanel.Width)
        m_cancelNavigationBtn.Height = m_navigateBtn.Height

        ' The indicator is sized relative to the first tab button; with no tabs this step is
        ' skipped.
        If m_tabButtons.Count > 0 Then
            m_currentPanelIndicator.Size = FormControlUtility.getSize(m_FormProperties.CurrentPanelIndicatorWidth, m_FormProperties.CurrentPanelIndicatorHeight, m_tabButtons(0))
        End If

        For Each panel In m_contentChildren
            ' Pages are made narrower by the scroll bar width so the vertical scroll bar does not
            ' cover their content.
            panel.Width = m_parentContentPanel.Width - SystemInformation.VerticalScrollBarWidth
        Next

        For Each label In m_panelTitleLabels
            label.Width = FormControlUtility.getWidthFromString(label)
            ' A MaximumSize with height 0 fixes the width but lets the height grow, so AutoSize
            ' wraps long text over several lines.
            label.MaximumSize = New Size(label.Width, 0)
            label.AutoSize = True
        Next

        For index = 0 To m_separatorImageList.Count - 1
            ' Each separator is made as wide as its background image.
            m_separatorImageList(index).Width = m_separatorImageList(index).BackgroundImage.Width
        Next

        For index = 0 To m_panelTextLabels.Count - 1
            If m_panelTextLabels(index).Text = String.Empty Then
                Continue For
            End If
            ' The text label width is the page width minus horizontal padding; this relies on text
            ' label i belonging to page i.
            m_panelTextLabels(index).Width = (m_contentChildren(index).Width - KindleAddInUtility.getPercentValue(m_FormProperties.HorizontalPadding, m_contentChildren(index).Width))
            m_panelTextLabels(index).MaximumSize = New Size(m_panelTextLabels(index).Width, 0)
            m_panelTextLabels(index).AutoSize = True
            m_panelTextLabels(index).TextAlign = ContentAlignment.MiddleCenter
        Next

        For index = 0 To m_panelFooterLabels.Count - 1
            If m_panelFooterLabels(index).Text = String.Empty Then
                Continue For
            End If
            ' Each footer copies the width and wrap limit of the text label at the same index, so
            ' both wrap alike; this needs a text label for every footer index.
            m_panelFooterLabels(index).Width = m_panelTextLabels(index).Width
            m_panelFooterLabels(index).MaximumSize = m_panelTextLabels(index).MaximumSize
            m_panelFooterLabels(index).AutoSize = True
            m_panelFooterLabels(index).TextAlign = ContentAlignment.MiddleCenter
        Next
    End Sub
    ''' <summary>
    ''' Layout: title bar on top, tabs column below it with the content panel to its right, and the
    ''' navigation bar below the tabs; this uses the sizes set in resizeControls.
    ''' </summary>
    Public Overridable Sub positionControls() Implements IFormWindow.positionControls
        'Logic for positioning controls on screen
        FormControlUtility.positionControlDown(m_tabsPanel, m_titlePanel)
        FormControlUtility.positionControlToRight(m_parentContentPanel, m_tabsPanel)
        FormControlUtility.positionControlDown(m_navigationPanel, m_tabsPanel)

        FormControlUtility.centerAlign(m_titleLabel, m_titlePanel)

        ' The indicator is offset from the tabs panel's left edge by twice its own width, and the
        ' first tab starts two more indicator widths to its right.
        m_currentPanelIndicator.Left = m_tabsPanel.Left + (m_currentPanelIndicator.Width * 2)

        ' previousControl holds the last control placed so each next one goes below it; the new
        ' Control is only a placeholder that index 0 replaces.
        Dim previousControl As New Control
        For index = 0 To m_tabButtons.Count - 1
            If index = 0 Then
                m_tabButtons(index).Left = m_currentPanelIndicator.Left + (m_currentPanelIndicator.Width * 2)
                previousControl = m_tabButtons(index)
            Else
                FormControlUtility.positionControlDown(m_tabButtons(index), previousControl)
                previousControl = m_tabButtons(index)
            End If
        Next

        ' Pages are stacked vertically inside the scrolling content panel, and the first page
        ' stays where it is; this stacking is what lets scrolling move from page to page.
        For index = 0 To m_contentChildren.Count - 1
            If index = 0 Then
                previousControl = m_contentChildren(index)
                Continue For
            Else
                FormControlUtility.positionControlDown(m_contentChildren(index), previousControl)
                previousControl = m_contentChildren(index)
            End If
        Next

        FormControlUtility.verticalCenterAlign(m_navigateBtn, m_navigationPanel)
        FormControlUtility.verticalCenterAlign(m_cancelNavigationBtn, m_navigationPanel)

        ' The navigate button sits against the bar's right edge with a small margin, and cancel
        ' sits to its left with a smaller gap, both computed through getPercentValue from the bar
        ' width.
        m_navigateBtn.Left = m_navigationPanel.Right - KindleAddInUtility.getPercentValue(3, m_navigationPanel.Width) - m_navigateBtn.Width
        m_cancelNavigationBtn.Left = m_navigateBtn.Left - KindleAddInUtility.getPercentValue(2, m_navigationPanel.Width) - m_cancelNavigationBtn.Width

        ' One gap unit, taken from the content panel height, spaces the controls on every page.
        Dim verticalGap As Double = KindleAddInUtility.getPercentValue(m_FormProperties.VerticalGap, m_parentContentPanel.Height)

        ' Each title sits two gap units from the top of its page and becomes the first entry in
        ' m_lastControlList for that page.
        For index = 0 To m_panelTitleLabels.Count - 1
            FormControlUtility.horizontalCenterAlign(m_panelTitleLabels(index), m_contentChildren(index))
            m_panelTitleLabels(index).Top = verticalGap * 2
            m_lastControlList.Add(m_panelTitleLabels(index))
        Next

        For index = 0 To m_separatorImageList.Count - 1
            ' Each separator goes below the page's last control and then replaces it, so the next
            ' control stacks under the separator.
            FormControlUtility.positionControlDownLabelWithGap(m_separatorImageList(index), m_lastControlList(index), m_contentChildren(index), verticalGap)
            FormControlUtility.horizontalCenterAlign(m_separatorImageList(index), m_contentChildren(index))
            m_lastControlList(index) = m_separatorImageList(index)
        Next

        For index = 0 To m_panelTextLabels.Count - 1
            ' An empty text label is skipped and m_lastControlList keeps the separator, so the
            ' image sits directly under it.
            If m_panelTextLabels(index).Text = String.Empty Then
                Continue For
            End If
            FormControlUtility.positionControlDownWithGap(m_panelTextLabels(index), m_lastControlList(index), verticalGap, Nothing)
            FormControlUtility.horizontalCenterAlign(m_panelTextLabels(index), m_contentChildren(index))
            m_lastControlList(index) = m_panelTextLabels(index)
        Next

        For index = 0 To m_panelImages.Count - 1
            ' Pages without an image are skipped, along with the sizing step.
            If IsNothing(m_panelImages(index).BackgroundImage) Then
                Continue For
            End If
            ' The image keeps its aspect ratio and is fitted into the page width minus padding,
            ' and into the height left below the last control minus one vertical gap.
            m_panelImages(index).Size = FormControlUtility.ResizeImageWithAspectRatio(m_panelImages(index).BackgroundImage.Size, _
                                                                                      (m_contentChildren(index).Width - KindleAddInUtility.getPercentValue(m_FormProperties.HorizontalPadding, m_contentChildren(index).Width)), _
                                                                                      m_contentChildren(index).Height - (m_lastControlList(index).Top + FormControlUtility.getControlHeight(m_lastControlList(index), m_contentChildren(index))) - KindleAddInUtility.getPercentValue(m_FormProperties.VerticalGap, m_contentChildren(index).Height))
            FormControlUtility.positionControlDownLabelWithGap(m_panelImages(index), m_lastControlList(index), m_contentChildren(index), verticalGap)
            FormControlUtility.horizontalCenterAlign(m_panelImages(index), m_contentChildren(index))
            m_lastControlList(index) = m_panelImages(index)
        Next

        For index = 0 To m_panelFooterLabels.Count - 1
            If m_panelFooterLabels(index).Text = String.Empty Then
                Continue For
            End If
            ' Footers come last, under whatever control ended the page.
            FormControlUtility.positionControlDownWithGap(m_panelFooterLabels(index), m_lastControlList(index), verticalGap, Nothing)
            FormControlUtility.horizontalCenterAlign(m_panelFooterLabels(index), m_contentChildren(index))
            m_lastControlList(index) = m_panelFooterLabels(index)
        Next

    End Sub
    ''' <summary>
    ''' This runs after positioning in displayWindow; the per-page adds check both the list length
    ''' and the content, so missing, empty or imageless items are never attached.
    ''' </summary>
    Public Overridable Sub connectParentAndChildControls() Implements IFormWindow.connectParentAndChildControls
        'Logic for adding sub-controls and linking it to parents
        m_titlePanel.Controls.Add(m_titleLabel)

        For Each button In m_tabButtons
            m_tabsPanel.Controls.Add(button)
        Next

        For Each panel In m_contentChildren
            m_parentContentPanel.Controls.Add(panel)
        Next

        m_navigationPanel.Controls.Add(m_navigateBtn)
        m_navigationPanel.Controls.Add(m_cancelNavigationBtn)

        m_tabsPanel.Controls.Add(m_currentPanelIndicator)

        For index = 0 To m_contentChildren.Count - 1
            ' The Count guards let any per-page list be shorter than the list of pages here.
            If m_panelTitleLabels.Count > index AndAlso m_panelTitleLabels(index).Text <> String.Empty Then
                m_contentChildren(index).Controls.Add(m_panelTitleLabels(index))
            End If
            If m_separatorImageList.Count > index AndAlso Not IsNothing(m_separatorImageList(index).BackgroundImage) Then
                m_contentChildren(index).Controls.Add(m_separatorImageList(index))
            End If
            If m_panelTextLabels.Count > index AndAlso m_panelTextLabels(index).Text <> String.Empty Then
                m_contentChildren(index).Controls.Add(m_panelTextLabels(index))
            End If
            If m_panelImages.Count > index AndAlso Not IsNothing(m_panelImages(index).BackgroundImage) Then
                m_contentChildren(index).Controls.Add(m_panelImages(index))
            End If
            If m_panelFooterLabels.Count > index AndAlso m_panelFooterLabels(index).Text <> String.Empty Then
                m_contentChildren(index).Controls.Add(m_panelFooterLabels(index))
            End If
        Next

        ' The four top-level panels are attached to the form only after all their children are in
        ' place.
        Me.Controls.Add(m_titlePanel)
        Me.Controls.Add(m_tabsPanel)
        Me.Controls.Add(m_parentContentPanel)
        Me.Controls.Add(m_navigationPanel)
    End Sub
    ''' <summary>
    ''' Both navigation buttons share one handler that branches on the sender, and every tab button
    ''' shares contentFocusHandler, which finds its index by comparison.
    ''' </summary>
    Public Overridable Sub registerEventHandlers() Implements IFormWindow.registerEventHandlers
        'Click  events 
        AddHandler m_navigateBtn.Click, AddressOf navigationHandler
        AddHandler m_cancelNavigationBtn.Click, AddressOf navigationHandler

        ' The scroll bar and the mouse wheel both turn the current scroll position into a tab
        ' selection.
        AddHandler m_parentContentPanel.Scroll, AddressOf scrollEventHandler
        AddHandler m_parentContentPanel.MouseWheel, AddressOf mouseWheelScrollHandler
        'Loading 
        AddHandler MyBase.Load, AddressOf onFormLoad

        For Each button In m_tabButtons
            AddHandler button.Click, AddressOf contentFocusHandler
        Next

    End Sub
    ''' <summary>
    ''' The order matters: fonts before measuring, sizes before positions, and every control created
    ''' before handlers are wired or parents linked.
    ''' </summary>
    Public Overridable Sub displayWindow() Implements IFormWindow.displayWindow
        initializeControls()
        addProperties()
        resizeControls()
        positionControls()
        registerEventHandlers()
        connectParentAndChildControls()
        ' Blocks until the dialog closes; navigationHandler sets DialogResult before closing.
        MyBase.ShowDialog()
    End Sub

    ''' <summary>
    ''' Up and Down click the neighbouring tab, which moves the selection through
    ''' contentFocusHandler; at the first or last page the bounds check does nothing, and the key
    ''' still goes on to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Windows.Forms.Message, ByVal keyData As Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Down
                If (m_currentFocussedPanelIndex + 1) < m_tabButtons.Count Then
                    m_tabButtons(m_currentFocussedPanelIndex + 1).PerformClick()
                End If
            Case Keys.Up
                If (m_currentFocussedPanelIndex - 1) >= 0 Then
                    m_tabButtons(m_currentFocussedPanelIndex - 1).PerformClick()
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' The clicked button is found by comparing the sender with each tab; that tab is made bold and
    ''' every other tab is reset, which keeps exactly one bold tab at a time.
    ''' </summary>
    Private Sub contentFocusHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        For index As Integer = 0 To Me.m_tabButtons.Count - 1
            If sender.Equals(Me.m_tabButtons(index)) Then
                m_currentFocussedPanelIndex = index
                m_contentChildren(index).Focus()
                m_tabButtons(index).Font = m_FormProperties.DefaultBoldFont
                ' The indicator is moved to the selected tab's top plus getPercentValue(20, tab
                ' height).
                m_currentPanelIndicator.Top = m_tabButtons(index).Top + KindleAddInUtility.getPercentValue(20, m_tabButtons(index).Height)
                ' Only the last tab shows the stop text, matching the branch in navigationHandler
                ' that treats the last index as finishing.
                If index = m_tabButtons.Count - 1 Then
                    m_navigateBtn.Text = m_FormProperties.StopNavigationText
                Else
                    m_navigateBtn.Text = m_FormProperties.NavigateButtonText
                End If
            Else
                m_tabButtons(index).Font = m_FormProperties.DefaultFont
            End If
        Next
    End Sub

    ''' <summary>
    ''' Three cases: cancel closes with Cancel, navigate on the last page closes with OK, and
    ''' navigate anywhere else advances one page.
    ''' </summary>
    Public Overridable Sub navigationHandler(sender As Object, e As EventArgs)
        If sender.Equals(m_cancelNavigationBtn) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' The metric name is the config's FormName plus a suffix, so each dialog reports its
            ' own cancel and view counts.
            MetricManager.logMetric(New Metric(m_FormProperties.FormName & "-cancelled", "", ""))
            Me.Dispose()
            Me.Close()
        ElseIf m_currentFocussedPanelIndex = m_tabButtons.Count - 1 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            MetricManager.logMetric(New Metric(m_FormProperties.FormName & "-viewed", "", ""))
            Me.Dispose()
            Me.Close()
        Else
            ' Advancing by clicking the next tab reuses contentFocusHandler, so the index, fonts,
            ' indicator and button text all update together.
            m_tabButtons(m_currentFocussedPanelIndex + 1).PerformClick()
        End If
    End Sub

    Public Sub scrollEventHandler(sender As Object, e As System.Windows.Forms.ScrollEventArgs)
        ' Each page takes an equal share of the scroll range, for example Maximum 1000 with 4
        ' pages gives 250, and NewValue 600 gives Floor(2.4) = 2, which selects the third tab.
        Dim panelScrollSize = m_parentContentPanel.VerticalScroll.Maximum / m_contentChildren.Count
        m_tabButtons(CInt(Math.Floor(e.NewValue / panelScrollSize))).PerformClick()
    End Sub
    ''' <summary>
    ''' Selecting the first tab on Load sets the initial index, bold font, indicator position and
    ''' button text.
    ''' </summary>
    Public Overridable Sub onFormLoad(sender As Object, e As EventArgs)
        If m_tabButtons.Count > 0 Then
            m_tabButtons(0).PerformClick()
        End If
    End Sub
    Public Sub mouseWheelScrollHandler(sender As Object, e As MouseEventArgs)
        ' Uses the panel's current scroll value because MouseEventArgs carries no new scroll
        ' position, and then applies the same equal-share division as scrollEventHandler.
        Dim panelScrollSize = m_parentContentPanel.VerticalScroll.Maximum / m_contentChildren.Count
        m_tabButtons(CInt(Math.Floor(m_parentContentPanel.VerticalScroll.Value / panelScrollSize))).PerformClick()
    End Sub

    ''' <summary>
    ''' A parameterless overload wired to Shown, separate from the Load handler registered in
    ''' registerEventHandlers; it only logs.
    ''' </summary>
    Public Overridable Sub onFormLoad() Handles Me.Shown
        LOG.logInfo("Displaying Dialog", Me)
    End Sub

    ''' <summary>
    ''' Logs once the form has closed, whether through OK, Cancel or any other close.
    ''' </summary>
    Public Overridable Sub OnFormClose() Handles Me.FormClosed
        LOG.logInfo("Dialog closed", Me)
    End Sub

End Class
