' Drives the add-in end to end inside the fixture's Word host. Each test opens a document, presses
' ribbon controls through their callbacks and answers the windows those controls raise. It then
' checks the document, the registry, the program folder and the fixture's local server store.
' Dialogs.Answer registers a handler for a named window before the action that shows it, so every
' answer is set up first and the callback comes second. All tests share one AddInFixture through
' the xUnit collection "AddIn", so they do not run in parallel, and fixture state a test changes,
' such as the upload status or the registry version, is put back in a Finally block.
Imports Microsoft.Win32

''' <summary>One test a job of the add-in, through ThisAddIn, Kindle_Tab's callbacks and Macros.</summary>
<Collection("AddIn")>
Public Class AddInJobTests
    ''' <summary>
    ''' Shared with every test in the collection; it holds the Word host, the server store and the
    ''' helpers for opening documents and reading pending metrics.
    ''' </summary>
    Private ReadOnly fx As AddInFixture
    ''' <summary>
    ''' Folder where the add-in keeps its templates, appdata.json and its uploads folder; the tests
    ''' look for files there by name.
    ''' </summary>
    Private ReadOnly program As String = KindleAddInUtility.getProgramFolder()

    Public Sub New(fixture As AddInFixture)
        fx = fixture
    End Sub

    ''' <summary>
    ''' Invokes the ribbon callback for a control id and attribute (onAction, getEnabled, getLabel)
    ''' through the host and returns its raw result, which the asserts read as a Boolean or a
    ''' string.
    ''' </summary>
    Private Function Ribbon(id As String, attribute As String, ParamArray args As Object()) As Object
        Return fx.Host.Callback(id, attribute, args)
    End Function

    ''' <summary>Runs Get started with the wizard's defaults (Classic, 6x9).</summary>
    Friend Shared Sub Convert(fx As AddInFixture)
        ' Presses NEXT three times and then FINISH without changing any page, so the wizard's
        ' defaults stand; the handler is registered before the button callback that opens the
        ' window. Shared so AddInRuleTests can convert a document the same way.
        Dialogs.Answer("GetStartedWindow", Sub(f)
                                               Dialogs.Press(f, "NEXT")
                                               Dialogs.Press(f, "NEXT")
                                               Dialogs.Press(f, "NEXT")
                                               Dialogs.Press(f, "FINISH")
                                           End Sub)
        ' Pressing the convert button shows the wizard, which the handler above answers.
        fx.Host.Callback("ConvertForKindleBtn", "onAction")
    End Sub

    Private Shared Sub Queue(name As String, text As String)
        ' The file is written under the fixture root and then handed to the upload queue;
        ' AssertPosted later expects it in the server store under the same name.
        File.WriteAllText(Path.Combine(AddInFixture.Root, name), text)
        FileUploadManager.AddToUploadsQueue(Path.Combine(AddInFixture.Root, name))
    End Sub

    ''' <summary>Waits until the server holds the file and the uploads folder no longer does.</summary>
    Private Sub AssertPosted(name As String)
        ' Both waits poll through WaitFor; arrival on the server is checked first and local
        ' removal second, so a file removed locally but never received still fails.
        Assert.True(fx.WaitFor(Function() File.Exists(Path.Combine(fx.Store, name))))
        Assert.True(fx.WaitFor(Function() Not File.Exists(Path.Combine(program, Common.UPLOADS_FOLDER, name))))
    End Sub

    <Fact>
    Public Sub StartShowsTourOnceSendsQueuedUploadsAndLoadsRibbon()
        ' Startup already ran when the fixture was built, so these checks read what it left
        ' behind: exactly one tour, the install flag set to False, appdata.json written, and a
        ' file queued before start posted.
        Assert.Equal(1, fx.ToursAtStart)
        Assert.Equal("False", Registry.GetValue(AddInFixture.ADDIN_KEY, "install", Nothing))
        Assert.True(File.Exists(Path.Combine(program, "appdata.json")))
        AssertPosted("queued.log")
        ' The app id in the registry must equal the add-in's constant, and the AppLaunched metric
        ' carries it as its value.
        Dim appId As String = Registry.GetValue(AddInFixture.ADDIN_KEY, "appId", Nothing)
        Assert.Equal(KindleAddInUtility.APP_ID, appId)
        Dim sent As String = Path.Combine(fx.Store, "metrics.log")
        ' The launch metric is accepted either still pending in fx.Metrics or already flushed to
        ' the server's metrics.log, since a flush may have happened before this check.
        Assert.True(fx.Metrics().Contains("/metric-:AppLaunched@v=" & appId) OrElse File.ReadAllText(sent).Contains("AppLaunched"))
        Assert.True(PageMarginParser.pageSizeToPageMarginMap.ContainsKey("8.5x11"))
        ' The Word events are joined: opening a plain document turns the tab off.
        fx.Open("Plain text")
        ' getEnabled on ChangeTemplateButton answers False for a document that was never
        ' converted.
        Assert.False(Ribbon("ChangeTemplateButton", "getEnabled"))
    End Sub

    <Fact>
    Public Sub GetStartedScalesFontsAppliesTemplateMarginsAndGutter()
        ' Each argument gives one paragraph as style, font size and text: two paragraphs at 20 pt
        ' and one at 28 pt.
        Dim doc As Word.Document = fx.Open("Normal|20|One", "Normal|20|Two", "Normal|28|Three")
        Convert(fx)
        Assert.Equal("Classic_6x9-1.0.dotx", doc.AttachedTemplate.Name)
        ' Worked through: the two 20 pt paragraphs become 12 pt and the 28 pt one becomes 20 pt,
        ' so each size moves down by 8 and the gap between them is kept.
        Assert.Equal({12.0F, 12.0F, 20.0F}, doc.Paragraphs.Cast(Of Word.Paragraph)().Select(Function(p) p.Range.Font.Size).ToArray())
        ' Sizes are in points at 72 per inch: 432 is a 6 in page width for the 6x9 trim, 54 is a
        ' 0.75 in top margin and 18 is a 0.25 in gutter.
        Assert.Equal(432.0F, doc.PageSetup.PageWidth)
        Assert.Equal(54.0F, doc.PageSetup.TopMargin)
        Assert.Equal(18.0F, doc.PageSetup.Gutter)
        Assert.True(doc.PageSetup.MirrorMargins)
        ' With mirror margins the left margin is the inner one (0.75 in) and the right the outer (0.5 in).
        Assert.Equal({54.0F, 36.0F}, {doc.PageSetup.LeftMargin, doc.PageSetup.RightMargin})
        ' The attached template name reads back to the theme Classic once its version part is
        ' stripped.
        Assert.Equal("Classic", KindleAddInUtility.getTemplateNameWithoutVersion(KindleTemplateHelper.getTemplateNameFromAttachedTemplate(doc.AttachedTemplate.Name)))
        ' After conversion the convert button turns off and the change template button turns on.
        Assert.False(Ribbon("ConvertForKindleBtn", "getEnabled"))
        Assert.True(Ribbon("ChangeTemplateButton", "getEnabled"))
        ' Scaling that fails (every document closed once it began) logs the error and turns screen updating back on.
        Dim worker As New ScaleFontSizeWorker()
        While fx.Host.App.Documents.Count > 0
            fx.Host.App.Documents(1).Close()
        End While
        worker.startScaling()
        Assert.True(fx.Host.App.ScreenUpdating)
    End Sub

    <Fact>
    Public Sub ChangeThemeAndTrimSizeApplyTheirTemplateAndPageSetup()
        Dim doc As Word.Document = fx.Open("Text")
        Convert(fx)
        ' Index 1 in the theme image list picks Modern and APPLY confirms it; the trim size stays
        ' 6x9 from the wizard.
        Dialogs.Answer("ThemePickerWindow", Sub(f)
                                                Dialogs.Click(Dialogs.Field(f, "m_themesImageList")(1))
                                                Dialogs.Press(f, "APPLY")
                                            End Sub)
        Ribbon("ChangeTemplateButton", "onAction")
        Assert.Equal("Modern_6x9-1.0.dotx", doc.AttachedTemplate.Name)
        ' Index 1 in the trim size list picks 8.5x11; the theme chosen before is kept, so only the
        ' size part of the template name changes.
        Dialogs.Answer("TrimSizeWindow", Sub(f)
                                             Dialogs.Click(Dialogs.Field(f, "m_trimSizeImageList")(1))
                                             Dialogs.Press(f, "APPLY")
                                         End Sub)
        Ribbon("ChangePageSizeButton", "onAction")
        Assert.Equal("Modern_8.5x11-1.0.dotx", doc.AttachedTemplate.Name)
        ' 612 pt is 8.5 in times 72 pt per inch, and the top margin grows to 72 pt, one inch, for
        ' this size.
        Assert.Equal(612.0F, doc.PageSetup.PageWidth)
        Assert.Equal(72.0F, doc.PageSetup.TopMargin)
    End Sub

    <Fact>
    Public Sub StylingFollowsTheButtonsGalleriesAndSelection()
        ' The third paragraph has spaces at both ends so the test can see that the first paragraph
        ' style trims them.
        Dim doc As Word.Document = fx.Open("My Book", "Chapter One", "  It began.  ", "More")
        Convert(fx)
        fx.SelectParagraphs(1)
        ' The gallery callback receives the style identifier as item id along with its index, and
        ' styles the selected paragraph with it.
        Ribbon("TitlePageElementsGallery", "onAction", StyleIdentifier.BOOK_TITLE, 0)
        fx.SelectParagraphs(2)
        ' FrequentButton0 styles the selection as a chapter title; the asserts below show it also
        ' puts a break before the title, which moves the title to paragraph 3.
        Ribbon("FrequentButton0", "onAction")
        ' The text up to the end of paragraph 3 is flattened with | for each paragraph mark and #
        ' for ChrW(12), Word's break character, so the break shows up as its own paragraph before
        ' the chapter title.
        Assert.Equal("My Book|#Chapter One|", doc.Range(0, doc.Paragraphs(3).Range.End).Text.Replace(vbCr, "|").Replace(ChrW(12), "#"))
        Assert.Equal({"KBookTitle", "KChapterTitle"}, {doc.Paragraphs(1).Style.ToString(), doc.Paragraphs(3).Style.ToString()})
        ' Two sections mean the break added before the chapter title is a section break.
        Assert.Equal(2, doc.Sections.Count)
        fx.SelectParagraphs(4)
        ' FrequentButton2 applies the chapter first paragraph style, which also trims the text and
        ' sets a normal drop cap.
        Ribbon("FrequentButton2", "onAction")
        Dim first As Word.Paragraph = doc.Paragraphs(4)
        Assert.Equal("KChapterFirstParagraph", first.Style.ToString())
        Assert.Equal("It began." & vbCr, first.Range.Text)
        Assert.Equal(Word.WdDropPosition.wdDropNormal, first.DropCap.Position)
        Assert.Equal("Chapter First Paragraph", Ribbon("currentElementStyle", "getLabel"))
        ' FormattedStyle stays off while the paragraph carries only its style's formatting.
        Assert.False(Ribbon("FormattedStyle", "getEnabled"))
        first.Range.Font.Italic = 1
        ' The label callback is called again after the italic is added, and only after that does
        ' FormattedStyle report the direct formatting.
        Ribbon("currentElementStyle", "getLabel")
        Assert.True(Ribbon("FormattedStyle", "getEnabled"))
        ' ClearFormatting drops both the italic and the element style, returning the paragraph to
        ' Normal.
        Ribbon("ClearFormatting", "onAction")
        Assert.Equal("Normal", doc.Paragraphs(4).Style.ToString())
    End Sub

    <Fact>
    Public Sub InsertsSeparatorSectionBreakAndTemplatePages()
        Dim doc As Word.Document = fx.Open("Scene one", "Scene two")
        Convert(fx)
        fx.SelectParagraphs(2)
        ' The separator goes in as its own *** paragraph before the selected one, styled
        ' KSeparator.
        Ribbon("SeparatorBtn", "onAction")
        Assert.Equal("Scene one|***|Scene two|", doc.Content.Text.Replace(vbCr, "|"))
        Assert.Equal("KSeparator", doc.Paragraphs(2).Style.ToString())
        fx.SelectParagraphs(3)
        ' With paragraph 3 selected, the inserted section break splits the document into two
        ' sections.
        Ribbon("SectionBreakInsert", "onAction")
        Assert.Equal(2, doc.Sections.Count)
        fx.SelectParagraphs(1)
        ' Item 0 of the insert page gallery adds a title page; fx.Styles() lists the styles in
        ' order, so book title, subtitle and author name must appear next to each other.
        Ribbon("InsertPageGallery", "onAction", "InsertPageGalleryItem0", 0)
        Assert.Contains("KBookTitle,KBookSubtitle,KAuthorName", fx.Styles())
        Assert.Contains("Book Title" & vbCr & "Book Subtitle", doc.Content.Text)
    End Sub

    <Fact>
    Public Sub PreparesHeaderAndFooterOrSaysWhatIsMissing()
        Dim doc As Word.Document = fx.Open("Text")
        Convert(fx)
        Dim message As String = Nothing
        ' The handler joins the text of every control on the message window, so a shown message
        ' leaves a non-null string, and then closes the window.
        Dialogs.Answer("MessageBoxForm", Sub(f)
                                             message = String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                                             f.Close()
                                         End Sub)
        ' On a converted document with no title or author, item 1 raises the message; the wait
        ' polls until the handler has captured it.
        Ribbon("PrepForPublishGallery", "onAction", "PrepForPublishGalleryItem1", 1)
        Assert.True(fx.WaitFor(Function() message IsNot Nothing))
        ' With nothing to put there, the header of section 1 stays empty.
        Assert.Equal("", doc.Sections(1).Headers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text.Trim())

        ' A new document on the Classic template: title and author in the first section, a section
        ' break, then a chapter title and text in the second.
        doc = fx.Open("template|" & Path.Combine(program, "Classic_6x9-1.0.dotx"), "KBookTitle||The Book", "KAuthorName||Ann Author", "<<section>>", "KChapterTitle||One", "Text")
        ' Both gallery items run, item 1 before item 0; the asserts then read the second section,
        ' where the chapter starts.
        Ribbon("PrepForPublishGallery", "onAction", "PrepForPublishGalleryItem1", 1)
        Ribbon("PrepForPublishGallery", "onAction", "PrepForPublishGalleryItem0", 0)
        Dim section As Word.Section = doc.Sections(2)
        Assert.Equal("The Book", section.Headers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Text.Trim())
        ' Primary headers carry the book title and even page headers carry the author name.
        Assert.Equal("Ann Author", section.Headers(Word.WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range.Text.Trim())
        Dim footer As Word.HeaderFooter = section.Footers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary)
        ' Page numbering in the second section restarts at 1.
        Assert.True(footer.PageNumbers.RestartNumberingAtSection)
        Assert.Equal(1, footer.PageNumbers.StartingNumber)
        Assert.True(doc.Sections(1).Headers(Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).LinkToPrevious)
    End Sub

    <Fact>
    Public Sub PreviewSavesTheDocumentAndStartsThePreviewer()
        Dim doc As Word.Document = fx.Open("Text")
        ' The default value of the previewer's registry key is pointed at the test output folder,
        ' so the add-in looks for a previewer there.
        Registry.SetValue(Common.KPR_REGISTRY_DATA, "", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        doc.Content.InsertAfter("More")
        ' Answers Yes when asked to save before previewing; the asserts show the unsaved text
        ' reached the file on disk.
        Dialogs.Answer("MessageBoxForm", Sub(f) Dialogs.Press(f, "Yes"))
        Ribbon("PreviewBtn", "onAction")
        Assert.True(doc.Saved)
        Assert.Contains("More", File.ReadAllText(doc.FullName))
        ' The preview metric names the attached template, Normal.dotm here because the document
        ' was never converted.
        Assert.Contains("metric-:UserAction-PreviewLaunched-Template-Normal.dotm", fx.Metrics())
        Assert.DoesNotContain("metric-:PreviewUnavailable", fx.Metrics())

        ' With the previewer's registry key tree deleted, a second press logs PreviewUnavailable
        ' instead; the handler closes whatever message that raises.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Amazon\KindlePreviewer")
        Dialogs.Answer("MessageBoxForm", Sub(f) f.Close())
        Ribbon("PreviewBtn", "onAction")
        Assert.Contains("metric-:PreviewUnavailable", fx.Metrics())
    End Sub

    <Fact>
    Public Sub HelpShowsFeedbackAboutAndTour()
        fx.Open("Text")
        Dialogs.Answer("UserFeedbackWindow", Sub(f)
                                                 ' Index 3 in the ratings list picks a rating, and
                                                 ' Submit sends it.
                                                 Dialogs.Click(Dialogs.Field(f, "m_ratingsImageList")(3))
                                                 Dialogs.Press(f, "Submit")
                                             End Sub)
        Ribbon("HelpGallery", "onAction", "HelpGalleryItem2", 2)
        ' Submitting turns further feedback off and leaves exactly one feedback zip waiting in the
        ' uploads folder.
        Assert.False(ThisAddIn.appData.FeedbackEnabled)
        Assert.Single(Directory.GetFiles(Path.Combine(program, Common.UPLOADS_FOLDER), "*" & Common.FEEDBACK_ZIP_FILE_SUFFIX))
        FileUploadManager.triggerUpload()
        ' After the upload, the server store holds that zip exactly once.
        Assert.True(fx.WaitFor(Function() Directory.GetFiles(fx.Store, "*" & Common.FEEDBACK_ZIP_FILE_SUFFIX).Length = 1))
        Dim about As Form = Nothing
        Dialogs.Answer("AboutBoxForm", Sub(f)
                                           about = f
                                           f.Close()
                                       End Sub)
        ' Item 3 opens the about box; the handler keeps a reference so the test can show the box
        ' appeared.
        Ribbon("HelpGallery", "onAction", "HelpGalleryItem3", 3)
        Assert.NotNull(about)
        ' The tour count is read before the press, so the check holds whatever earlier tests
        ' showed.
        Dim tours As Integer = fx.TourShown
        Dialogs.Answer("ShowOOBEWindow", Sub(f)
                                             fx.TourShown += 1
                                             f.Close()
                                         End Sub)
        Ribbon("HelpGallery", "onAction", "ViewTour", 4)
        Assert.Equal(tours + 1, fx.TourShown)
    End Sub

    <Fact>
    Public Sub RecognisesKindleDocumentsAndUpdatesThemOnSave()
        ' A document built on the Cosmos 8.5x11 template, with the first and third paragraphs as
        ' chapter titles.
        Dim doc As Word.Document = fx.Open("template|" & Path.Combine(program, "Cosmos_8.5x11-1.0.dotx"), "KChapterTitle||One", "Text", "KChapterTitle||Two")
        ' Theme and trim size are read from the attached template's name.
        Assert.True(Kindle_Tab.getIsKindleBook())
        Assert.Equal("Cosmos", Kindle_Tab.currentTemplate)
        Assert.Equal("8.5x11", Kindle_Tab.currentTrimSize)
        ' A table of contents goes at the start, then paragraph 2 becomes a third chapter title
        ' without the table being updated.
        Dim toc As Word.TableOfContents = doc.TablesOfContents.Add(doc.Range(0, 0))
        doc.Paragraphs(2).Style = StyleConstants.KCHAPTER_TITLE
        Assert.Equal(0.0F, doc.PageSetup.Gutter)
        Dialogs.Answer("MessageBoxForm", Sub(f) f.Close())
        ' Saving sets the 18 pt (0.25 in) gutter and refreshes the table of contents so that all
        ' three chapter titles appear, each on page 1; the handler closes a message window if one
        ' is raised.
        doc.Save()
        Assert.Equal(18.0F, doc.PageSetup.Gutter)
        Assert.Equal("One" & vbTab & "1" & vbLf & "Text" & vbTab & "1" & vbLf & "Two" & vbTab & "1", toc.Entries)
    End Sub

    <Fact>
    Public Sub FlushesMetricsAndPostsQueuedFiles()
        fx.Open("Text")
        MetricManager.logMetric("Flush-check", "42")
        MetricManager.flushMetrics()
        ' After flushing, the metric is in the server's metrics.log in the /metric-:name@v=value
        ' form and nothing is left pending.
        Assert.Contains("/metric-:Flush-check@v=42", File.ReadAllText(Path.Combine(fx.Store, "metrics.log")))
        Assert.Equal("", fx.Metrics())
        Queue("report.txt", "report")
        FileUploadManager.triggerUpload()
        AssertPosted("report.txt")
    End Sub

    <Fact>
    Public Sub UploadAnsweredWithErrorStaysQueuedUntilAccepted()
        Queue("crash.txt", "crash")
        ' The fixture's upload endpoint now answers 500; the Finally restores 200 so later tests
        ' on the shared fixture can upload.
        fx.Uploads.Status = 500
        Try
            FileUploadManager.triggerUpload()
            ' A refused upload logs File-upload-failure and leaves the file in the uploads folder
            ' for the next trigger.
            Assert.True(fx.WaitFor(Function() fx.Metrics().Contains("/metric-:File-upload-failure")))
            Assert.True(File.Exists(Path.Combine(program, Common.UPLOADS_FOLDER, "crash.txt")))
        Finally
            fx.Uploads.Status = 200
        End Try
        ' With the server answering 200 again, the same queued file is posted and removed from the
        ' uploads folder.
        FileUploadManager.triggerUpload()
        AssertPosted("crash.txt")
    End Sub

    <Fact>
    Public Sub DownloadsNewerInstallerAndPromptsOnQuit()
        ' The updates folder serves update.json and the installer it names.
        Directory.CreateDirectory(fx.Updates)
        File.WriteAllText(Path.Combine(fx.Updates, "setup.exe"), "installer")
        ' Versions compare part by part as numbers: 1.10.0 is newer than 1.9.0.
        File.WriteAllText(Path.Combine(fx.Updates, "update.json"), "{""Version"":""1.10.0"",""Url"":""http://127.0.0.1:18766/setup.exe"",""Features"":[""New themes""]}")
        ' The installed version is set below the offered one; the Finally puts it back to 1.0.0
        ' for the other tests.
        Registry.SetValue(AddInFixture.ADDIN_KEY, "Version", "1.9.0")
        Try
            UpdatesHandler.checkForUpdates()
            ' checkForUpdates finishes in the background; the features file appearing marks its
            ' end, after which the downloaded installer holds the served text.
            Assert.True(fx.WaitFor(Function() File.Exists(KindleAddInUtility.getFeaturesJson())))
            Assert.Equal("installer", File.ReadAllText(KindleAddInUtility.getAvailableInstaller()))
            ' Feedback enabled with its next popup due a day ago makes the shutdown offer
            ' feedback.
            ThisAddIn.appData.FeedbackEnabled = True
            ThisAddIn.appData.NextFeedbackPopup = Now.AddDays(-1)
            Dim shown As New List(Of String)
            Dialogs.Answer("RandomFeedbackForm", Sub(f)
                                                     shown.Add(f.GetType().Name)
                                                     Dialogs.Press(f, "MAY BE LATER")
                                                 End Sub)
            Dialogs.Answer("AutoUpdatePopUp", Sub(f)
                                                  shown.Add(f.GetType().Name)
                                                  f.Close()
                                              End Sub)
            ' Shutdown shows the feedback form first and the update popup second; the list records
            ' that order.
            fx.Host.AddIn.RunShutdown()
            Assert.Equal({"RandomFeedbackForm", "AutoUpdatePopUp"}, shown)
        Finally
            Registry.SetValue(AddInFixture.ADDIN_KEY, "Version", "1.0.0")
        End Try
        ' Pressing MAY BE LATER moved the next feedback popup into the future.
        Assert.True(ThisAddIn.appData.NextFeedbackPopup > Now)
    End Sub
End Class
