' Builds the Word ribbon tab for the Kindle add-in and answers the callbacks Office makes to it.
' It supplies the tab markup, enabled states, gallery items, tips and images, and sends each
' button or gallery click to a matching routine in Macros. Shared state ties the callbacks
' together: the stored IRibbonUI, the Kindle-book flag, the current template and the current trim
' size. Ribbon_Load has to run first because it opens the database, stores the ribbon and starts
' the timers; after each action the ribbon is invalidated so Office asks the callbacks again and
' sees the new state.
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

''' <summary>
''' Marked COM-visible so Office can reach the IRibbonExtensibility implementation and call the
''' public callbacks by name.
''' </summary>
<ComVisible(True)>
Public Class Kindle_Tab
    Implements IRibbonExtensibility

    ''' <summary>
    ''' Shared so the Shared helpers below can invalidate the ribbon without an instance; it stays
    ''' Nothing until Ribbon_Load assigns it.
    ''' </summary>
    Private Shared ribbon As IRibbonUI
    ''' <summary>
    ''' Drives GetEnabled: while it is False only the convert button and the controls that fall to
    ''' the Case Else branch are enabled.
    ''' </summary>
    Private Shared isKindleBook As Boolean
    Private eventHandler As New EventHandler
    ''' <summary>
    ''' A per-instance timer built with Common.TIMER_INTERVAL; it is created here but only started
    ''' at the end of Ribbon_Load.
    ''' </summary>
    Private timer As New TimerHandler(Common.TIMER_INTERVAL)
    Private LOG As KCALogger = LoggerInstance.getLogger
    ''' <summary>
    ''' Read by GetEnabled for the "FormattedStyle" control; anything that changes it needs
    ''' UpdateLabel or an invalidate before the ribbon shows the change.
    ''' </summary>
    Public Shared isCurrentStyleFormatted As Boolean = False
    ''' <summary>
    ''' Picks the asset set for gallery and separator images (through getAssetForStyle) and is the
    ''' theme preselected in the theme picker.
    ''' </summary>
    Public Shared currentTemplate As String = Common.DEFAULT_TEMPLATE
    ''' <summary>
    ''' Preselected in the trim size picker, and compared with the picker's result to decide whether
    ''' page size and margins are reapplied.
    ''' </summary>
    Public Shared currentTrimSize As String = Common.DEFAULT_PAGE_SIZE

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Office calls this once to get the ribbon XML, which comes from an embedded resource; if the
    ''' name matches no resource, GetResourceText returns Nothing.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Return GetResourceText("KindleCreateAddIn.Kindle_Tab.xml")
    End Function

    ''' <summary>
    ''' Lets other code record the template without redrawing the ribbon; images pick up the new
    ''' value the next time Office asks for them.
    ''' </summary>
    Public Shared Sub setCurrentTemplate(template As String)
        currentTemplate = template
    End Sub

    Public Shared Sub setCurrentTrimSize(trimSize As String)
        currentTrimSize = trimSize
    End Sub

    ''' <summary>
    ''' Invalidates only these two controls so their labels and enabled state are fetched again,
    ''' cheaper than redrawing the whole ribbon; callable only after Ribbon_Load has stored the
    ''' ribbon.
    ''' </summary>
    Public Shared Sub UpdateLabel()
        ribbon.InvalidateControl("currentElementStyle")
        ribbon.InvalidateControl("FormattedStyle")
    End Sub

    ''' <summary>
    ''' Stores the flag, shows thumbnails in the active document's window only for a Kindle book,
    ''' then invalidates the whole ribbon so GetEnabled runs again for every control; it needs both
    ''' an active document and a stored ribbon.
    ''' </summary>
    Public Shared Sub setIsKindleBook(val As Boolean)
        isKindleBook = val
        KindleAddInUtility.GetActiveDocument.ActiveWindow.Thumbnails = val
        ribbon.Invalidate()
    End Sub

    Public Shared Function getIsKindleBook() As Boolean
        Return isKindleBook
    End Function

    ''' <summary>
    ''' Maps an image id to a fresh copy of an embedded resource bitmap; an id with no Case throws
    ''' ArgumentException, so any new image id in the ribbon needs a branch here.
    ''' </summary>
    Function getVSTOImage(imageId As String) As Bitmap
        Select Case imageId
            Case "TemplateIcon"
                Return New Bitmap(My.Resources.TemplateIcon)
            Case "Classic"
                Return New Bitmap(My.Resources.Classic)
            Case "Modern"
                Return New Bitmap(My.Resources.modern)
            Case "AddPage"
                Return New Bitmap(My.Resources.AddPage)
            Case "InsertPageGalleryItem0"
                Return New Bitmap(My.Resources.TitlePage_Elements_half)
            Case "InsertPageGalleryItem1"
                Return New Bitmap(My.Resources.Dedication_Elements_half)
            Case "InsertPageGalleryItem2"
                Return New Bitmap(My.Resources.StartEnd_Elements_half)
            Case "InsertPageGalleryItem3"
                Return New Bitmap(My.Resources.ChapterStart_Elements_half)
            Case "InsertPageGalleryItem4"
                Return New Bitmap(My.Resources.PartPage_Elements_half)
            Case "InsertPageGalleryItem5"
                Return New Bitmap(My.Resources.copyright_Elements_half)
            Case "InsertPageGalleryItem6"
                Return New Bitmap(My.Resources.copyright_Elements_half)
            Case "ClassicSeparator"
                Return New Bitmap(My.Resources.Separator)
            Case "ChapterTitle"
                Return New Bitmap(My.Resources.A_ChapterAA)
            Case "ChapterSubtitle"
                Return New Bitmap(My.Resources.A_SubtitleAa)
            Case "ChapterFirstParagraph"
                Return New Bitmap(My.Resources.A_FirstParaA)
            Case "TitlePage"
                Return New Bitmap(My.Resources.TitlePage_Elements)
            Case "BookStartEnd"
                Return New Bitmap(My.Resources.StartEnd_Elements)
            Case "PreviewIcon"
                Return New Bitmap(My.Resources.preview_icon)
            Case "ParagaraphMarks"
                Return New Bitmap(My.Resources.paragraph_marks)
            Case Else
                Throw New ArgumentException("Invalid request for icon")
        End Select
    End Function

    ''' <summary>
    ''' The ribbon load callback, so it runs before any other callback that touches the shared
    ''' ribbon. The database connection and table are set up first. SetAppId runs before the
    ''' AppLaunched metric so that GetAppID returns a value to log.
    ''' </summary>
    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)
        SqliteDBUtility.connectDb()
        SqliteDBUtility.createTable()
        ribbon = ribbonUI
        Dim update As New UpdatesHandler
        update.startUpdateTimer()
        KindleAddInUtility.SetAppId()
        MetricManager.logMetric("AppLaunched", KindleAddInUtility.GetAppID())
        registerEventHandler()
        timer.StartTimer()
        PageMarginParser.parseAndPopulatePageMarginMap()
    End Sub

    ''' <summary>
    ''' Hands the running Word application to the event handler so it can receive application
    ''' events.
    ''' </summary>
    Public Sub registerEventHandler()
        eventHandler.App = Globals.ThisAddIn.Application
    End Sub

    ''' <summary>
    ''' Always returns False for any control whose callback points here.
    ''' </summary>
    Public Function FalseFunction(control As IRibbonControl) As System.Object
        Return False
    End Function

    ''' <summary>
    ''' Example: before conversion isKindleBook is False, so "ConvertForKindleBtn" is enabled,
    ''' "ChapterTitle"-style controls such as "FrequentButton0" are disabled, and an id that is not
    ''' listed, such as "PreviewBtn", falls to Case Else and stays enabled. After
    ''' setIsKindleBook(True) those states flip for the first two groups.
    ''' </summary>
    Public Function GetEnabled(control As IRibbonControl) As System.Object
        Select Case control.Id
            Case "ConvertForKindleBtn"
                Return Not isKindleBook
            Case "ChangeTemplateButton", "ChangePageSizeButton", "GettingStartedGrp_separator1", _
                 "InsertPageGallery", "SeparatorBtn", "SectionBreakInsert", _
                 "FrequentButton0", "FrequentButton1", "FrequentButton2", _
                 "TitlePageElementsGallery", "BookStartandEndElementsGallery", "BookBodyElementsGallery", _
                 "currentParaBox", "currentElementText", "currentElementStyle", _
                 "ClearBtn", "ClearFormatting", "CurrentParaGrp_separator0", "PrepForPublishGallery"
                Return isKindleBook
            Case "FormattedStyle"
                Return isCurrentStyleFormatted
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Sends a button press to its action by control id. Every branch ends in ribbon.Invalidate so
    ''' enabled states, labels and template-dependent images are fetched again after the action.
    ''' </summary>
    Public Sub buttonOnAction(ByVal control As IRibbonControl)
        LOG.logInfo("ButtonOnAction: " + control.Id)
        Select Case control.Id
            Case "ConvertForKindleBtn"
                ' The conversion runs only when the dialog closes with OK; Cancel or closing the
                ' window changes no state.
                Dim cfg As New GetStartedConfig()
                Dim window As New GetStartedWindow(cfg)
                window.displayWindow()
                If window.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    ' The chosen theme and trim size are stored before the conversion so later
                    ' gallery images and pickers reflect them.
                    currentTemplate = window.SelectedTheme
                    currentTrimSize = window.SelectedTrimSize
                    Macros.convertForKindle(currentTemplate, window.SelectedTrimSize)
                    LOG.logInfo("Theme: " + currentTemplate, ("Trim Size: " + currentTrimSize), "Book Id: " & KindleAddInUtility.GetAppID())
                End If
            Case "ChangeTemplateButton"
                ' The picker opens with the current theme selected; a Nothing or unchanged choice
                ' logs a no-switch metric and leaves the document as it is.
                Dim picker As New ThemePickerWindow(New ThemePickerConfig(currentTemplate))
                picker.displayWindow()
                If (picker.DialogResult = System.Windows.Forms.DialogResult.OK) Then
                    Dim selectedTheme As String = picker.SelectedTheme
                    If (IsNothing(selectedTheme) OrElse selectedTheme.Equals(currentTemplate)) Then
                        MetricManager.logMetric("No-theme-switched", "")
                    Else
                        MetricManager.logMetric("Theme-switched", "")
                        ' currentTemplate is updated before applyTemplateType, and the invalidate
                        ' at the end makes GetItemImage and GetSeparatorImage return the new
                        ' theme's assets.
                        currentTemplate = selectedTheme
                        Macros.applyTemplateType(selectedTheme)
                    End If
                    LOG.logInfo("Theme: " + currentTemplate)
                End If
            Case "ChangePageSizeButton"
                ' Same pattern as the theme picker: only a new, non-Nothing trim size reapplies
                ' page size and margins.
                Dim trimsizePicker As New TrimSizeWindow(New TrimSizeConfig(currentTrimSize))
                trimsizePicker.displayWindow()
                If (trimsizePicker.DialogResult = System.Windows.Forms.DialogResult.OK) Then
                    Dim selectedTrimSize As String = trimsizePicker.SelectedTrimSize
                    If (IsNothing(selectedTrimSize) OrElse selectedTrimSize.Equals(currentTrimSize)) Then
                        MetricManager.logMetric("No-trim-size-switched", "")
                    Else
                        MetricManager.logMetric("TrimSize-switched", "")
                        currentTrimSize = selectedTrimSize
                        Macros.applyPageSizeAndPageMargin(currentTrimSize)
                    End If
                    LOG.logInfo("TrimSize: " + currentTrimSize)
                End If
            Case "SeparatorBtn"
                Macros.insertSeparator()
            Case "PreviewBtn"
                Macros.launchKindlePreviewer()
            Case "FrequentButton0"
                ' The chapter title quick button uses applyStyleWithBreaks, like the title styles
                ' in the galleries, while subtitle and first paragraph use plain applyStyle.
                Macros.applyStyleWithBreaks(StyleConstants.KCHAPTER_TITLE)
            Case "FrequentButton1"
                Macros.applyStyle(StyleConstants.KCHAPTER_SUBTITLE)
            Case "FrequentButton2"
                Macros.applyStyle(StyleConstants.KCHAPTER_FIRST_PARAGRAPH)
            Case "ClearFormatting"
                ' Clearing formatting is done by applying the Normal style through the same path
                ' as the other styles.
                Macros.applyStyle(StyleConstants.NORMAL)
            Case "SectionBreakInsert"
                Macros.insertSectionBreak()
            ' Any other id is reported through styleNotFound, tagged with "Button" and the id.
            Case Else
                Macros.styleNotFound("Button " + control.Id)
        End Select
        ribbon.Invalidate()
        LOG.logInfo("Action complete: " + control.Id)
    End Sub

    ''' <summary>
    ''' Dispatches in two levels: first by gallery control id, then by the selected item id;
    ''' selectedIndex is not used. Unknown items are passed to styleNotFound with a gallery-specific
    ''' prefix.
    ''' </summary>
    Public Sub galleryOnAction(ByVal control As IRibbonControl, ByVal selectedID As String, ByVal selectedIndex As Integer)
        LOG.logInfo("GalleryItemOnAction: " + selectedID)
        Select Case control.Id
            Case "InsertPageGallery"
                Select Case selectedID
                    ' Each Insert Page item inserts a building block named by a Common constant;
                    ' the item number is only a position and does not follow the constant's name.
                    Case "InsertPageGalleryItem0"
                        Macros.insertBuildingBlock(Common.BOOK_TITLE_PAGE)
                    Case "InsertPageGalleryItem1"
                        Macros.insertBuildingBlock(Common.BOOK_OPENING_QUOTE_PAGE)
                    Case "InsertPageGalleryItem2"
                        Macros.insertBuildingBlock(Common.DEDICATION)
                    Case "InsertPageGalleryItem3"
                        Macros.insertBuildingBlock(Common.OTHER_PAGE)
                    Case "InsertPageGalleryItem4"
                        Macros.insertBuildingBlock(Common.CHAPTER_TITLE_PAGE)
                    Case "InsertPageGalleryItem5"
                        Macros.insertBuildingBlock(Common.PART_TITLE_PAGE)
                    Case "InsertPageGalleryItem6"
                        Macros.insertBuildingBlock(Common.COPYRIGHT_PAGE)
                    Case "InsertPageGalleryItem7"
                        Macros.insertBuildingBlock(Common.TABLE_OF_CONTENTS_PAGE)
                    Case Else
                        Macros.styleNotFound("InsertPageGalleryItem" + selectedID)
                End Select
            Case "TitlePageElementsGallery"
                Select Case selectedID
                    ' Style galleries match on the same StyleIdentifier values that GetItemId
                    ' hands out, so an id added there needs a Case here or it ends in
                    ' styleNotFound.
                    Case StyleIdentifier.BOOK_TITLE
                        Macros.applyStyle(StyleConstants.KBOOK_TITLE)
                    Case StyleIdentifier.BOOK_SUBTITLE
                        Macros.applyStyle(StyleConstants.KBOOK_SUBTITLE)
                    Case StyleIdentifier.AUTHOR_NAME
                        Macros.applyStyle(StyleConstants.KAUTHOR_NAME)
                    Case StyleIdentifier.PART_TITLE
                        ' Title-level styles (part, page and chapter titles) go through
                        ' applyStyleWithBreaks; the other element styles use applyStyle.
                        Macros.applyStyleWithBreaks(StyleConstants.KPART_TITLE)
                    Case StyleIdentifier.PART_SUBTITLE
                        Macros.applyStyle(StyleConstants.KPART_SUBTITLE)
                    Case Else
                        Macros.styleNotFound("TitlePageElementsGalleryItem" + selectedID)
                End Select
            Case "BookStartandEndElementsGallery"
                Select Case selectedID
                    Case StyleIdentifier.PAGE_TITLE
                        Macros.applyStyleWithBreaks(StyleConstants.KPAGE_TITLE)
                    Case StyleIdentifier.FIRST_PARAGRAPH
                        Macros.applyStyle(StyleConstants.KFIRST_PARAGRAPH)
                    Case StyleIdentifier.OPENING_QUOTE
                        Macros.applyStyle(StyleConstants.KOPENING_QUOTE)
                    Case StyleIdentifier.OPENING_QUOTE_CREDIT
                        Macros.applyStyle(StyleConstants.KOPENING_QUOTE_CREDIT)
                    Case StyleIdentifier.DEDICATION
                        Macros.applyStyle(StyleConstants.KDEDICATION)
                    Case StyleIdentifier.COPYRIGHT_TEXT
                        Macros.applyStyle(StyleConstants.KCOPYRIGHT_TEXT)
                    Case Else
                        Macros.styleNotFound("BookStartandEndElementsGalleryItem" + selectedID)
                End Select
            Case "BookBodyElementsGallery"
                Select Case selectedID
                    Case StyleIdentifier.CHAPTER_TITLE
                        Macros.applyStyleWithBreaks(StyleConstants.KCHAPTER_TITLE)
                    Case StyleIdentifier.CHAPTER_SUBTITLE
                        Macros.applyStyle(StyleConstants.KCHAPTER_SUBTITLE)
                    Case StyleIdentifier.CHAPTER_FIRST_PARAGRAPH
                        Macros.applyStyle(StyleConstants.KCHAPTER_FIRST_PARAGRAPH)
                    Case StyleIdentifier.BLOCK_QUOTE
                        Macros.applyStyle(StyleConstants.KBLOCK_QUOTE)
                    Case StyleIdentifier.POEM
                        Macros.applyStyle(StyleConstants.KPOEM)
                    Case StyleIdentifier.CHAPTER_QUOTE
                        Macros.applyStyle(StyleConstants.KCHAPTER_QUOTE)
                    Case StyleIdentifier.SUBCHAPTER_TITLE
                        Macros.applyStyle(StyleConstants.KSUBCHAPTER_TITLE)
                    ' The separator item inserts content instead of applying a style, matching the
                    ' SeparatorBtn button.
                    Case StyleIdentifier.SEPARATOR
                        Macros.insertSeparator()
                    Case Else
                        Macros.styleNotFound("BookBodyElementsGalleryItem" + selectedID)
                End Select
            Case "HelpGallery"
                Select Case selectedID
                    Case "HelpGalleryItem0"
                        Macros.showUserGuide()
                    Case "HelpGalleryItem1"
                        Macros.showSample()
                    Case "HelpGalleryItem2"
                        ' The feedback window and the tour window are created and shown directly
                        ' instead of going through Macros.
                        Dim userWindow As New UserFeedbackWindow(New UserFeedbackConfig())
                        userWindow.displayWindow()
                    Case "HelpGalleryItem3"
                        Macros.showAboutBox()
                    Case "ViewTour"
                        Dim window As IFormWindow = New ShowOOBEWindow(New OOBEConfig)
                        window.displayWindow()
                    Case Else
                        Macros.styleNotFound("HelpGalleryItem" + selectedID)
                End Select
            Case "PrepForPublishGallery"
                Select Case selectedID
                    Case "PrepForPublishGalleryItem0"
                        Macros.insertFooter()
                    Case "PrepForPublishGalleryItem1"
                        Macros.insertHeader()
                    Case Else
                        Macros.styleNotFound("PrepForPublishGalleryItem" + selectedID)
                End Select
            Case Else
                Macros.styleNotFound("Gallery " + control.Id)
        End Select
        LOG.logInfo("Action Complete: " + selectedID)
        ' Invalidated after logging so Office fetches the current-element label and enabled states
        ' again after the change.
        ribbon.Invalidate()
    End Sub

    ''' <summary>
    ''' These counts must equal the number of Choose arguments for the same gallery in GetItemId,
    ''' GetItemScreenTip and GetItemSuperTip (5, 6 and 8). Any other gallery reports 0 items, so
    ''' Office asks for no items from it.
    ''' </summary>
    Public Function GetItemCount(ByVal control As IRibbonControl) As Integer
        Select Case control.Id
            Case "TitlePageElementsGallery"
                Return 5
            Case "BookStartandEndElementsGallery"
                Return 6
            Case "BookBodyElementsGallery"
                Return 8
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Office passes a zero-based index and Choose is one-based, hence Index + 1; for example index
    ''' 1 in "TitlePageElementsGallery" gives Choose(2, ...) = BOOK_SUBTITLE. An index past the list
    ''' or an unknown control leaves Nothing.
    ''' </summary>
    Public Function GetItemId(ByVal control As IRibbonControl, ByVal Index As Integer) As String
        Dim returnItem As String = Nothing
        Select Case control.Id
            Case "TitlePageElementsGallery"
                returnItem = Choose(Index + 1, StyleIdentifier.BOOK_TITLE, StyleIdentifier.BOOK_SUBTITLE, _
                                    StyleIdentifier.AUTHOR_NAME, StyleIdentifier.PART_TITLE, _
                                    StyleIdentifier.PART_SUBTITLE)
            Case "BookStartandEndElementsGallery"
                returnItem = Choose(Index + 1, StyleIdentifier.PAGE_TITLE, StyleIdentifier.FIRST_PARAGRAPH, _
                                    StyleIdentifier.OPENING_QUOTE, StyleIdentifier.OPENING_QUOTE_CREDIT, _
                                    StyleIdentifier.DEDICATION, StyleIdentifier.COPYRIGHT_TEXT)
            Case "BookBodyElementsGallery"
                returnItem = Choose(Index + 1, StyleIdentifier.CHAPTER_TITLE, StyleIdentifier.CHAPTER_SUBTITLE, _
                                    StyleIdentifier.CHAPTER_FIRST_PARAGRAPH, StyleIdentifier.BLOCK_QUOTE, _
                                    StyleIdentifier.POEM, StyleIdentifier.CHAPTER_QUOTE, _
                                    StyleIdentifier.SUBCHAPTER_TITLE, StyleIdentifier.SEPARATOR)
        End Select
        Return returnItem
    End Function

    ''' <summary>
    ''' Works out the item's style id, maps it to an asset name for the current template, and loads
    ''' that image, so the same item shows different pictures after a theme switch.
    ''' </summary>
    Public Function GetItemImage(ByVal control As IRibbonControl, ByVal index As Integer) As Bitmap
        Dim imageId As String = KindleTemplateHelper.getAssetForStyle(GetItemId(control, index), currentTemplate)
        Return KindleAddInUtility.getImage(imageId)
    End Function

    ''' <summary>
    ''' Returns whatever Macros.getElement reports for the current element, used as the label text.
    ''' </summary>
    Public Function getCurrentElement(ByVal control As IRibbonControl) As String
        Return Macros.getElement()
    End Function

    ''' <summary>
    ''' Uses the same order as GetItemId, so index n gets the tip for the nth style; an unknown
    ''' control is reported and gets an empty string.
    ''' </summary>
    Public Function GetItemScreenTip(ByVal control As IRibbonControl, ByVal index As Integer) As String
        Dim returnItem As String = ""
        Select Case control.Id
            Case "TitlePageElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SCREEN_TIP_BOOK_TITLE, Common.SCREEN_TIP_BOOK_SUBTITLE, _
                                    Common.SCREEN_TIP_AUTHOR_NAME, Common.SCREEN_TIP_PART_TITLE, _
                                    Common.SCREEN_TIP_PART_SUBTITLE)
            Case "BookStartandEndElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SCREEN_TIP_PAGE_TITLE, Common.SCREEN_TIP_FIRST_PARAGRAPH, _
                                    Common.SCREEN_TIP_OPENING_QUOTE, Common.SCREEN_TIP_OPENING_QUOTE_CREDIT, _
                                    Common.SCREEN_TIP_DEDICATION, Common.SCREEN_TIP_COPYRIGHT_TEXT)
            Case "BookBodyElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SCREEN_TIP_CHAPTER_TITLE, Common.SCREEN_TIP_CHAPTER_SUBTITLE, _
                                    Common.SCREEN_TIP_CHAPTER_FIRST_PARAGRAPH, Common.SCREEN_TIP_BLOCK_QUOTE, _
                                    Common.SCREEN_TIP_POEM, Common.SCREEN_TIP_CHAPTER_QUOTE, _
                                    Common.SCREEN_TIP_SUBCHAPTERTITLE, Common.SCREEN_TIP_SEPARATOR)
            Case Else
                Macros.styleNotFound("GalleryItem " + control.Id)
        End Select
        Return returnItem
    End Function

    ''' <summary>
    ''' Parallel to GetItemScreenTip with the longer super tip texts; the argument order must stay
    ''' aligned with GetItemId.
    ''' </summary>
    Public Function GetItemSuperTip(ByVal control As IRibbonControl, ByVal index As Integer) As String
        Dim returnItem As String = ""
        Select Case control.Id
            Case "TitlePageElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SUPER_TIP_BOOK_TITLE, Common.SUPER_TIP_BOOK_SUBTITLE, _
                                    Common.SUPER_TIP_AUTHOR_NAME, Common.SUPER_TIP_PART_TITLE, _
                                    Common.SUPER_TIP_PART_SUBTITLE)
            Case "BookStartandEndElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SUPER_TIP_PAGE_TITLE, Common.SUPER_TIP_FIRST_PARAGRAPH, _
                                    Common.SUPER_TIP_OPENING_QUOTE, Common.SUPER_TIP_OPENING_QUOTE_CREDIT, _
                                    Common.SUPER_TIP_DEDICATION, Common.SUPER_TIP_COPYRIGHT_TEXT)
            Case "BookBodyElementsGallery"
                returnItem = Choose(index + 1, _
                                    Common.SUPER_TIP_CHAPTER_TITLE, Common.SUPER_TIP_CHAPTER_SUBTITLE, _
                                    Common.SUPER_TIP_CHAPTER_FIRST_PARAGRAPH, Common.SUPER_TIP_BLOCK_QUOTE, _
                                    Common.SUPER_TIP_POEM, Common.SUPER_TIP_CHAPTER_QUOTE, _
                                    Common.SUPER_TIP_SUBCHAPTERTITLE, Common.SUPER_TIP_SEPARATOR)
            Case Else
                Macros.styleNotFound("GalleryItem " + control.Id)
        End Select
        Return returnItem
    End Function

    ''' <summary>
    ''' Unlike gallery items, the control's own id is the style key passed to getAssetForStyle, so
    ''' it must be a key that helper recognises.
    ''' </summary>
    Public Function GetSeparatorImage(ByVal control As IRibbonControl) As Bitmap
        Dim imageId As String = KindleTemplateHelper.getAssetForStyle(control.Id, currentTemplate)
        Return KindleAddInUtility.getImage(imageId)
    End Function

    ''' <summary>
    ''' Searches the manifest resource names without regard to case and reads the first match as
    ''' text. It returns Nothing when no name matches, and also for an empty manifest.
    ''' </summary>
    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Integer
        For i = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                ' The Using block disposes the reader and its stream once the text is read,
                ' including on the early Return.
                Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        Return Nothing
    End Function
End Class
