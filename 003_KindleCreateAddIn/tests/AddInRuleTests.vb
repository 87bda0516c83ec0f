' Checks the rules the add-in's jobs rest on by calling its helper modules and ribbon class
' directly. It covers template names and lookups, font size searches, the page margin fallback,
' element names, enabled states, gallery contents, string joining, the header scan and metric
' storage. Tests that need a document open one through the shared AddInFixture, which the xUnit
' collection "AddIn" also gives to AddInJobTests, so the two classes never run in parallel.
Imports System.Data.SQLite

''' <summary>The rules that the add-in's jobs rest on.</summary>
<Collection("AddIn")>
Public Class AddInRuleTests
    ''' <summary>
    ''' Shared fixture that opens documents, selects paragraphs and reads pending metrics.
    ''' </summary>
    Private ReadOnly fx As AddInFixture

    Public Sub New(fixture As AddInFixture)
        fx = fixture
    End Sub

    <Fact>
    Public Sub TemplateNamesReadBackAndOnlySupportedOnesAreValid()
        ' All four themes in both trim sizes, eight names in all: each template file must exist in
        ' the program folder, and its name must read back to the same theme, size and version 1.0.
        For Each template In {"Classic", "Modern", "Cosmos", "Amour"}
            For Each size In {"6x9", "8.5x11"}
                Dim name As String = KindleAddInUtility.getTemplateName(template, size)
                Assert.True(File.Exists(Path.Combine(KindleAddInUtility.getProgramFolder(), name)))
                Assert.Equal(template, KindleTemplateHelper.getTemplateNameFromAttachedTemplate(name))
                Assert.Equal(size, KindleTemplateHelper.getTrimSizeFromAttachedTemplate(name))
                Assert.Equal(size, KTemplateTrimSize.getTemplateTrimSizeFromAttachedTemplate(name))
                Assert.Equal("1.0", KTemplateVersion.getTemplateVersionFromAttachedTemplate(name))
                Assert.True(KindleAddInUtility.isValidKindleTemplate(name))
            Next
        Next
        Assert.Equal("Classic_6x9-1.0.dotx", KindleAddInUtility.getTemplateName("Classic", "6x9"))
        ' Each of these fails for one reason: not a theme template, an unsupported size, an
        ' unsupported version, an unknown theme, or a hyphen where the underscore belongs.
        For Each invalid In {"Normal.dotm", "Classic_5x8-1.0.dotx", "Classic_6x9-2.0.dotx", "Unknown_6x9-1.0.dotx", "Classic-6x9-1.0.dotx"}
            Assert.False(KindleAddInUtility.isValidKindleTemplate(invalid), invalid)
        Next
        ' A name outside the pattern yields an empty theme name, while Nothing yields Nothing.
        Assert.Equal("", KindleTemplateHelper.getTemplateNameFromAttachedTemplate("Normal.dotm"))
        Assert.Null(KindleTemplateHelper.getTemplateNameFromAttachedTemplate(Nothing))
    End Sub

    <Fact>
    Public Sub TemplateLookupsAnswerForKnownTemplatesOnly()
        ' The templates come back in this fixed order.
        Assert.Equal({"Classic", "Modern", "Cosmos", "Amour"}, KindleTemplateHelper.getTemplatesList().Select(Function(t) t.TemplateName))
        Assert.Equal("KTClassic_booktitle", KindleTemplateHelper.getAssetForStyle(StyleIdentifier.BOOK_TITLE, "Classic"))
        ' An unknown style or an unknown template gives Nothing, and the separator number of an
        ' unknown template is 0.
        Assert.Null(KindleTemplateHelper.getAssetForStyle("nostyle", "Classic"))
        Assert.Null(KindleTemplateHelper.getAssetForStyle(StyleIdentifier.BOOK_TITLE, "Unknown"))
        Assert.Equal(183, KindleTemplateHelper.getSeparatorNumber("Modern"))
        Assert.Equal(0, KindleTemplateHelper.getSeparatorNumber("Unknown"))
        Assert.Equal("Garamond", KindleTemplateHelper.getDropCapFont("Amour"))
        Assert.Null(KindleTemplateHelper.getThemeName("Unknown"))
        ' Every image that a template names is a resource.
        For Each template In KindleTemplateHelper.getTemplatesList()
            For Each image In template.AssetMap.Values.Concat({template.WizardImage, template.WizardImageSelected})
                Assert.NotNull(KindleAddInUtility.getImage(image))
            Next
        Next
    End Sub

    <Fact>
    Public Sub FontSizeSearchesFindTheNearestSupportedSize()
        ' The smallest supported size at or above the key is returned: 11.5 rounds up to 12, 12
        ' stays 12, anything over the largest gives 72 and anything under the smallest gives 8.
        Assert.Equal(12.0F, KindleAddInUtility.getSmallestFontSizeGreaterThanKey(11.5F))
        Assert.Equal(12.0F, KindleAddInUtility.getSmallestFontSizeGreaterThanKey(12))
        Assert.Equal(72.0F, KindleAddInUtility.getSmallestFontSizeGreaterThanKey(100))
        Assert.Equal(8.0F, KindleAddInUtility.getSmallestFontSizeGreaterThanKey(2))
        ' The mirror search takes the largest supported size at or below the key: 11.5 gives 11
        ' and 72 stays 72, while 5, below every size, still gives the smallest, 8.
        Assert.Equal(11.0F, KindleAddInUtility.getLargestFontSizeSmallerThanKey(11.5F))
        Assert.Equal(72.0F, KindleAddInUtility.getLargestFontSizeSmallerThanKey(72))
        Assert.Equal(8.0F, KindleAddInUtility.getLargestFontSizeSmallerThanKey(5))
        ' The default font size must be one of the supported sizes.
        Assert.Contains(Common.FONT_SIZE, Common.SUPPORTED_FONT_SIZE)
    End Sub

    <Fact>
    Public Sub PageMarginFallsBackToTheDefaultTrimSize()
        ' A known trim size gives its own margins, while 5x8, which has no entry, falls back to a
        ' 6 in wide page.
        Assert.Equal(8.5, Macros.getPageMarginFromPageSizeToPageMarginMap("8.5x11").pageWidth)
        Assert.Equal(6.0, Macros.getPageMarginFromPageSizeToPageMarginMap("5x8").pageWidth)
        ' A newly opened plain document reports the 8.5x11 page size.
        Assert.Equal("8.5x11", KindleAddInUtility.getPageSize(fx.Open("Text")))
    End Sub

    <Fact>
    Public Sub ElementNamesFollowTheSelectedStyles()
        Dim doc As Word.Document = fx.Open("template|" & Path.Combine(KindleAddInUtility.getProgramFolder(), "Classic_6x9-1.0.dotx"),
                                           "KChapterTitle||One", "KPoem||Verse", "Text")
        fx.SelectParagraphs(1)
        Assert.Equal("Chapter Title", Macros.getElement())
        fx.SelectParagraphs(2)
        Assert.Equal("Poem", Macros.getElement())
        fx.SelectParagraphs(3)
        ' Unstyled text is named as the default body text.
        Assert.Equal("Body Text [Default]", Macros.getElement())
        fx.SelectParagraphs(1, 2)
        ' A selection that spans two element styles gets no single name.
        Assert.Equal("Multiple elements", Macros.getElement())
    End Sub

    <Fact>
    Public Sub EnabledStateFollowsConversion()
        fx.Open("Text")
        Dim enabled = Function(id As String) fx.Host.Callback(id, "getEnabled")
        ' Before conversion only the convert and preview buttons are on; conversion flips the
        ' element gallery and the convert button, while preview stays on throughout.
        Assert.True(enabled("ConvertForKindleBtn"))
        Assert.False(enabled("BookBodyElementsGallery"))
        Assert.True(enabled("PreviewBtn"))
        AddInJobTests.Convert(fx)
        Assert.False(enabled("ConvertForKindleBtn"))
        Assert.True(enabled("BookBodyElementsGallery"))
        Assert.True(enabled("PrepForPublishGallery"))
        Assert.True(enabled("PreviewBtn"))
    End Sub

    <Fact>
    Public Sub GalleriesListTheirItemsTipsAndImages()
        Dim tab As Kindle_Tab = fx.Host.RibbonObject
        ' Expected item counts per gallery are 5, 6 and 8, 19 in all.
        Dim expected As New Dictionary(Of String, Integer) From {{"TitlePageElementsGallery", 5}, {"BookStartandEndElementsGallery", 6}, {"BookBodyElementsGallery", 8}}
        Dim ids As New List(Of String)
        For Each gallery In expected
            Dim control As New RibbonControl(gallery.Key)
            Assert.Equal(gallery.Value, tab.GetItemCount(control))
            For i As Integer = 0 To gallery.Value - 1
                ids.Add(tab.GetItemId(control, i))
                ' Every item must have a screen tip, a super tip and an image.
                Assert.NotEqual("", tab.GetItemScreenTip(control, i))
                Assert.NotEqual("", tab.GetItemSuperTip(control, i))
                Assert.NotNull(tab.GetItemImage(control, i))
            Next
        Next
        ' 19 distinct ids for 19 items means no id repeats within or across the galleries.
        Assert.Equal(19, ids.Distinct().Count())
        ' The last body item, at index 7, is the separator.
        Assert.Equal(StyleIdentifier.SEPARATOR, ids.Last())
        Assert.Equal("Separator", tab.GetItemScreenTip(New RibbonControl("BookBodyElementsGallery"), 7))
        ' HelpGallery answers 0 items through this callback.
        Assert.Equal(0, tab.GetItemCount(New RibbonControl("HelpGallery")))
        Assert.NotNull(tab.GetSeparatorImage(New RibbonControl("SeparatorBtn")))
    End Sub

    <Fact>
    Public Sub NamesJoinAndSplitAsTheMenusShowThem()
        ' The separator appears only when both sides have text; a side that is Nothing or empty is
        ' dropped, and two empty sides give an empty string.
        Assert.Equal("A & B", KindleAddInUtility.getConcatenatedString("A", "B", " & "))
        Assert.Equal("B", KindleAddInUtility.getConcatenatedString(Nothing, "B", " & "))
        Assert.Equal("A", KindleAddInUtility.getConcatenatedString("A", "", " & "))
        Assert.Equal("", KindleAddInUtility.getConcatenatedString("", "", " & "))
        ' The style's leading K goes and each later capital starts a word.
        Assert.Equal(" Chapter First Paragraph", KindleAddInUtility.getCommonName(StyleConstants.KCHAPTER_FIRST_PARAGRAPH))
        Assert.Equal(" Poem", KindleAddInUtility.getCommonName(StyleConstants.KPOEM))
    End Sub

    <Fact>
    Public Sub HeaderScanJoinsRunsAndFindsTheFirstTitlePage()
        ' Two adjacent author names, text, a third author, the book title and a section break,
        ' then text, a page break, a chapter title and a second book title.
        fx.Open("template|" & Path.Combine(KindleAddInUtility.getProgramFolder(), "Classic_6x9-1.0.dotx"),
                "KAuthorName||Ann", "KAuthorName||Bob", "Text", "KAuthorName||Cy", "KBookTitle||Book", "<<section>>",
                "Text", "<<page>>", "KChapterTitle||One", "KBookTitle||Other")
        Dim author As String = "", title As String = ""
        Dim page As Integer = 0, section As Integer = 0
        Dim found As Boolean = False
        ' The scan fills the variables passed in: adjacent author paragraphs join with " & " while
        ' Cy, set apart by text, is left out, and only the first book title is taken.
        Macros.getHeaderAndFooterText(author, title, page, section, found)
        Assert.Equal({"Ann & Bob", "Book"}, {author, title})
        Assert.True(found)
        ' Both this scan and the footer scan report page 3 in section 2.
        Assert.Equal({3, 2}, {page, section})
        page = 0 : section = 0 : found = False
        Macros.getFooterFirstOccurrence(page, section, found)
        Assert.Equal({3, 2}, {page, section})
        ' With found already True, the footer scan keeps the page it was given, so 9 stays.
        found = True : page = 9
        Macros.getFooterFirstOccurrence(page, section, found)
        Assert.Equal(9, page)
    End Sub

    <Fact>
    Public Sub MetricsAreStoredObfuscatedAndReadBackPlain()
        ' Flushing first empties the pending metrics, so the readback below holds only this test's
        ' rows.
        MetricManager.flushMetrics()
        SqliteDBUtility.logMetric("Name", "Value", "book-1")
        Using connection As New SQLiteConnection(DBConstants.CONNECTION_STRING)
            connection.Open()
            ' The stored name column starts with #M# and does not hold the name as plain text.
            Dim stored As String = New SQLiteCommand("SELECT Na FROM M_T", connection).ExecuteScalar()
            Assert.StartsWith("#M#", stored)
            Assert.DoesNotContain("Name", stored)
        End Using
        ' An empty value and an empty book id are dropped from the readback entirely.
        SqliteDBUtility.logMetric("Empty", "", "")
        ' Readback joins the rows in the order logged, each as /metric-:name with @v= and /bookId:
        ' parts only when present, and appends the metric suffix and the app id with version once
        ' at the end.
        Assert.Equal("/metric-:Name@v=Value/bookId:book-1/metric-:Empty" & Common.METRIC_SUFFIX_URL & KindleAddInUtility.getAppIdWithVersion(), fx.Metrics())
    End Sub
End Class
