' Builds a four-step setup wizard on top of GuideWizard: an introduction page, a theme picker, a
' trim-size picker and a closing summary page, all filled from one GetStartedConfig.
' initializeControls creates the controls from the config lists. addProperties styles them,
' connectParentAndChildControls nests them, positionControls sizes and places them below each
' page's last base control, and registerEventHandlers wires up the pickers. The selected theme and
' trim size live in an index plus a string pair. Clicks, Left/Right keys and panel focus update
' that pair through highlightThemeImage and highlightTrimSize.
Imports System.Windows.Forms
Imports System.Drawing

Public Class GetStartedWindow
    Inherits GuideWizard

    ''' <summary>
    ''' Source of every text, image, font, colour, percentage and panel index used here; kept after
    ''' the base constructor so the overrides can read it.
    ''' </summary>
    Friend m_GetStartedConfig As GetStartedConfig
    ''' <summary>
    ''' Position in both KTemplateObjList and m_themesImageList, which are built in the same order;
    ''' highlightThemeImage keeps it matched with SelectedTheme.
    ''' </summary>
    Friend m_selectedThemeIndex As Integer
    ''' <summary>
    ''' Position in TrimSizeOptions, TrimSizeImages and m_trimSizeImageList, kept matched with
    ''' SelectedTrimSize by highlightTrimSize.
    ''' </summary>
    Friend m_selectedTrimSizeIndex As Integer

    ''' <summary>
    ''' Template name of the chosen theme; setting it directly changes neither m_selectedThemeIndex
    ''' nor which image is highlighted.
    ''' </summary>
    Public Property SelectedTheme As String
        Get
            Return m_selectedTheme
        End Get
        Set(value As String)
            m_selectedTheme = value
        End Set
    End Property

    ''' <summary>
    ''' Trim-size option text of the chosen size; like SelectedTheme, the setter only stores the
    ''' string.
    ''' </summary>
    Public Property SelectedTrimSize As String
        Get
            Return m_selectedTrimSize
        End Get
        Set(value As String)
            m_selectedTrimSize = value
        End Set
    End Property

    Friend m_selectedTheme As String
    Friend m_selectedTrimSize As String

    ''' <summary>
    ''' initializeControls reassigns these four to entries of m_contentChildren, so the panels
    ''' created here are discarded; anything attached to them must come after initializeControls.
    ''' </summary>
    Friend m_introductionPanel As New Panel
    Friend m_themesPanel As New Panel
    Friend m_trimOptionsPanel As New Panel
    Friend m_finalizePanel As New Panel

    ''' <summary>
    ''' Per-page containers that hold each page's own content and are placed under the controls the
    ''' base class lays out.
    ''' </summary>
    Friend m_introductionImagePanel As New Panel
    Friend m_themesImagePanel As New Panel
    Friend m_trimSizeImagePanel As New Panel
    Friend m_finalizeImagePanel As New Panel

    Friend m_introductionTextPanel As New Panel
    Friend m_introductionImage As New PictureBox

    Friend m_introPanelTextLabels As New List(Of Label)

    Friend m_themesImageList As New List(Of PictureBox)
    Friend m_trimSizeImageList As New List(Of PictureBox)

    ''' <summary>
    ''' Parallel lists: grid cell i holds text panel i and image i, and text panel i holds title
    ''' label i and text label i, so all must line up by index.
    ''' </summary>
    Friend m_finalizeImagePanelGrid As New List(Of Panel)
    Friend m_finalizeImageList As New List(Of PictureBox)
    Friend m_finalizeTextPanel As New List(Of Panel)

    Friend m_finalizeContentTitle As New List(Of Label)
    Friend m_finalizeContentText As New List(Of Label)

    ''' <summary>
    ''' The default indexes must lie within KTemplateObjList and TrimSizeOptions, or the lookups
    ''' below throw before the window is built.
    ''' </summary>
    Sub New(GetStartedConfigObj As GetStartedConfig)
        MyBase.New(GetStartedConfigObj)
        m_GetStartedConfig = GetStartedConfigObj
        m_selectedThemeIndex = m_GetStartedConfig.DefaultThemeIndex
        m_selectedTrimSizeIndex = m_GetStartedConfig.DefaultTrimSizeIndex
        SelectedTheme = m_GetStartedConfig.KTemplateObjList(m_selectedThemeIndex).TemplateName
        SelectedTrimSize = m_GetStartedConfig.TrimSizeOptions(m_selectedTrimSizeIndex)
    End Sub

    ''' <summary>
    ''' Only creates and fills controls from the config, with no sizing; the base list fills (tabs,
    ''' titles, separators, images, footers) come first, then this page's own controls.
    ''' </summary>
    Public Overloads Overrides Sub initializeControls()
        m_titleLabel.Text = m_GetStartedConfig.TitleText
        m_navigateBtn.Text = m_GetStartedConfig.NavigateButtonText
        m_cancelNavigationBtn.Text = m_GetStartedConfig.CancelButtonText

        For Each title In m_GetStartedConfig.ContentTitles
            Dim tabBtn As Button = New Button()
            tabBtn.Text = title
            m_tabButtons.Add(tabBtn)
        Next

        ' One content panel per tab button, so each config panel index used below must be less
        ' than the number of ContentTitles.
        For i As Integer = 0 To m_tabButtons.Count - 1
            Dim contentPanel As Panel = New Panel()
            m_contentChildren.Add(contentPanel)
        Next

        For Each Title In m_GetStartedConfig.PanelTitles
            Dim panelLabel As Label = New Label()
            panelLabel.Text = Title
            m_panelTitleLabels.Add(panelLabel)
        Next

        For Each separatorBitmap In m_GetStartedConfig.SeparatorImageList
            Dim separatorImg As PictureBox = New PictureBox
            separatorImg.BackgroundImage = separatorBitmap
            separatorImg.BackgroundImageLayout = ImageLayout.Stretch
            m_separatorImageList.Add(separatorImg)
        Next

        For Each panelString In m_GetStartedConfig.PanelTextList
            Dim panelText = New Label()
            panelText.Text = panelString
            m_panelTextLabels.Add(panelText)
        Next

        For Each contentBitmap In m_GetStartedConfig.ContentImages
            Dim contentImage As PictureBox = New PictureBox
            contentImage.BackgroundImage = contentBitmap
            contentImage.BackgroundImageLayout = ImageLayout.Stretch
            m_panelImages.Add(contentImage)
        Next

        For Each Footer In m_GetStartedConfig.PanelFooterText
            Dim Footertxt As New Label
            Footertxt.Text = Footer
            m_panelFooterLabels.Add(Footertxt)
        Next


        ' The page panels now alias base content panels, so controls added to them appear on the
        ' matching wizard step.
        m_introductionPanel = m_contentChildren(m_GetStartedConfig.IntroductionPanelIndex)
        m_introductionImage.BackgroundImage = m_GetStartedConfig.IntroductionImage
        m_introductionImage.BackgroundImageLayout = ImageLayout.Stretch

        For Each Txt In m_GetStartedConfig.IntroTextPanelContent
            Dim text As New Label
            text.Text = Txt
            m_introPanelTextLabels.Add(text)
        Next

        m_themesPanel = m_contentChildren(m_GetStartedConfig.ThemesPanelIndex)
        For Each Template In m_GetStartedConfig.KTemplateObjList
            Dim themeImg As New PictureBox
            ' Theme images are loaded through getImage from the template's WizardImage, the
            ' unselected look that highlightThemeImage later swaps with WizardImageSelected.
            themeImg.BackgroundImage = getImage(Template.WizardImage)
            themeImg.BackgroundImageLayout = ImageLayout.Stretch
            m_themesImageList.Add(themeImg)
        Next

        m_trimOptionsPanel = m_contentChildren(m_GetStartedConfig.TrimOptionsPanelIndex)
        For Each trimBitmap In m_GetStartedConfig.TrimSizeImages
            Dim trimSizeimg As New PictureBox
            trimSizeimg.BackgroundImage = trimBitmap
            trimSizeimg.BackgroundImageLayout = ImageLayout.Stretch
            m_trimSizeImageList.Add(trimSizeimg)
        Next

        m_finalizePanel = m_contentChildren(m_GetStartedConfig.FinalizePanelIndex)
        ' Each finalize bitmap also gets a grid cell and a text panel, so these three lists always
        ' have equal length; the title and text lists come from separate config lists.
        For Each finalizeBitmap In m_GetStartedConfig.FinalizePanelImages
            Dim finalizeImg As New PictureBox
            finalizeImg.BackgroundImage = finalizeBitmap
            finalizeImg.BackgroundImageLayout = ImageLayout.Stretch
            m_finalizeImageList.Add(finalizeImg)

            Dim grid As New Panel
            Dim panel As New Panel
            m_finalizeTextPanel.Add(panel)
            m_finalizeImagePanelGrid.Add(grid)
        Next

        For Each titleText In m_GetStartedConfig.FinalizePanelContentTitles
            Dim title As New Label
            title.Text = titleText
            m_finalizeContentTitle.Add(title)
        Next

        For Each contentText In m_GetStartedConfig.FinalizePanelContentText
            Dim content As New Label
            content.Text = contentText
            m_finalizeContentText.Add(content)
        Next

    End Sub

    ''' <summary>
    ''' Runs after the base styling so these page-specific fonts and colours are the ones that stay.
    ''' </summary>
    Overrides Sub addProperties()
        MyBase.addProperties()
        m_introductionTextPanel.BackColor = m_GetStartedConfig.TextPanelColor
        m_introductionTextPanel.HorizontalScroll.Maximum = 0
        ' With AutoScroll on, the intro text scrolls once its labels exceed the height that
        ' positionIntroductionPanel gives this panel.
        m_introductionTextPanel.AutoScroll = True

        For Each Title In m_introPanelTextLabels
            Title.Font = m_GetStartedConfig.DefaultFont
        Next

        For Each Title In m_finalizeContentTitle
            Title.Font = m_GetStartedConfig.DefaultBoldFont
        Next

        For Each content In m_finalizeContentText
            content.Font = m_GetStartedConfig.TextPanelFont
        Next

        ' Each finalize text panel gets the same colour and scrolling setup as the intro text
        ' panel, since its height is also limited by the image above it.
        For i As Integer = 0 To m_finalizeTextPanel.Count - 1
            m_finalizeTextPanel(i).BackColor = m_GetStartedConfig.TextPanelColor
            m_finalizeTextPanel(i).HorizontalScroll.Maximum = 0
            m_finalizeTextPanel(i).AutoScroll = True
        Next

    End Sub

    ''' <summary>
    ''' The base layout runs first because each page's content is placed below m_lastControlList at
    ''' that page's index, the last control the base positioned there.
    ''' </summary>
    Overrides Sub positionControls()
        MyBase.positionControls()
        Dim introductionLastControl = m_lastControlList(m_GetStartedConfig.IntroductionPanelIndex)
        Dim themesLastControl = m_lastControlList(m_GetStartedConfig.ThemesPanelIndex)
        Dim TrimOptionsLastControl = m_lastControlList(m_GetStartedConfig.TrimOptionsPanelIndex)
        Dim FinalizeLastControl = m_lastControlList(m_GetStartedConfig.FinalizePanelIndex)

        ' Gaps are taken as percentages of the shared content panel, so they scale with the window
        ' and match across all four pages.
        Dim v_gap As Double = getPercentValue(m_FormProperties.VerticalGap, m_parentContentPanel.Height)
        Dim h_gap As Double = getPercentValue(m_FormProperties.HorizontalPadding, m_parentContentPanel.Width)
        positionIntroductionPanel(introductionLastControl, v_gap, h_gap)
        positionThemesPanel(themesLastControl, v_gap, h_gap)
        positionTrimSizePanel(TrimOptionsLastControl, v_gap, h_gap)
        positionFinalizePanel(FinalizeLastControl, v_gap, h_gap)
    End Sub
    ''' <summary>
    ''' Builds the control tree: images and labels into their containers, containers into grid
    ''' cells, and each page container into its page panel.
    ''' </summary>
    Overrides Sub connectParentAndChildControls()
        MyBase.connectParentAndChildControls()
        m_introductionImagePanel.Controls.Add(m_introductionImage)
        m_introductionImagePanel.Controls.Add(m_introductionTextPanel)

        For Each introLabel In m_introPanelTextLabels
            m_introductionTextPanel.Controls.Add(introLabel)
        Next

        For Each img In m_themesImageList
            m_themesImagePanel.Controls.Add(img)
        Next

        For Each img In m_trimSizeImageList
            m_trimSizeImagePanel.Controls.Add(img)
        Next

        ' Indexes titles and texts by finalize text panel, so FinalizePanelContentTitles and
        ' FinalizePanelContentText each need at least as many entries as FinalizePanelImages.
        For i As Integer = 0 To m_finalizeTextPanel.Count - 1
            m_finalizeTextPanel(i).Controls.Add(m_finalizeContentTitle(i))
            m_finalizeTextPanel(i).Controls.Add(m_finalizeContentText(i))
        Next

        For i As Integer = 0 To m_finalizeImagePanelGrid.Count - 1
            m_finalizeImagePanelGrid(i).Controls.Add(m_finalizeTextPanel(i))
            m_finalizeImagePanelGrid(i).Controls.Add(m_finalizeImageList(i))
            m_finalizeImagePanel.Controls.Add(m_finalizeImagePanelGrid(i))
        Next

        m_introductionPanel.Controls.Add(m_introductionImagePanel)
        m_themesPanel.Controls.Add(m_themesImagePanel)
        m_trimOptionsPanel.Controls.Add(m_trimSizeImagePanel)
        m_finalizePanel.Controls.Add(m_finalizeImagePanel)
    End Sub
    ''' <summary>
    ''' Clicks select an image directly; the GotFocus handlers re-show the stored selection when a
    ''' picker page gets focus.
    ''' </summary>
    Overrides Sub registerEventHandlers()
        MyBase.registerEventHandlers()
        For Each themeImage In m_themesImageList
            AddHandler themeImage.Click, AddressOf highlightThemeImage
        Next

        For Each trimImage In m_trimSizeImageList
            AddHandler trimImage.Click, AddressOf highlightTrimSize
        Next

        ' These parameterless subs can be handlers because Visual Basic's relaxed delegate
        ' conversion lets them drop the sender and event arguments.
        AddHandler m_themesPanel.GotFocus, AddressOf onThemesPanelFocussed
        AddHandler m_trimOptionsPanel.GotFocus, AddressOf onTrimOptionsPanelFocussed

    End Sub


    '-----------------------------control positioning functions----------------------
    Friend Sub sizePanelBasedOnLastControl(imagePanel As Panel, parentPanel As Panel, lastControl As Control, gap As Double)
        ' Fills the space under lastControl, keeping a gap above and below; for a parent height of
        ' 600, gap 10 and a last control at top 100 with height 40, the height is 600 - 20 - 140 =
        ' 440.
        imagePanel.Width = parentPanel.Width - getPercentValue(m_GetStartedConfig.HorizontalPadding, parentPanel.Width)
        imagePanel.Height = parentPanel.Height - (gap * 2) - (lastControl.Top + getControlHeight(lastControl, parentPanel))
    End Sub
    Friend Sub positionBelowAndAlignHorizontally(imagePanel As Panel, lastControl As Control, gap As Double, Optional parentPanel As Panel = Nothing)
        ' Moves the panel below lastControl with the gap, then centres it in parentPanel; the
        ' width must be set beforehand for the centring to be right.
        positionControlDownWithGap(imagePanel, lastControl, gap, parentPanel)
        horizontalCenterAlign(imagePanel, parentPanel)
    End Sub

    ''' <summary>
    ''' The image panel takes the room under the base controls; the intro image fits its width and
    ''' 60 percent of its height; the text panel takes what remains under the image.
    ''' </summary>
    Friend Sub positionIntroductionPanel(lastControl As Control, verticalGap As Double, horizontalGap As Double)
        sizePanelBasedOnLastControl(m_introductionImagePanel, m_introductionPanel, lastControl, verticalGap)
        positionBelowAndAlignHorizontally(m_introductionImagePanel, lastControl, verticalGap, m_introductionPanel)
        m_introductionImage.Size = ResizeImageWithAspectRatio(m_introductionImage.BackgroundImage.Size, m_introductionImagePanel.Width, getPercentValue(60, m_introductionImagePanel.Height))
        horizontalCenterAlign(m_introductionImage, m_introductionImagePanel)

        sizePanelBasedOnLastControl(m_introductionTextPanel, m_introductionImagePanel, m_introductionImage, verticalGap)
        positionBelowAndAlignHorizontally(m_introductionTextPanel, m_introductionImage, verticalGap, m_introductionImagePanel)

        For i As Integer = 0 To m_introPanelTextLabels.Count - 1
            ' Label width leaves the configured padding, and a MaximumSize height of 0 leaves
            ' height open, so AutoSize wraps the text to that width and grows downward.
            m_introPanelTextLabels(i).Width = m_introductionTextPanel.Width - getPercentValue(m_GetStartedConfig.HorizontalPadding, m_introductionTextPanel.Width)
            m_introPanelTextLabels(i).MaximumSize = New Size(m_introPanelTextLabels(i).Width, 0)
            m_introPanelTextLabels(i).AutoSize = True
            m_introPanelTextLabels(i).TextAlign = ContentAlignment.MiddleCenter
            ' The first label sits one gap from the top and each later label is stacked one gap
            ' below the one before it, so the last label's bottom sets the needed height.
            If (i = 0) Then
                m_introPanelTextLabels(0).Top = verticalGap
            Else
                positionControlDownLabelWithGap(m_introPanelTextLabels(i), m_introPanelTextLabels(i - 1), m_introductionTextPanel, verticalGap)
            End If
        Next

        ' The text panel shrinks to fit the last label plus a gap on each side, capped at the space
        ' left below the image, where it scrolls. IntroTextPanelContent must not be empty, or the index of -1 throws.
        m_introductionTextPanel.Height = Math.Min(m_introductionTextPanel.Height, m_introPanelTextLabels(m_introPanelTextLabels.Count - 1).Top + getLabelHeight(m_introPanelTextLabels(m_introPanelTextLabels.Count - 1), m_introductionTextPanel) + (verticalGap * 2))
    End Sub

    ''' <summary>
    ''' Lays theme images out as a 2x2 grid using indexes 0 to 3, so KTemplateObjList needs at least
    ''' four templates or this throws.
    ''' </summary>
    Friend Sub positionThemesPanel(lastControl As Control, verticalGap As Double, horizontalGap As Double)
        sizePanelBasedOnLastControl(m_themesImagePanel, m_themesPanel, lastControl, verticalGap)
        For Each themeimg In m_themesImageList
            ' Each image keeps its aspect ratio within GridSize percent of the panel size that
            ' sizePanelBasedOnLastControl just set.
            themeimg.Size = ResizeImageWithAspectRatio(themeimg.BackgroundImage.Size, getPercentValue(m_GetStartedConfig.GridSize, m_themesImagePanel.Width), getPercentValue(m_GetStartedConfig.GridSize, m_themesImagePanel.Height))
        Next

        ' The panel then shrinks to the grid: widest row by tallest column; four 200x150 images
        ' give a 400x300 panel, which is centred next.
        m_themesImagePanel.Width = Math.Max(m_themesImageList(0).Width + m_themesImageList(1).Width, m_themesImageList(2).Width + m_themesImageList(3).Width)
        m_themesImagePanel.Height = Math.Max(m_themesImageList(0).Height + m_themesImageList(2).Height, m_themesImageList(1).Height + m_themesImageList(3).Height)

        ' Image 1 goes right of image 0, image 2 below image 0, and image 3 right of image 2, with
        ' no spacing between them.
        positionControlToRight(m_themesImageList(1), m_themesImageList(0))
        positionControlDown(m_themesImageList(2), m_themesImageList(0))
        positionControlToRight(m_themesImageList(3), m_themesImageList(2))

        positionBelowAndAlignHorizontally(m_themesImagePanel, lastControl, verticalGap, m_themesPanel)
    End Sub

    ''' <summary>
    ''' Places two trim-size images side by side; each fits GridSize percent of the width and the
    ''' full available height, and the panel shrinks to their combined width.
    ''' </summary>
    Friend Sub positionTrimSizePanel(lastControl As Control, verticalGap As Double, horizontalGap As Double)
        sizePanelBasedOnLastControl(m_trimSizeImagePanel, m_trimOptionsPanel, lastControl, verticalGap)
        For Each trimImage In m_trimSizeImageList
            trimImage.Size = ResizeImageWithAspectRatio(trimImage.BackgroundImage.Size, getPercentValue(m_GetStartedConfig.GridSize, m_trimSizeImagePanel.Width), m_trimSizeImagePanel.Height)
        Next

        m_trimSizeImagePanel.Width = m_trimSizeImageList(0).Width + m_trimSizeImageList(1).Width
        m_trimSizeImagePanel.Height = Math.Max(m_trimSizeImageList(0).Height, m_trimSizeImageList(1).Height)

        positionControlToRight(m_trimSizeImageList(1), m_trimSizeImageList(0))

        positionBelowAndAlignHorizontally(m_trimSizeImagePanel, lastControl, verticalGap, m_trimOptionsPanel)

    End Sub

    ''' <summary>
    ''' Lays finalize cells out as a 2x2 grid with a horizontal gap between columns; each cell holds
    ''' an image on top with its text panel below it.
    ''' </summary>
    Friend Sub positionFinalizePanel(lastControl As Control, verticalGap As Double, horizontalGap As Double)
        sizePanelBasedOnLastControl(m_finalizeImagePanel, m_finalizePanel, lastControl, verticalGap)

        positionBelowAndAlignHorizontally(m_finalizeImagePanel, lastControl, verticalGap, m_finalizePanel)

        For Each panel In m_finalizeImagePanelGrid
            panel.Width = getPercentValue(m_GetStartedConfig.GridSize, m_finalizeImagePanel.Width)
            ' Cell height uses one percentage point less than the width share, so the two stacked
            ' rows take a little less than two GridSize shares of the height.
            panel.Height = getPercentValue(m_GetStartedConfig.GridSize - 1, m_finalizeImagePanel.Height)
        Next

        For i As Integer = 0 To m_finalizeTextPanel.Count - 1
            ' The image fits the cell width and GridSize percent of the cell height; the text
            ' panel then gets the remainder, for example a 200-high cell with a 120-high image
            ' leaves 80.
            m_finalizeImageList(i).Size = ResizeImageWithAspectRatio(m_finalizeImageList(i).BackgroundImage.Size, m_finalizeImagePanelGrid(i).Width, getPercentValue(m_GetStartedConfig.GridSize, m_finalizeImagePanelGrid(i).Height))
            m_finalizeTextPanel(i).Width = m_finalizeImagePanelGrid(i).Width
            m_finalizeTextPanel(i).Height = m_finalizeImagePanelGrid(i).Height - m_finalizeImageList(i).Height
        Next

        For Each title In m_finalizeContentTitle
            ' Titles are sized to their text width, and the matching MaximumSize lets AutoSize
            ' wrap them at that width before they are centred.
            title.Width = getWidthFromString(title)
            title.MaximumSize = New Size(title.Width, 0)
            title.AutoSize = True
            title.TextAlign = ContentAlignment.MiddleCenter
        Next

        For i = 0 To m_finalizeContentText.Count - 1
            ' Body text is sized to its text panel minus padding, then wraps downward the same
            ' way, scrolling within the panel if it grows taller.
            m_finalizeContentText(i).Width = m_finalizeTextPanel(i).Width - getPercentValue(m_FormProperties.HorizontalPadding, m_finalizeTextPanel(i).Width)
            m_finalizeContentText(i).MaximumSize = New Size(m_finalizeContentText(i).Width, 0)
            m_finalizeContentText(i).AutoSize = True
            m_finalizeContentText(i).TextAlign = ContentAlignment.MiddleCenter
        Next

        ' Cell 2 sits directly under cell 0 with no vertical gap, while each right-hand cell is
        ' offset by horizontalGap.
        positionControlRightWithGap(m_finalizeImagePanelGrid(1), m_finalizeImagePanelGrid(0), horizontalGap)
        positionControlDown(m_finalizeImagePanelGrid(2), m_finalizeImagePanelGrid(0))
        positionControlRightWithGap(m_finalizeImagePanelGrid(3), m_finalizeImagePanelGrid(2), horizontalGap)
        For i As Integer = 0 To m_finalizeTextPanel.Count - 1
            positionControlDown(m_finalizeTextPanel(i), m_finalizeImageList(i))
        Next

        For i = 0 To m_finalizeImageList.Count - 1
            horizontalCenterAlign(m_finalizeImageList(i), m_finalizeImagePanelGrid(i))
        Next

        ' Each title sits one gap from its text panel's top, and its body text goes one gap below
        ' it, both centred horizontally.
        For i As Integer = 0 To m_finalizeContentTitle.Count - 1
            horizontalCenterAlign(m_finalizeContentTitle(i), m_finalizeTextPanel(i))
            m_finalizeContentTitle(i).Top = verticalGap
        Next

        For i As Integer = 0 To m_finalizeContentText.Count - 1
            positionControlDownLabelWithGap(m_finalizeContentText(i), m_finalizeContentTitle(i), m_finalizeTextPanel(i), verticalGap)
            horizontalCenterAlign(m_finalizeContentText(i), m_finalizeTextPanel(i))
        Next
    End Sub

    ''' <summary>
    ''' Right and Left move the selection by one on focused panel index 1 (themes) or 2 (trim
    ''' sizes), stopping at the ends; with four themes and index 3 selected, 3 + 1 is not below 4,
    ''' so Right does nothing. The key always reaches the base class as well.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Right
                If m_currentFocussedPanelIndex = 1 Then
                    If m_selectedThemeIndex + 1 < m_themesImageList.Count Then
                        highlightThemeImage(m_themesImageList(m_selectedThemeIndex + 1), EventArgs.Empty)
                    End If
                End If

                If m_currentFocussedPanelIndex = 2 Then
                    If m_selectedTrimSizeIndex + 1 < m_trimSizeImageList.Count Then
                        highlightTrimSize(m_trimSizeImageList(m_selectedTrimSizeIndex + 1), EventArgs.Empty)
                    End If
                End If

            Case Keys.Left
                If m_currentFocussedPanelIndex = 1 Then
                    If m_selectedThemeIndex - 1 >= 0 Then
                        highlightThemeImage(m_themesImageList(m_selectedThemeIndex - 1), EventArgs.Empty)
                    End If
                End If

                If m_currentFocussedPanelIndex = 2 Then
                    If m_selectedTrimSizeIndex - 1 >= 0 Then
                        highlightTrimSize(m_trimSizeImageList(m_selectedTrimSizeIndex - 1), EventArgs.Empty)
                    End If
                End If
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Compares sender with each theme image: the match shows its selected image and becomes the
    ''' selection, and all others revert, so at most one stays highlighted. A sender not in the list
    ''' clears every highlight and leaves the selection unchanged.
    ''' </summary>
    Friend Sub highlightThemeImage(sender As Object, e As EventArgs)
        For i As Integer = 0 To m_themesImageList.Count - 1
            If sender.Equals(m_themesImageList(i)) Then
                m_themesImageList(i).BackgroundImage = getImage(m_GetStartedConfig.KTemplateObjList(i).WizardImageSelected)
                m_selectedThemeIndex = i
                Me.SelectedTheme = m_GetStartedConfig.KTemplateObjList(i).TemplateName
            Else
                m_themesImageList(i).BackgroundImage = getImage(m_GetStartedConfig.KTemplateObjList(i).WizardImage)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same pattern as highlightThemeImage, taking bitmaps by index from TrimSizeImagesSelected and
    ''' TrimSizeImages, which must be as long as the image list.
    ''' </summary>
    Friend Sub highlightTrimSize(sender As Object, e As EventArgs)
        For i As Integer = 0 To m_trimSizeImageList.Count - 1
            If sender.Equals(m_trimSizeImageList(i)) Then
                m_trimSizeImageList(i).BackgroundImage = m_GetStartedConfig.TrimSizeImagesSelected(i)
                m_selectedTrimSizeIndex = i
                Me.SelectedTrimSize = m_GetStartedConfig.TrimSizeOptions(i)
            Else
                m_trimSizeImageList(i).BackgroundImage = m_GetStartedConfig.TrimSizeImages(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Images start unhighlighted, so focusing the page shows the default or last selection; the
    ''' stored index must still be valid here.
    ''' </summary>
    Public Overridable Sub onThemesPanelFocussed()
        highlightThemeImage(m_themesImageList(m_selectedThemeIndex), EventArgs.Empty)
    End Sub

    Public Overridable Sub onTrimOptionsPanelFocussed()
        highlightTrimSize(m_trimSizeImageList(m_selectedTrimSizeIndex), EventArgs.Empty)
    End Sub

End Class
