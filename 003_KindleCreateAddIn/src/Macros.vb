' Word ribbon macros that restyle paragraphs, insert separators, section breaks, building blocks,
' headers and footers, and switch the active document's attached template, trim size, margins and
' gutter. Most public entry points get the application, document and selection from
' KindleAddInUtility, return early when one is Nothing, and wrap their edits in a custom
' UndoRecord so the user can undo them as one step. Errors are mostly handled with On Error GoTo
' PROC_ERR, where a non-blank Err.Description goes to MetricManager.logMetric. Values that depend
' on the template (drop-cap font and distance, separator symbol) are looked up from the attached
' template's name, and margins are looked up from the trim size. Kindle_Tab holds shared state:
' the book flag that setGutter checks, the current template and trim size, and the
' style-formatting flag that getElement sets.
Imports System.Diagnostics
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports NLog
Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word

Public Module Macros

    ''' <summary>
    ''' Reports a missing style under a metric name that includes the style, e.g. a style X gives
    ''' "StyleNotFound-X", with an empty value.
    ''' </summary>
    Public Sub styleNotFound(ByVal styleName As String)
        MetricManager.logMetric("StyleNotFound-" + styleName, "")
    End Sub

    ''' <summary>
    ''' Walks the keys of an untyped collection that is indexed by key, and returns the key with the
    ''' largest count. A key replaces the current best only when its count is strictly greater, so
    ''' on a tie the first key reached wins. With counts {10.5:3, 12:5, 14:5} the result is 12. An
    ''' empty collection, or one whose counts are all zero or below, returns 0. After an error the
    ''' function reaches End Function without a Return, so the Single result is its default, 0.
    ''' </summary>
    Private Function getKeyWithMaxValue(ByVal aHash) As Single
        On Error GoTo PROC_ERR
        Dim maxCount As Integer = 0
        Dim maxKey As Single = 0.0
        Dim loopValue

        For Each loopValue In aHash
            If aHash(loopValue) > maxCount Then
                maxCount = aHash(loopValue)
                maxKey = loopValue
            End If
        Next
        ' Returning here keeps the success path from falling into the error label below.
        Return maxKey

' The loop path returns above, so this label is reached only after a runtime error.
PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Function

    'This function makes line spacing normal by setting line spacing in points to 1 line.
    Private Sub normaliseLineSpacing()

        On Error GoTo PROC_ERR

        Dim objDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        Dim wordApp As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()

        ' Setting Format on the whole Paragraphs collection changes every paragraph at once.
        ' LinesToPoints converts Common.LINE_SPACE lines into the point value that LineSpacing
        ' takes.
        objDoc.Paragraphs.Format.LineSpacing = wordApp.LinesToPoints(Common.LINE_SPACE)

' This label is reached both after success and after an error. The blank-description test stops
' the success path from reporting anything.
PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    'This function does spell check and apply any configured private dictionaries. (Alt+F7)
    Private Sub spellCheck(ByRef ActiveDocument As Microsoft.Office.Interop.Word.Document)
        ' Starts Word's spelling check over the whole document, not just the selection.
        With ActiveDocument
            .CheckSpelling()
        End With
    End Sub

    ''' <summary>
    ''' Inserts a next-page section break at the selection, so the text after it starts a new
    ''' section on a new page. The public parameterless insertSectionBreak further down reaches this
    ''' overload through insertSectionBreakForBuildingBlock.
    ''' </summary>
    Private Sub insertSectionBreak(ByRef selection As Microsoft.Office.Interop.Word.Selection)
        With selection
            .InsertBreak(Microsoft.Office.Interop.Word.WdBreakType.wdSectionBreakNextPage)
        End With
    End Sub

    ''' <summary>
    ''' Any Unicode whitespace counts as empty, and characters 12 and 13 are named as well: these
    ''' are the codes Word uses in range text for page or section breaks and for paragraph marks.
    ''' </summary>
    Private Function isEmpty(ByVal ch As Char) As Boolean
        Return Char.IsWhiteSpace(ch) Or ch = ChrW(12) Or ch = ChrW(13)
    End Function

    ''' <summary>
    ''' Walks backwards from the selection and deletes each whitespace, break or paragraph-mark
    ''' character in front of it. It stops at the first other character, or at the document start,
    ''' where Previous returns Nothing.
    ''' </summary>
    Private Sub deleteEmptyCharacters(ByRef selection As Microsoft.Office.Interop.Word.Selection)
        Dim prev, rngPrev As Microsoft.Office.Interop.Word.Range

        On Error GoTo PROC_ERR

        ' Previous of the selection's first character is the character just before the selection.
        prev = selection.Characters.First.Previous

        ' CType of the one-character range text to Char takes that character for the isEmpty test.
        While Not IsNothing(prev) AndAlso isEmpty(CType(prev.Text, Char))
            ' The neighbour is read before Delete, so the walk can carry on from it after the
            ' current range is removed.
            rngPrev = prev.Previous
            prev.Delete()
            prev = rngPrev
        End While

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Deletes whitespace characters from the start of a paragraph, walking forward. Unlike
    ''' deleteEmptyCharacters it uses only Char.IsWhiteSpace. It stops at the first non-whitespace
    ''' character, or when Next returns Nothing.
    ''' </summary>
    Private Sub deleteEmptyCharactersAtTop(ByRef para As Microsoft.Office.Interop.Word.Paragraph)

        On Error GoTo PROC_ERR

        Dim curRng As Microsoft.Office.Interop.Word.Range
        curRng = para.Range.Characters.First

        While Not IsNothing(curRng)
            If Not Char.IsWhiteSpace(CType(curRng.Text, Char)) Then
                Exit While
            End If
            ' Next is read before Delete for the same reason as in deleteEmptyCharacters.
            Dim nextRange As Microsoft.Office.Interop.Word.Range = curRng.Next
            curRng.Delete()
            curRng = nextRange
        End While

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    Private Sub deletePreviousBreaksAndInsertSectionBreak(ByRef selection As Microsoft.Office.Interop.Word.Selection, ByRef ActiveDocument As Microsoft.Office.Interop.Word.Document)
        ' Clears the blank and break characters in front of the cursor first. The start test below
        ' therefore sees where the real preceding text ends.
        deleteEmptyCharacters(selection)

        ' If the selection now starts where the document starts, nothing comes before it, and a
        ' next-page break here would only push the text onto a second page.
        If ActiveDocument.Range().Start = selection.Start Then
            'Do not insert section break in case of top of the document
        Else
            'if there is text before then insert the text
            selection.TypeParagraph()
            ' The paragraph mark typed just before this keeps the preceding text in its own
            ' paragraph on the earlier page.
            insertSectionBreak(selection)
        End If
    End Sub

    ''' <summary>
    ''' Turns off the drop cap on each selected paragraph and sets its distance from text to zero
    ''' inches. It does nothing when the first selected paragraph begins with whitespace.
    ''' </summary>
    Private Sub removeDropCap(ByVal selection As Microsoft.Office.Interop.Word.Selection)
        Dim startParaText As Microsoft.Office.Interop.Word.Range

        On Error GoTo PROC_ERR

        startParaText = selection.Paragraphs(1).Range.Characters.First()

        ' A first paragraph that begins with whitespace, including an empty one that holds only
        ' its paragraph mark, causes the whole selection to be left as it is.
        If Not IsNothing(startParaText) And Char.IsWhiteSpace(CType(startParaText.Text, Char)) Then
            Exit Sub
        End If

        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        ' Paragraphs are indexed from 1 in the Word object model, so the loop runs from 1 to Count
        ' inclusive.
        For i As Integer = 1 To selection.Paragraphs.Count
            Dim dropCap As Microsoft.Office.Interop.Word.DropCap = selection.Paragraphs(i).DropCap
            With dropCap
                .Position = Microsoft.Office.Interop.Word.WdDropPosition.wdDropNone
                .DistanceFromText = wordApplication.InchesToPoints(0.00)
            End With
        Next

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Reduces the attached template name with KindleTemplateHelper and asks it for that template's
    ''' drop-cap font. If an error occurs, the font stays Nothing and is still returned after the
    ''' error is reported.
    ''' </summary>
    Private Function getDropCapFontName(ByVal attachedTemplate As String) As String
        Dim templateName As String
        Dim dropCapFontname As String

        On Error GoTo PROC_ERR

        templateName = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(attachedTemplate)
        dropCapFontname = KindleTemplateHelper.getDropCapFont(templateName)

' Both paths pass through this label, and the Return after it serves success and failure alike.
PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
        Return dropCapFontname
    End Function

    ''' <summary>
    ''' Returns the template's drop-cap distance from text. applyDropCap passes this value to
    ''' InchesToPoints, so it is in inches. An error leaves it at 0.
    ''' </summary>
    Private Function getDropCapDistance(ByVal attachedTemplate As String) As Single
        Dim templateName As String
        Dim dropCapDistance As Single

        On Error GoTo PROC_ERR

        templateName = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(attachedTemplate)
        dropCapDistance = KindleTemplateHelper.getDropCapDistanceFromText(templateName)

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
        Return dropCapDistance
    End Function

    ''' <summary>
    ''' Returns the separator character code for the attached template. There is no error handler
    ''' here, so a failure is raised in insertSeparator and handled by its PROC_ERR.
    ''' </summary>
    Private Function getSeparatorCharFromTemplate(ByVal attachedTemplateName As String) As Integer
        Dim templateName As String
        templateName = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(attachedTemplateName)
        Return KindleTemplateHelper.getSeparatorNumber(templateName)
    End Function

    ''' <summary>
    ''' Looks only at the first paragraph of the selection. If that paragraph still has text after
    ''' Trim removes its whitespace and paragraph mark, the result is True. Later paragraphs are not
    ''' read.
    ''' </summary>
    Public Function checkSelectionContainsText(ByVal selection As Microsoft.Office.Interop.Word.Selection) As Boolean
        'Checks if selection contains text
        Dim selectionText As String = selection.Paragraphs(1).Range.Text.Trim()
        Return Not selectionText.Equals("")

    End Function

    ''' <summary>
    ''' Returns the display name of the style shared by all selected paragraphs. It returns
    ''' "Multiple elements" when the styles differ, or Nothing when there is no selection. On the
    ''' single-style path it also sets Kindle_Tab.isCurrentStyleFormatted. The early returns leave
    ''' that flag unchanged.
    ''' </summary>
    Public Function getElement() As String

        On Error GoTo PROC_ERR

        Dim element As String = Nothing
        Dim tempElement As String = Nothing
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        If (IsNothing(selection)) Then
            Return element
        End If

        'Multiple element selection
        Dim paragraphs As Microsoft.Office.Interop.Word.Paragraphs = selection.Paragraphs

        If (paragraphs.Count > 0) Then
            Dim paragraph As Microsoft.Office.Interop.Word.Paragraph
            Dim style As Microsoft.Office.Interop.Word.Style

            ' The first paragraph's style name is the reference that every selected paragraph, the
            ' first included, is compared against by NameLocal.
            style = paragraphs(1).Style
            tempElement = style.NameLocal

            Dim styleLocalName As String

            For Each paragraph In paragraphs
                style = paragraph.Style
                styleLocalName = style.NameLocal

                ' This early Return skips both the name mapping and the isCurrentStyleFormatted
                ' update.
                If (styleLocalName <> tempElement) Then
                    Return "Multiple elements"
                End If
            Next
        End If

        ' Each listed style name maps to a display label. Any name that is not listed falls to
        ' Case Else and is shown as default body text.
        Select Case tempElement

            Case StyleConstants.KBOOK_TITLE
                element = "Book Title"

            Case StyleConstants.KBOOK_SUBTITLE
                element = "Book Subtitle"

            Case StyleConstants.KAUTHOR_NAME
                element = "Author Name"

            Case StyleConstants.KDEDICATION
                element = "Dedication Text"

            Case StyleConstants.KOPENING_QUOTE
                element = "Opening quote"

            Case StyleConstants.KOPENING_QUOTE_CREDIT
                element = "Opening quote credit"

            Case StyleConstants.KCHAPTER_QUOTE
                element = "Chapter quote"

            Case StyleConstants.KCOPYRIGHT_TEXT
                element = "Copyright Text"

            Case StyleConstants.KPAGE_TITLE
                element = "Other Page Title"

            Case StyleConstants.KFIRST_PARAGRAPH
                element = "First Paragraph"

            Case StyleConstants.KCHAPTER_TITLE
                element = "Chapter Title"

            Case StyleConstants.KCHAPTER_SUBTITLE
                element = "Chapter Subtitle"

            ' This case matches a literal style name instead of a StyleConstants entry.
            Case "KChapterEpigraph"
                element = "Chapter Epigraph"

            Case StyleConstants.KSEPARATOR
                element = "Separator"

            Case StyleConstants.KBLOCK_QUOTE
                element = "Block Quote"

            Case StyleConstants.KSUBCHAPTER_TITLE
                element = "Subchapter Title"

            Case StyleConstants.KPART_TITLE
                element = "Part Title"

            Case StyleConstants.KPART_SUBTITLE
                element = "Part Subtitle"

            Case StyleConstants.KPOEM
                element = "Poem"

            Case StyleConstants.KCHAPTER_FIRST_PARAGRAPH
                element = "Chapter First Paragraph"

            Case Else
                element = "Body Text [Default]"

        End Select

        ' Direct formatting is checked only for the listed styles other than Separator. For
        ' example, a selection in the chapter title style is compared with that style by
        ' hasFormatting, while body text and separators always set the flag to False.
        If (element <> "Body Text [Default]" And element <> "Separator") Then
            Kindle_Tab.isCurrentStyleFormatted = hasFormatting(selection, tempElement)
        Else
            Kindle_Tab.isCurrentStyleFormatted = False
        End If

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
        Return element
    End Function

    ''' <summary>
    ''' Applies a named style to the selected paragraphs as one undo step. Drop caps are cleared
    ''' first, StyleApplicationHelper applies the style, and the chapter-first-paragraph style then
    ''' gets a drop cap again through applyDropCap.
    ''' </summary>
    Public Sub applyStyle(ByVal styleName As String)
        Dim undoActiveSection As UndoRecord
        Dim wordApplication As Microsoft.Office.Interop.Word.Application

        On Error GoTo PROC_ERR

        ' The metric name carries the style, e.g. style X gives METRIC_STYLE_APPLICATION followed
        ' by "-X".
        MetricManager.logMetric(Common.METRIC_STYLE_APPLICATION + "-" + styleName, "")
        wordApplication = KindleAddInUtility.GetApplicationObject()

        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        If (IsNothing(selection)) Then
            Exit Sub
        End If

        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        ' Every edit made until EndCustomRecord joins this record, so one Undo reverts all of
        ' them. Each path that leaves after StartCustomRecord has to end the record.
        undoActiveSection = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(KindleAddInUtility.getCommonName(styleName))

        removeDropCap(selection)
        Dim helper As New StyleApplicationHelper(wordApplication, activeDoc, selection)
        helper.applyStyleToSelectedParagraphs(styleName)

        If (StyleConstants.KCHAPTER_FIRST_PARAGRAPH.Equals(styleName)) Then
            ' applyDropCap gets the selection again itself and works only on the first selected
            ' paragraph.
            applyDropCap()
        End If

        undoActiveSection.EndCustomRecord()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
            ' An error after StartCustomRecord skipped its end, so the record is closed here.
            If Not IsNothing(undoActiveSection) Then undoActiveSection.EndCustomRecord()
        End If
    End Sub

    ''' <summary>
    ''' Works like applyStyle, and also moves the styled paragraphs onto a new page. It applies the
    ''' style, puts the cursor at the start of the first styled paragraph, and clears the blank
    ''' characters before it. Unless the cursor is at the document start, it then adds a paragraph
    ''' mark and a next-page section break. Finally it applies the style a second time.
    ''' </summary>
    Public Sub applyStyleWithBreaks(ByVal styleName As String)
        Dim undoActiveSection As UndoRecord
        Dim firstPara As Range
        Dim wordApplication As Microsoft.Office.Interop.Word.Application

        On Error GoTo PROC_ERR

        MetricManager.logMetric(Common.METRIC_STYLE_APPLICATION + "-" + styleName, "")
        wordApplication = KindleAddInUtility.GetApplicationObject()

        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()

        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        If (IsNothing(selection)) Then
            Exit Sub
        End If

        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        undoActiveSection = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(KindleAddInUtility.getCommonName(styleName))

        removeDropCap(selection)
        Dim helper As New StyleApplicationHelper(wordApplication, activeDoc, selection)
        helper.applyStyleToSelectedParagraphs(styleName)

        ' Collapsing the first paragraph's range to its start and selecting it puts the cursor in
        ' front of the styled text. deletePreviousBreaksAndInsertSectionBreak expects the cursor
        ' there.
        firstPara = selection.Paragraphs.Item(1).Range
        firstPara.Collapse(WdCollapseDirection.wdCollapseStart)
        firstPara.Select()

        Call deletePreviousBreaksAndInsertSectionBreak(selection, activeDoc)

        ' The style is applied a second time after the break is inserted. The helper was built on
        ' the same live selection object, which now sits in the paragraph after the break.
        helper.applyStyleToSelectedParagraphs(styleName)

        undoActiveSection.EndCustomRecord()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Starts the previewer executable from getKPRPath, with the current file path as its single
    ''' argument. If the executable path is Nothing, it shows MSG_KPR_NOT_INSTALLED and reports
    ''' PreviewUnavailable. If the file path is Nothing, it just ends the undo record.
    ''' </summary>
    Public Sub launchKindlePreviewer()
        On Error GoTo PROC_ERR

        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        ' The metric name includes the attached template's name, passed through
        ' getTemplateNameWithoutVersion.
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-PreviewLaunched-Template-" + KindleAddInUtility.getTemplateNameWithoutVersion(KindleAddInUtility.GetActiveDocument().AttachedTemplate.Name), "")

        ' This undo record wraps no document edits. Every exit path below ends it before leaving.
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord("Launch KPR")
        Dim kprPath As String = KindleAddInUtility.getKPRPath()
        If (IsNothing(kprPath)) Then
            MsgBox(Common.MSG_KPR_NOT_INSTALLED)
            MetricManager.logMetric("PreviewUnavailable", "")
            undoActiveSection.EndCustomRecord()
            Exit Sub
        End If
        Dim currentFilePath As String = KindleAddInUtility.getCurrentFilePath()
        If (IsNothing(currentFilePath)) Then
            undoActiveSection.EndCustomRecord()
            Exit Sub
        End If

        ' Both paths are wrapped in double quotes (character 34), so a path that contains spaces
        ' stays a single command-line argument.
        Dim quote As String = Chr(34)
        Dim ShellExe As String = quote + kprPath + quote + " " + quote + currentFilePath + quote
        ' Shell starts the process and returns straight away, with its window shown normally and
        ' given focus. The process id it returns is not used.
        Shell(ShellExe, AppWinStyle.NormalFocus)
        undoActiveSection.EndCustomRecord()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Converts the active document in one pass. It scales fonts with ScaleFontSizeWorker,
    ''' normalises line spacing, reports the time taken, and flags the document as a book in
    ''' Kindle_Tab. It then sets margins, template and gutter for the trim size, and finally clears
    ''' the undo history.
    ''' </summary>
    Public Sub convertForKindle(ByVal template As String, ByVal trimSize As String)
        Dim wordApplication As Microsoft.Office.Interop.Word.Application
        ' The start time is taken before any work is done. The metric below is reported before
        ' initializeTemplate runs, so it covers font scaling and line spacing only.
        Dim startTimeForOptimization As Date = Now

        On Error GoTo PROC_ERR

        MetricManager.logMetric("OptimizeToKindle", "")
        wordApplication = KindleAddInUtility.GetApplicationObject()
        Dim undoActiveSection As UndoRecord

        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        undoActiveSection = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(Common.GET_STARTED)


        'Start Font scaling
        Dim scaleWorker As ScaleFontSizeWorker = New ScaleFontSizeWorker()
        scaleWorker.startScaling()

        'Normalise line spacing
        normaliseLineSpacing()

        'Log custom metrics
        MetricManager.logMetric("TimeForOptimization", (Now.Subtract(startTimeForOptimization).TotalMilliseconds).ToString() + ":u=ms")
        ' The book flag has to be set before initializeTemplate, because setGutter changes the
        ' gutter only when getIsKindleBook returns True.
        Kindle_Tab.setIsKindleBook(True)

        initializeTemplate(template, trimSize)

        'Clear undo once we are done with the conversion 
        activeDoc.UndoClear()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
        ' Because this line comes after the label, the record is ended on both the success path
        ' and the error path.
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' Order: margins come first, taken from the trim size's map entry or from the default size's
    ''' entry. The template file for the type and size is attached next. The gutter is set last,
    ''' with its alert turned off.
    ''' </summary>
    Private Sub initializeTemplate(ByVal template As String, ByVal trimSize As String)
        Dim pageMargin As PageMargin = getPageMarginFromPageSizeToPageMarginMap(trimSize)
        applyPageMargin(pageMargin)
        applyTemplate(template, trimSize)
        setGutter(Not Common.SHOW_GUTTER_CHANGE_ALERT_MESSAGE) 'Do not show alert message as we want to prevent unnecessary user alert messages during initial conversion
    End Sub

    ''' <summary>
    ''' Sets the whole document's gutter to getGutterValue, but only when the gutter differs and the
    ''' document is flagged as a book. It first tries one PageSetup over a range that spans the
    ''' whole document. If that raises COMException, it sets each section's PageSetup in turn
    ''' instead.
    ''' </summary>
    Public Sub setGutter(ByVal isAlertNeeded As Boolean)
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim gutterValue As Double = KindleAddInUtility.getGutterValue()

        ' Handle change of gutter value for the book only in case of Kindle book if user changes it
        If (Not (doc.PageSetup.Gutter = gutterValue) AndAlso Kindle_Tab.getIsKindleBook()) Then
            If (isAlertNeeded) Then
                MsgBox(Common.GUTTER_CHANGE_MESSAGE)
            End If
            Try
                Dim targetRange As Word.Range = doc.Range(0, doc.Content.End)
                ' With hasFallback set to True, configureGutter raises a COMException on failure,
                ' which sends control to the per-section catch below.
                configureGutter(gutterValue, targetRange.PageSetup, True)
            Catch ex As COMException
                ' Word throws an exception in previewer if we try to access document range for gutter setting
                For Each section As Section In doc.Sections
                    ' With hasFallback set to False, a failure raises a plain Exception. The
                    ' sibling Catch below does not catch an exception thrown inside another Catch
                    ' block, so it leaves setGutter.
                    configureGutter(gutterValue, section.PageSetup, False)
                Next
            Catch ex As Exception
                ' This catch handles failures of the whole-document attempt that are not COM
                ' exceptions.
                MetricManager.logMetric("ERROR", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the gutter on one PageSetup. A COMException from Word is turned into a new COMException
    ''' when the caller has a fallback, and into a plain Exception when it does not. The caller's
    ''' catch clauses use this to tell the two stages apart. The new exceptions carry no message
    ''' from Word's error.
    ''' </summary>
    Public Sub configureGutter(ByVal gutterValue As Double, ByVal pageSetUp As Word.PageSetup, ByVal hasFallback As Boolean)
        Try
            pageSetUp.Gutter = gutterValue
        Catch ex As COMException
            If (hasFallback) Then
                Throw New COMException
            Else
                Throw New Exception
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Switches the template type and keeps the current trim size when KTemplateTrimSize supports
    ''' it; otherwise it uses Common.DEFAULT_PAGE_SIZE. Margins and gutter are not touched here.
    ''' </summary>
    Public Sub applyTemplateType(ByVal templateType As String)
        Dim wordApplication As Microsoft.Office.Interop.Word.Application
        Dim templateName As String

        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        wordApplication = KindleAddInUtility.GetApplicationObject()
        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        ' The name is read before applyTemplate, so the metric names the old template and then the
        ' new type, e.g. "-TemplateChange-A-B".
        templateName = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(activeDoc.AttachedTemplate.Name)
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(Common.THEME_CHANGE)
        Dim pageSize As String = KindleAddInUtility.getPageSize(activeDoc)
        If (KTemplateTrimSize.isTrimSizeSupported(pageSize)) Then
            applyTemplate(templateType, pageSize)
        Else
            applyTemplate(templateType, Common.DEFAULT_PAGE_SIZE)
        End If

        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-TemplateChange-" + templateName + "-" + templateType, "")
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' Changes the trim size. It keeps the current template type, attaches that type's file for the
    ''' new size, and then applies the margins mapped to the new size. If the requested size equals
    ''' the current one, it ends the undo record and returns without changing anything.
    ''' </summary>
    Public Sub applyPageSizeAndPageMargin(ByVal pageSize As String)
        Dim pageMargin As PageMargin
        Dim wordApplication As Microsoft.Office.Interop.Word.Application
        Dim templateName, oldPageSize As String

        wordApplication = KindleAddInUtility.GetApplicationObject()
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(Common.PAGE_SIZE_CHANGE)
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(activeDoc)) Then
            undoActiveSection.EndCustomRecord()
            Exit Sub
        End If

        oldPageSize = KindleAddInUtility.getPageSize(activeDoc)
        If (oldPageSize = pageSize) Then
            undoActiveSection.EndCustomRecord()
            Exit Sub
        End If

        templateName = activeDoc.AttachedTemplate.Name
        ' The template name is reduced from the attached file name, so the type stays the same and
        ' only the size part of the file changes.
        applyTemplate(KindleTemplateHelper.getTemplateNameFromAttachedTemplate(templateName), pageSize)
        pageMargin = getPageMarginFromPageSizeToPageMarginMap(pageSize)
        applyPageMargin(pageMargin)
        ' The metric records both sizes in order, e.g. "-TrimSizeChange-OLD-NEW".
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-TrimSizeChange-" + oldPageSize + "-" + pageSize, "")
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' Applies a PageMargin to the whole document in the same two stages as setGutter: one
    ''' PageSetup over the full range first, then each section's PageSetup if Word raises
    ''' COMException. Unlike setGutter it runs whatever the book flag is.
    ''' </summary>
    Public Sub applyPageMargin(ByVal pageMargin As PageMargin)

        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim targetRange As Word.Range = doc.Range(0, doc.Content.End)
        Try
            configurePageSetUp(pageMargin, targetRange.PageSetup, True)
        Catch ex As COMException
            ' Word throws an exception in previewer if we try to access document range for page setup
            For Each section As Section In doc.Sections
                ' A failure in this per-section stage raises a plain Exception that leaves
                ' applyPageMargin without being reported here.
                configurePageSetUp(pageMargin, section.PageSetup, False)
            Next
        Catch ex As Exception
            MetricManager.logMetric("ERROR", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each margin, the header and footer distances, and the page width and height from the
    ''' PageMargin. Each value is in inches and is converted to points, e.g. an inner margin of 0.75
    ''' in becomes 54 points. Mirror margins are turned on last. A COMException partway through
    ''' leaves the properties already written in place, and it is raised again in the same way as in
    ''' configureGutter.
    ''' </summary>
    Public Sub configurePageSetUp(ByVal pageMargin As PageMargin, ByVal pageSetUp As Word.PageSetup, ByVal hasFallback As Boolean)
        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        Try
            With pageSetUp
                'Page sizes in word is set in points. Points = Inches * 72
                'With mirror margins Word takes the left margin as the inner margin
                .LeftMargin = wordApplication.InchesToPoints(CType(pageMargin.innerMargin, Single))

                'and the right margin as the outer margin
                .RightMargin = wordApplication.InchesToPoints(CType(pageMargin.outerMargin, Single))

                'Top margin is top margin
                .TopMargin = wordApplication.InchesToPoints(CType(pageMargin.topMargin, Single))

                'Bottom margin is bottom margin
                .BottomMargin = wordApplication.InchesToPoints(CType(pageMargin.bottomMargin, Single))

                'Header Margin
                .HeaderDistance = wordApplication.InchesToPoints(CType(pageMargin.headerDistance, Single))

                'Footer Margin
                .FooterDistance = wordApplication.InchesToPoints(CType(pageMargin.footerDistance, Single))

                'Page width
                .PageWidth = wordApplication.InchesToPoints(CType(pageMargin.pageWidth, Single))

                'Page Height
                .PageHeight = wordApplication.InchesToPoints(CType(pageMargin.pageHeight, Single))

                'Mirror margin for even odd pages
                .MirrorMargins = True
            End With
        Catch ex As COMException
            If (hasFallback) Then
                Throw New COMException
            Else
                Throw New Exception
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the margins for a trim size. If that size has no entry, the DEFAULT_PAGE_SIZE entry
    ''' is used instead. The result is Nothing when the map is Nothing or holds neither key.
    ''' </summary>
    Public Function getPageMarginFromPageSizeToPageMarginMap(ByVal pageSize As String) As PageMargin
        Dim pageSizeToPageMarginMap As Dictionary(Of String, PageMargin) = PageMarginParser.pageSizeToPageMarginMap
        Dim pageMargin As PageMargin = Nothing
        If IsNothing(pageSizeToPageMarginMap) Then
            Return pageMargin
        End If
        If pageSizeToPageMarginMap.ContainsKey(pageSize) Then
            pageMargin = pageSizeToPageMarginMap(pageSize)
        ElseIf pageSizeToPageMarginMap.ContainsKey(Common.DEFAULT_PAGE_SIZE) Then
            pageMargin = pageSizeToPageMarginMap(Common.DEFAULT_PAGE_SIZE)
        End If
        Return pageMargin
    End Function

    ''' <summary>
    ''' Gives the first selected paragraph a normal drop cap of LINES_TO_DROP lines, using the
    ''' attached template's drop-cap font and distance. A selection that is an inline shape is
    ''' skipped. Leading whitespace is deleted first, and a paragraph with no text left gets no drop
    ''' cap.
    ''' </summary>
    Public Sub applyDropCap()
        Dim font As String
        Dim templateName As String
        Dim linesToDrop As Integer
        Dim wordApplication As Microsoft.Office.Interop.Word.Application

        On Error GoTo PROC_ERR

        wordApplication = KindleAddInUtility.GetApplicationObject()
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        If (IsNothing(selection)) Then
            Exit Sub
        End If

        If (selection.Type = WdSelectionType.wdSelectionInlineShape) Then
            Exit Sub
        End If

        linesToDrop = Common.LINES_TO_DROP

        ' Deleting the leading whitespace makes the first visible character the one that is
        ' dropped.
        deleteEmptyCharactersAtTop(selection.Paragraphs(1))

        ' If nothing but whitespace and the paragraph mark is left, there is no letter to drop.
        If (selection.Paragraphs(1).Range.Text.Trim() = "") Then
            Exit Sub
        End If

        ' templateName holds the full attached template name. getDropCapDistance reduces it with
        ' KindleTemplateHelper itself.
        templateName = activeDoc.AttachedTemplate.Name
        font = getDropCapFontName(activeDoc.AttachedTemplate.Name)
        With selection.Paragraphs(1).DropCap
            .Enable()
            .Position = Microsoft.Office.Interop.Word.WdDropPosition.wdDropNormal
            .LinesToDrop = linesToDrop
            .FontName = font
            ' The distance is in inches, e.g. 0.1 becomes 7.2 points.
            .DistanceFromText = wordApplication.InchesToPoints(getDropCapDistance(templateName))
        End With

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Inserts a next-page section break at the cursor as one undo step named INSERT_SECTION_BREAK.
    ''' </summary>
    Public Sub insertSectionBreak()
        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(Common.INSERT_SECTION_BREAK)
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        insertSectionBreakForBuildingBlock(selection)
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' Puts a line of three template-specific symbols, styled KSEPARATOR, into its own empty
    ''' paragraph at the cursor. It then moves the cursor down to the next paragraph.
    ''' </summary>
    Public Sub insertSeparator()
        Dim atEndOfDocument As Boolean
        Dim asciiCode As Integer
        Dim undoActiveSection As UndoRecord
        Dim wordApplication As Microsoft.Office.Interop.Word.Application

        On Error GoTo PROC_ERR

        MetricManager.logMetric(Common.METRIC_STYLE_APPLICATION + "-" + StyleConstants.KSEPARATOR, "")

        wordApplication = KindleAddInUtility.GetApplicationObject()
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()

        If (IsNothing(wordApplication)) Then
            Exit Sub
        End If

        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If

        If (IsNothing(selection)) Then
            Exit Sub
        End If

        undoActiveSection = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord("Separator")

        'True if at end of doc
        If (selection.Start = activeDoc.Range().End - 1) Then
            atEndOfDocument = True
        End If

        'False if at the beginning of the document
        If (selection.Start <> selection.Paragraphs.Item(1).Range.Start) Then
            selection.TypeParagraph()
        End If

        'Ensure cursor is in empty paragraph
        If (selection.Paragraphs.Item(1).Range.Start <> selection.Paragraphs.Item(1).Range.End - 1) Then 'Check if the paragraph is empty (Word ends an empty paragraph with Chr(13))
            selection.TypeParagraph()
            selection.MoveUp(WdUnits.wdParagraph, 1)
        End If

        'Apply Separator style
        applyStyle(StyleConstants.KSEPARATOR)

        'Insert template specific separator symbols. This is to support symbol font
        asciiCode = getSeparatorCharFromTemplate(activeDoc.AttachedTemplate.Name)

        'Insert the separator symbol three times.
        selection.InsertSymbol(asciiCode, , True)
        selection.InsertSymbol(asciiCode, , True)
        selection.InsertSymbol(asciiCode, , True)

        ' At the end of the document no paragraph follows the separator, so one is typed for the
        ' MoveDown below to land in.
        If (atEndOfDocument) Then
            selection.TypeParagraph()

        End If

        ' Moves the cursor one paragraph down, past the separator.
        selection.MoveDown(WdUnits.wdParagraph, 1)

        undoActiveSection.EndCustomRecord()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Opens the guide PDF from the program folder with the shell's default handler for its file
    ''' type. If the file is missing, the error goes to PROC_ERR.
    ''' </summary>
    Public Sub showUserGuide()
        'Open the User guide pdf
        On Error GoTo PROC_ERR

        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-ShowUserGuide", "")
        Dim docPath As String = IO.Path.Combine(KindleAddInUtility.getProgramFolder(), Common.GUIDE_PDF)
        System.Diagnostics.Process.Start(docPath)
PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Opens the sample document from the program folder with the shell's default handler, in the
    ''' same way as showUserGuide.
    ''' </summary>
    Public Sub showSample()

        On Error GoTo PROC_ERR
        'Open the sample doc
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-ShowSampleDoc", "")
        Dim docPath As String = IO.Path.Combine(KindleAddInUtility.getProgramFolder(), Common.SAMPLE_DOCX)
        System.Diagnostics.Process.Start(docPath)

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub
    ''' <summary>
    ''' Shows the About dialog modally; the call returns when the user closes it.
    ''' </summary>
    Public Sub showAboutBox()
        On Error GoTo PROC_ERR
        'Open about box
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-AboutBox", "")

        Dim aboutBoxDialog As New AboutBoxForm()
        aboutBoxDialog.ShowDialog()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    ''' <summary>
    ''' Makes one pass over the document's paragraphs. It collects the author name from the first
    ''' run of consecutive author paragraphs, the book title from the first run of consecutive title
    ''' paragraphs, and the section and page of the first page or chapter title. For example, two
    ''' adjacent author paragraphs A and B give A, the join string, then B. A later author paragraph
    ''' after other text only marks the name as complete. The ByRef outputs keep the values the
    ''' caller passes in unless a match replaces them.
    ''' </summary>
    Public Sub getHeaderAndFooterText(ByRef authorName As String, ByRef bookTitle As String, ByRef startPageNumber As Integer, ByRef startSectionNumber As Integer, ByRef pageNumberStartOccurrenceFound As Boolean)
        Dim previousParagraphStyle As String = ""
        Dim paragraphStyle As String
        Dim defaultHeaderBuilt As Boolean = False
        Dim bookHeaderBuilt As Boolean = False

        Dim doc As Document = KindleAddInUtility.GetActiveDocument()

        For Each para As Paragraph In doc.Paragraphs
            Dim paraStyle As Style = para.Style

            ' A paragraph with no style ends the whole scan, and whatever has been collected so
            ' far is kept.
            If (IsNothing(paraStyle)) Then
                Exit Sub
            End If

            paragraphStyle = paraStyle.NameLocal.ToString()
            ' previousParagraphStyle holds the previous paragraph's style. An author paragraph is
            ' joined only when no name exists yet or the paragraph follows another author
            ' paragraph. Otherwise the name is marked complete.
            If (paragraphStyle = StyleConstants.KAUTHOR_NAME) Then 'Author name is prefixed to Book name
                If Not (defaultHeaderBuilt) Then
                    'Header is built partially if header contains partial style 
                    'or if the header contains more than 1 parts after the same style is merged
                    If (authorName = "" Or previousParagraphStyle = paragraphStyle) Then
                        Dim paraRange As Range = para.Range()
                        authorName = KindleAddInUtility.getConcatenatedString(authorName, paraRange.Text.Trim(), Common.AUTHOR_NAME_HEADER_JOIN_STRING)
                    Else
                        defaultHeaderBuilt = True
                    End If
                End If
            ElseIf (paragraphStyle = StyleConstants.KBOOK_TITLE) Then
                If Not (bookHeaderBuilt) Then
                    If (bookTitle = "" Or previousParagraphStyle = paragraphStyle) Then
                        Dim paraRange As Range = para.Range()
                        bookTitle = KindleAddInUtility.getConcatenatedString(bookTitle, paraRange.Text.Trim(), Common.BOOK_TITLE_HEADER_JOIN_STRING)
                    Else
                        bookHeaderBuilt = True
                    End If
                End If
            ElseIf (paragraphStyle = StyleConstants.KPAGE_TITLE Or paragraphStyle = StyleConstants.KCHAPTER_TITLE) Then
                If Not (pageNumberStartOccurrenceFound) Then
                    pageNumberStartOccurrenceFound = True
                    Dim paraRange As Range = para.Range()
                    ' Information with these constants gives the section and page where the
                    ' paragraph's range ends.
                    startSectionNumber = paraRange.Information(WdInformation.wdActiveEndSectionNumber)
                    startPageNumber = paraRange.Information(WdInformation.wdActiveEndPageNumber)
                End If
            End If

            ' The loop exits at a title or author paragraph once both texts and the start position
            ' are known, so later paragraphs are not scanned.
            If (authorName <> "" And bookTitle <> "") Then
                If (pageNumberStartOccurrenceFound) Then
                    If (paragraphStyle = StyleConstants.KBOOK_TITLE Or paragraphStyle = StyleConstants.KAUTHOR_NAME) Then
                        Exit For
                    End If
                End If
            End If
            ' This is updated last, so the comparisons above always see the style of the paragraph
            ' before the current one.
            previousParagraphStyle = paragraphStyle
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Finds the section and page of the first page or chapter title. If
    ''' pageNumberStartOccurrenceFound is already True on entry, the outputs are left unchanged.
    ''' </summary>
    Public Sub getFooterFirstOccurrence(ByRef startPageNumber As Integer, ByRef startSectionNumber As Integer, ByRef pageNumberStartOccurrenceFound As Boolean)
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim paragraphStyle As String

        ' The loop stops at the first page or chapter title. If the flag was already True on
        ' entry, it runs over every paragraph without changing anything.
        For Each para As Paragraph In doc.Paragraphs
            Dim paraStyle As Style = para.Style

            ' As in getHeaderAndFooterText, a paragraph with no style ends the scan.
            If (IsNothing(paraStyle)) Then
                Exit Sub
            End If

            paragraphStyle = paraStyle.NameLocal.ToString()
            If (paragraphStyle = StyleConstants.KPAGE_TITLE Or paragraphStyle = StyleConstants.KCHAPTER_TITLE) Then
                If Not (pageNumberStartOccurrenceFound) Then
                    pageNumberStartOccurrenceFound = True
                    Dim paraRange As Range = para.Range()
                    startSectionNumber = paraRange.Information(WdInformation.wdActiveEndSectionNumber)
                    startPageNumber = paraRange.Information(WdInformation.wdActiveEndPageNumber)
                    Exit For
                End If
            End If
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' For each section, this links the primary and even-page headers and/or footers to the
    ''' previous section and deletes their text. For headers it also turns off distinct odd and even
    ''' pages. For footers it turns off numbering restarts and sets Arabic numbering.
    ''' </summary>
    Public Sub clearExistingHeadersAndFooters(ByVal clearHeader As Boolean, ByVal clearFooter As Boolean)
        Dim primaryHeader, evenPageHeader, primaryFooter, evenPageFooter As Microsoft.Office.Interop.Word.HeaderFooter
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        For Each section As Section In doc.Sections
            If (clearHeader) Then
                primaryHeader = section.Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary)
                evenPageHeader = section.Headers(WdHeaderFooterIndex.wdHeaderFooterEvenPages)
                ' Linking to the previous section before deleting makes the sections share one
                ' header chain. insertHeader then unlinks only the section where its text should
                ' start.
                evenPageHeader.LinkToPrevious = True
                primaryHeader.LinkToPrevious = True

                evenPageHeader.Range.Delete()
                primaryHeader.Range.Delete()
                ' 0 is False in the COM interface. insertHeader later sets -1, which is True, from
                ' its start section onward.
                section.PageSetup.OddAndEvenPagesHeaderFooter = 0
            End If

            If (clearFooter) Then
                primaryFooter = section.Footers(WdHeaderFooterIndex.wdHeaderFooterPrimary)
                evenPageFooter = section.Footers(WdHeaderFooterIndex.wdHeaderFooterEvenPages)
                primaryFooter.LinkToPrevious = True
                evenPageFooter.LinkToPrevious = True

                primaryFooter.Range.Delete()
                evenPageFooter.Range.Delete()

                ' Turning off restarts means insertFooter's restart at its start section is the
                ' only one in the document.
                primaryFooter.PageNumbers.RestartNumberingAtSection = False
                primaryFooter.PageNumbers.NumberStyle = WdPageNumberStyle.wdPageNumberStyleArabic
                evenPageFooter.PageNumbers.NumberStyle = WdPageNumberStyle.wdPageNumberStyleArabic
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refreshes every table of contents in the active document. A Nothing document does nothing.
    ''' </summary>
    Public Sub updateTableOfContents()
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(doc)) Then
            Exit Sub
        End If
        For Each toc As TableOfContents In doc.TablesOfContents
            toc.Update()
        Next
    End Sub

    ''' <summary>
    ''' Requires both the book title style and the author name style to be present. When one or both
    ''' are missing, it shows a message naming what is missing and returns False. insertHeader uses
    ''' this as its gate.
    ''' </summary>
    Public Function checkHeaderStyleExistence() As Boolean
        'Checks if Book title and Author name exists in the document.
        Dim bookTitleExists As Boolean = KindleAddInUtility.checkStyleExistence(StyleConstants.KBOOK_TITLE)
        Dim authorNameExists As Boolean = KindleAddInUtility.checkStyleExistence(StyleConstants.KAUTHOR_NAME)
        If (Not bookTitleExists And Not authorNameExists) Then
            MsgBox(Common.NO_BOOK_TITLE_AND_AUTHOR_NAME_FOUND)
            Return False
        ElseIf (Not bookTitleExists) Then
            MsgBox(Common.NO_BOOK_TITLE_FOUND)
            Return False
        ElseIf (Not authorNameExists) Then 'Better to check for existence of author name. UX comment
            MsgBox(Common.NO_AUTHOR_NAME_FOUND)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True when either the chapter title style or the page title style exists. Otherwise
    ''' it shows NO_TITLE_PAGE_FOUND_FOR_FOOTER. insertFooter uses this as its gate.
    ''' </summary>
    Public Function checkStartPageStyleForHeaderAndFooterExistence() As Boolean
        Dim doesChapterTitleExist As Boolean = KindleAddInUtility.checkStyleExistence(StyleConstants.KCHAPTER_TITLE)
        Dim doesPageTitleExist As Boolean = KindleAddInUtility.checkStyleExistence(StyleConstants.KPAGE_TITLE)
        If (Not doesPageTitleExist And Not doesChapterTitleExist) Then
            MsgBox(Common.NO_TITLE_PAGE_FOUND_FOR_FOOTER)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scans each paragraph whose style name is in KINDLE_STYLES. It returns True at the first one
    ''' whose range font or paragraph format differs from its style in bold, italic, size,
    ''' underline, font name, text color, highlight, line spacing or alignment. In the chapter first
    ''' paragraph a drop cap excuses bold, size and line spacing, and the separator style is excused
    ''' a different font name. Otherwise, or with no document, it returns False.
    ''' </summary>
    Private Function hasOverridesForKindleStyles() As Boolean
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim hasOverrides As Boolean = False
        Dim objFont As Word.Font
        Dim para As Word.Paragraph
        Dim prf As Word.ParagraphFormat
        Dim rng As Word.Range
        Dim stl As Word.Style
        Dim stlFont As Word.Font
        Dim strKindleStyle As String = ""
        Dim prfStyle As Word.ParagraphFormat
        Dim cf, cfStyle As Word.ColorFormat
        cf = Nothing
        cfStyle = Nothing
        Dim checkColors As Boolean = True

        ' Initialize variables
        If (IsNothing(doc)) Then
            Return False
        End If

        For Each para In doc.Paragraphs

            'Get style and style name 
            stl = para.Style
            strKindleStyle = stl.NameLocal
            ' A paragraph in any other style jumps to NEXT_PARA, which stands just before Next.
            If Not (Common.KINDLE_STYLES.Contains(strKindleStyle)) Then
                GoTo NEXT_PARA
            End If

            'Compare direct formatting to style defaults
            rng = para.Range
            objFont = rng.Font
            stlFont = stl.Font
            ' Reading TextColor on a range with more than one color raises
            ' NotImplementedException. It is caught here and turns the color test off.
            Try
                cf = objFont.TextColor
                cfStyle = stlFont.TextColor
            Catch ex As System.NotImplementedException
                'This means thare are multiple colors and this check is only valid for cases where entirely of selection uses one color
                checkColors = False
            End Try

            prf = para.Format
            prfStyle = stl.ParagraphFormat

            With rng

                If .Bold <> stlFont.Bold Then
                    ' The difference counts unless the paragraph is a chapter first paragraph with
                    ' a drop cap. For example, such a paragraph in wdDropNormal with different
                    ' bold is not an override.
                    If Not strKindleStyle.Equals(StyleConstants.KCHAPTER_FIRST_PARAGRAPH) Or rng.Paragraphs(1).DropCap.Position = WdDropPosition.wdDropNone Then
                        hasOverrides = True
                        GoTo PROC_EXIT
                    End If
                End If

                If .Italic <> stlFont.Italic Then
                    hasOverrides = True
                    GoTo PROC_EXIT
                End If

                If objFont.Size <> stlFont.Size Then
                    If Not strKindleStyle.Equals(StyleConstants.KCHAPTER_FIRST_PARAGRAPH) Or rng.Paragraphs(1).DropCap.Position = WdDropPosition.wdDropNone Then
                        hasOverrides = True
                        GoTo PROC_EXIT
                    End If
                End If

                If .Underline <> stlFont.Underline Then
                    hasOverrides = True
                    GoTo PROC_EXIT
                End If

                If objFont.Name <> stlFont.Name Then
                    ' The separator's symbols may use a font that differs from the style's, so a
                    ' font-name difference does not count for that style.
                    If stl.NameLocal() <> StyleConstants.KSEPARATOR Then
                        hasOverrides = True
                        GoTo PROC_EXIT
                    End If
                End If

                If checkColors Then
                    If cf.RGB <> cfStyle.RGB Then
                        hasOverrides = True
                        GoTo PROC_EXIT
                    End If
                End If

                ' Any highlight counts as an override, whatever the style defines.
                If .HighlightColorIndex <> Word.WdColorIndex.wdAuto Then
                    hasOverrides = True
                    GoTo PROC_EXIT
                End If

                If prf.LineSpacing <> prfStyle.LineSpacing Then
                    If Not strKindleStyle.Equals(StyleConstants.KCHAPTER_FIRST_PARAGRAPH) Or rng.Paragraphs(1).DropCap.Position = WdDropPosition.wdDropNone Then
                        hasOverrides = True
                        GoTo PROC_EXIT
                    End If
                End If

                If prf.Alignment <> prfStyle.Alignment Then
                    hasOverrides = True
                    GoTo PROC_EXIT
                End If

            End With

NEXT_PARA:
        Next para

        ' Returning here keeps the end of the loop from falling into PROC_EXIT.
        Return False

PROC_EXIT:
        Return hasOverrides

    End Function

    Private Sub clearPreviousSectionBreaksAndPageBreaks(ByVal selection As Microsoft.Office.Interop.Word.Selection)
        ' Types a paragraph mark at the cursor. It then deletes the section and page break
        ' characters in front of that new mark, and finally adds a next-page section break. At the
        ' document start it removes the first character instead of adding a break.
        selection.TypeParagraph()
        Dim characters As Word.Characters
        characters = selection.Range().Characters
        If (IsNothing(characters)) Then
            Exit Sub
        End If
        Dim prev As Microsoft.Office.Interop.Word.Range = characters.First()
        If (IsNothing(prev)) Then
            GoTo PROC_EXIT
        End If

        ' The first step back reaches the paragraph mark just typed. The second step reaches the
        ' character before it, where the break scan starts.
        prev = prev.Previous
        If (Not IsNothing(prev)) Then
            prev = prev.Previous
        End If

        While (Not IsNothing(prev))
            ' Asc of a one-character range text gives its code. Deleting continues backwards while
            ' the code is SECTION_BREAK_CODE or PAGE_BREAK_CODE.
            If (Not (Asc(prev.Text) = Common.SECTION_BREAK_CODE) And Not (Asc(prev.Text) = Common.PAGE_BREAK_CODE)) Then
                Exit While
            End If
            Dim nextPrev As Word.Range = prev.Previous
            prev.Delete()
            prev = nextPrev
        End While

PROC_EXIT:
        ' If Start - 1 equals the document start, the only thing before the cursor is the
        ' paragraph mark typed above. Deleting the first character then removes that mark again.
        If (KindleAddInUtility.GetActiveDocument().Range().Start <> selection.Start - 1) Then
            insertSectionBreakForBuildingBlock(selection)
        Else
            'Delete the first para
            KindleAddInUtility.GetActiveDocument().Range.Characters.First().Delete()
        End If
    End Sub

    ''' <summary>
    ''' Puts the named building block of the attached template on a new page at the cursor, after
    ''' clearing the breaks that stand before it.
    ''' </summary>
    Public Sub insertBuildingBlock(ByVal buildingBlockName As String)
        On Error GoTo PROC_ERR

        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-InsertPage-" + buildingBlockName, "")
        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        If (IsNothing(wordApplication) OrElse IsNothing(activeDoc) OrElse IsNothing(selection)) Then
            Exit Sub
        End If

        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord(buildingBlockName)
        Dim template As Template = activeDoc.AttachedTemplate
        ' The entry is looked up before the breaks are cleared, so a name the template lacks fails
        ' into PROC_ERR with the document not yet edited.
        Dim block As BuildingBlock = template.BuildingBlockEntries.Item(buildingBlockName)
        clearPreviousSectionBreaksAndPageBreaks(selection)
        ' Insert with RichText set to True keeps the entry's own formatting.
        block.Insert(selection.Range, True)
        If (buildingBlockName = Common.TABLE_OF_CONTENTS_PAGE) Then
            ' For the contents page, a table of contents is also added at the selection's range
            ' after the block is inserted.
            activeDoc.TablesOfContents.Add(selection.Range)
        End If
        undoActiveSection.EndCustomRecord()

PROC_ERR:
        If (Trim(Err.Description) <> "") Then
            MetricManager.logMetric("ERROR", Err.Description)
        End If
    End Sub

    Public Sub insertSectionBreakForBuildingBlock(ByVal selection As Microsoft.Office.Interop.Word.Selection)
        ' Public route to the private selection overload. insertSectionBreak and
        ' clearPreviousSectionBreaksAndPageBreaks both use it.
        insertSectionBreak(selection)
    End Sub

    ''' <summary>
    ''' Attaches the template file of the type and trim size from the program folder, copies its
    ''' styles into the document and records the theme.
    ''' </summary>
    Public Sub applyTemplate(ByVal templateType As String, ByVal trimSize As String)
        Dim activeDoc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        If (IsNothing(activeDoc)) Then
            Exit Sub
        End If
        Try
            ' The file name comes from getTemplateName for the type and trim size, joined onto the
            ' program folder.
            activeDoc.AttachedTemplate = Path.Combine(KindleAddInUtility.getProgramFolder(), KindleAddInUtility.getTemplateName(templateType, trimSize))
            ' UpdateStyles copies the newly attached template's styles into the document, so the
            ' template's style definitions replace the document's own.
            activeDoc.UpdateStyles()
            KindleAddInUtility.changeThemeProperty(templateType)
            ' The Kindle_Tab values are set only after the attach and the style copy succeed. Any
            ' failure skips them and is reported instead.
            Kindle_Tab.setCurrentTemplate(templateType)
            Kindle_Tab.setCurrentTrimSize(trimSize)
        Catch ex As Exception
            MetricManager.logMetric("ERROR", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Book title on odd pages and author name on even pages, from the section of the first page or
    ''' chapter title on (the first section when there is none).
    ''' </summary>
    Public Sub insertHeader()
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-InsertHeader", "")
        If Not checkHeaderStyleExistence() Then
            Exit Sub
        End If
        Dim authorName As String = "", bookTitle As String = ""
        Dim startPageNumber As Integer = 1, startSectionNumber As Integer = 1
        Dim pageNumberStartOccurrenceFound As Boolean = False
        ' The outputs start as empty strings and 1, 1, False. With no page or chapter title, the
        ' header starts at section 1.
        getHeaderAndFooterText(authorName, bookTitle, startPageNumber, startSectionNumber, pageNumberStartOccurrenceFound)

        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord("Insert Header")
        clearExistingHeadersAndFooters(True, False)
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim section As Section = doc.Sections(startSectionNumber)
        For index As Integer = startSectionNumber To doc.Sections.Count
            ' Distinct odd and even headers are turned on (-1 is True) from the start section to
            ' the last one, after clearExistingHeadersAndFooters turned them off everywhere.
            doc.Sections(index).PageSetup.OddAndEvenPagesHeaderFooter = -1
        Next
        Dim primaryHeader As HeaderFooter = section.Headers(WdHeaderFooterIndex.wdHeaderFooterPrimary)
        Dim evenPageHeader As HeaderFooter = section.Headers(WdHeaderFooterIndex.wdHeaderFooterEvenPages)
        ' Unlinking the start section separates its headers from earlier sections, which stay
        ' empty. Later sections stay linked and so repeat these headers.
        primaryHeader.LinkToPrevious = False
        evenPageHeader.LinkToPrevious = False
        ' Text is written only when the helper accepts it, so a rejected title leaves the odd-page
        ' header empty.
        If KindleAddInUtility.isValidBookTitle(bookTitle) Then
            primaryHeader.Range.Text = bookTitle
        End If
        If KindleAddInUtility.isValidAuthorName(authorName) Then
            evenPageHeader.Range.Text = authorName
        End If
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' Page numbers from 1 on odd and even pages, from the section of the first page or chapter
    ''' title on.
    ''' </summary>
    Public Sub insertFooter()
        MetricManager.logMetric(Common.METRIC_USER_ACTION + "-InsertFooter", "")
        If Not checkStartPageStyleForHeaderAndFooterExistence() Then
            Exit Sub
        End If
        Dim startPageNumber As Integer = 1, startSectionNumber As Integer = 1
        Dim pageNumberStartOccurrenceFound As Boolean = False
        ' For example, a first chapter title in section 3 makes section 3 restart numbering at 1,
        ' while sections 1 and 2 keep the empty footers left by the clearing step.
        getFooterFirstOccurrence(startPageNumber, startSectionNumber, pageNumberStartOccurrenceFound)

        Dim wordApplication As Microsoft.Office.Interop.Word.Application = KindleAddInUtility.GetApplicationObject()
        Dim undoActiveSection As UndoRecord = wordApplication.UndoRecord
        undoActiveSection.StartCustomRecord("Insert Footer")
        clearExistingHeadersAndFooters(False, True)
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        Dim section As Section = doc.Sections(startSectionNumber)
        For Each index As WdHeaderFooterIndex In {WdHeaderFooterIndex.wdHeaderFooterPrimary, WdHeaderFooterIndex.wdHeaderFooterEvenPages}
            Dim footer As HeaderFooter = section.Footers(index)
            footer.LinkToPrevious = False
            footer.PageNumbers.RestartNumberingAtSection = True
            footer.PageNumbers.StartingNumber = 1
            ' PageNumbers.Add inserts a page-number field into this footer. The primary footer and
            ' the even-page footer each get one.
            footer.PageNumbers.Add()
        Next
        undoActiveSection.EndCustomRecord()
    End Sub

    ''' <summary>
    ''' True when a selected paragraph's font or format differs from the style it carries, by the
    ''' same rules as hasOverridesForKindleStyles (a drop cap excuses bold, size and line spacing in
    ''' the chapter first paragraph).
    ''' </summary>
    Public Function hasFormatting(ByVal selection As Microsoft.Office.Interop.Word.Selection, ByVal styleName As String) As Boolean
        Dim doc As Document = KindleAddInUtility.GetActiveDocument()
        ' doc.Styles raises an error for a name the document lacks. getElement calls this only
        ' with a name that matched one of its listed cases.
        Dim stl As Word.Style = doc.Styles(styleName)
        Dim stlFont As Word.Font = stl.Font
        For Each para As Word.Paragraph In selection.Paragraphs
            Dim objFont As Word.Font = para.Range.Font
            ' This is worked out for each paragraph, so each paragraph's own drop cap decides
            ' whether bold, size and spacing differences are excused.
            Dim dropCapExcuses As Boolean = styleName.Equals(StyleConstants.KCHAPTER_FIRST_PARAGRAPH) AndAlso para.DropCap.Position <> WdDropPosition.wdDropNone
            ' OrElse stops at the first difference, and the function returns True at the first
            ' paragraph that shows one.
            If (objFont.Bold <> stlFont.Bold OrElse objFont.Size <> stlFont.Size OrElse para.Format.LineSpacing <> stl.ParagraphFormat.LineSpacing) AndAlso Not dropCapExcuses Then
                Return True
            End If
            If objFont.Italic <> stlFont.Italic OrElse objFont.Underline <> stlFont.Underline OrElse
                para.Range.HighlightColorIndex <> Word.WdColorIndex.wdAuto OrElse para.Format.Alignment <> stl.ParagraphFormat.Alignment Then
                Return True
            End If
            ' A font-name difference is ignored for the separator style, as in
            ' hasOverridesForKindleStyles.
            If objFont.Name <> stlFont.Name AndAlso styleName <> StyleConstants.KSEPARATOR Then
                Return True
            End If
        Next
        Return False
    End Function

End Module
