' Holds the add-in's constants in one module so other code reads them by name. Const values are
' compiled into each caller. The ReadOnly fields are set once, when the module is first touched:
' each URL field takes its appSettings key if present and otherwise the built-in default, so a
' config edit is seen only on the next load. Template file names are built from the name pieces
' below and parsed back by the regex and its group numbers.
Imports System.Configuration

''' <summary>
''' Constants shared across the add-in: registry paths, messages, tips, building block and undo
''' record names, sizes, URLs (read from the add-in's settings), and file and folder names.
''' </summary>
Public Module Common

    ' Registry: the same key that ConfigGenerator hands the service for appId and Version.
    Public Const FIRST_LOAD_REGISTRY_DATA As String = "HKEY_CURRENT_USER\Software\Amazon\KindleWordAddIn"
    ''' <summary>
    ''' Value name read under FIRST_LOAD_REGISTRY_DATA; the key paths here are full names that start
    ''' with their hive, the form Registry.GetValue takes.
    ''' </summary>
    Public Const VERSION_REGISTRY_DATA As String = "Version"
    ' The previewer's install folder is the default value of this key.
    Public Const KPR_REGISTRY_DATA As String = "HKEY_CURRENT_USER\Software\Amazon\KindlePreviewer"
    ''' <summary>
    ''' Joined to the install folder found under KPR_REGISTRY_DATA to reach the previewer's
    ''' executable.
    ''' </summary>
    Public Const KINDLE_PREVIEWER_APP As String = "KindlePreviewer.exe"
    ''' <summary>
    ''' The OS version is read as two value names under this key, major and minor, rather than as
    ''' one string.
    ''' </summary>
    Public Const HKLM_OS_REGISTRY As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion"
    Public Const HKLM_OS_REGISTRY_KEY_MAJOR_VERSION As String = "CurrentMajorVersionNumber"
    Public Const HKLM_OS_REGISTRY_KEY_MINOR_VERSION As String = "CurrentMinorVersionNumber"
    ''' <summary>
    ''' The default value of CurVer names the registered Word ProgID, with the version number as its
    ''' last dot-separated part.
    ''' </summary>
    Public Const HKCR_WORD_VERSION As String = "HKEY_CLASSES_ROOT\Word.Application\CurVer"

    ' Document properties
    Public Const BOOK_PROPERTY_NAME As String = "KindleBookId"
    Public Const THEME_PROPERTY_NAME As String = "KindleTheme"

    ' Template file names: type_size-version.extension, e.g. Classic_6x9-1.0.dotx. The regex reads
    ' the name without its extension back into template (1), trim size (2) and version (3).
    Public Const UNDERSCORE As String = "_"
    ''' <summary>
    ''' Composing the defaults: DEFAULT_TEMPLATE &amp; UNDERSCORE &amp; DEFAULT_PAGE_SIZE &amp;
    ''' HYPHEN &amp; TEMPLATE_VERSION &amp; DOT &amp; TEMPLATE_EXTENSION gives Classic_6x9-1.0.dotx.
    ''' </summary>
    Public Const HYPHEN As String = "-"
    Public Const DOT As String = "."
    Public Const TEMPLATE_VERSION As String = "1.0"
    Public Const TEMPLATE_EXTENSION As String = "dotx"
    ''' <summary>
    ''' Traced on Classic_5.5x8.5-1.0: group 1 is Classic, group 2 is 5.5x8.5 and group 3 is 1.0.
    ''' The pattern is anchored at both ends, so none of these match: a name still carrying .dotx, a
    ''' template name with digits, or a one-part version such as -1.
    ''' </summary>
    Public Const KINDLE_TEMPLATE_NAME_REGEX As String = "^([A-Za-z]+)_([0-9]+(?:\.[0-9]+)?x[0-9]+(?:\.[0-9]+)?)-([0-9]+\.[0-9]+)$"
    ''' <summary>
    ''' Must follow the order of the regex's capture groups; the (?:...) groups inside it do not
    ''' count.
    ''' </summary>
    Public Const KINDLE_TEMPLATE_BASE_NAME_GROUP_NUMBER As Integer = 1
    Public Const KINDLE_TEMPLATE_PAGE_SIZE_GROUP_NUMBER As Integer = 2
    Public Const KINDLE_TEMPLATE_VERSION_GROUP_NUMBER As Integer = 3
    Public Const DEFAULT_TEMPLATE As String = "Classic"
    Public Const DEFAULT_PAGE_SIZE As String = "6x9"
    Public Const TEMPLATE_INFO_JSON As String = "data\template-info.json"

    ' Fonts and layout
    Public Const NUMBER_OF_POINTS_IN_AN_INCH As Integer = 72
    Public Const DEFAULT_FONT As String = "Georgia"
    Public Const FONT_SIZE As Single = 12
    ' Ascending, and the same steps as Word's Grow and Shrink.
    Public ReadOnly SUPPORTED_FONT_SIZE As Single() = {8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36, 48, 72}
    Public Const LINE_SPACE As Single = 1
    Public Const LINES_TO_DROP As Integer = 3
    Public Const SHOW_GUTTER_CHANGE_ALERT_MESSAGE As Boolean = True

    ' Word's characters and find patterns (wildcards): spaces and tabs after and before a mark.
    Public Const SECTION_BREAK_CODE As Integer = 12
    ''' <summary>
    ''' Both breaks appear as character 12 in Word's text, so the character alone does not tell a
    ''' page break from a section break.
    ''' </summary>
    Public Const PAGE_BREAK_CODE As Integer = 12
    ''' <summary>
    ''' ^p is Word's paragraph-mark code for ordinary finds; wildcard finds, such as the two
    ''' patterns below, need ^13 instead.
    ''' </summary>
    Public Const PARAGRAPH_BREAK_CHARACTER As String = "^p"
    ''' <summary>
    ''' With wildcards on, ^13 is a paragraph mark, [ ^t] is one space or tab, and @ means one or
    ''' more of it. This matches a mark plus the spaces and tabs that start the next paragraph.
    ''' </summary>
    Public Const LEADING_SPACES_AND_TABS As String = "^13[ ^t]@"
    ''' <summary>
    ''' The mirror image: the spaces and tabs that end a paragraph, plus its mark.
    ''' </summary>
    Public Const TRAILING_SPACES_AND_TABS As String = "[ ^t]@^13"
    ''' <summary>
    ''' All 19 K styles of StyleConstants, which is every name there except NORMAL. ReadOnly fixes
    ''' only the array reference; its items can still be reassigned.
    ''' </summary>
    Public ReadOnly KINDLE_STYLES As String() = {StyleConstants.KBOOK_TITLE, StyleConstants.KBOOK_SUBTITLE, StyleConstants.KAUTHOR_NAME,
        StyleConstants.KDEDICATION, StyleConstants.KOPENING_QUOTE, StyleConstants.KOPENING_QUOTE_CREDIT, StyleConstants.KCHAPTER_QUOTE,
        StyleConstants.KCOPYRIGHT_TEXT, StyleConstants.KPAGE_TITLE, StyleConstants.KFIRST_PARAGRAPH, StyleConstants.KCHAPTER_TITLE,
        StyleConstants.KCHAPTER_SUBTITLE, StyleConstants.KSEPARATOR, StyleConstants.KBLOCK_QUOTE, StyleConstants.KSUBCHAPTER_TITLE,
        StyleConstants.KPART_TITLE, StyleConstants.KPART_SUBTITLE, StyleConstants.KPOEM, StyleConstants.KCHAPTER_FIRST_PARAGRAPH}
    ''' <summary>
    ''' Separator between joined parts: author names A and B become A &amp; B.
    ''' </summary>
    Public Const AUTHOR_NAME_HEADER_JOIN_STRING As String = " & "
    Public Const BOOK_TITLE_HEADER_JOIN_STRING As String = ": "

    ' Building blocks of the templates, one for each page of the insert-page gallery.
    Public Const BOOK_TITLE_PAGE As String = "Title Page"
    Public Const BOOK_OPENING_QUOTE_PAGE As String = "Opening Quote Page"
    ''' <summary>
    ''' This is Dedication Page, not StyleIdentifier.DEDICATION's dedication; qualify the name where
    ''' both are in scope.
    ''' </summary>
    Public Const DEDICATION As String = "Dedication Page"
    Public Const OTHER_PAGE As String = "Other Page"
    Public Const CHAPTER_TITLE_PAGE As String = "Chapter Page"
    Public Const PART_TITLE_PAGE As String = "Part Page"
    Public Const COPYRIGHT_PAGE As String = "Copyright Page"
    Public Const TABLE_OF_CONTENTS_PAGE As String = "Table of Contents Page"

    ' Undo record and metric names
    Public Const GET_STARTED As String = "Get Started"
    ''' <summary>
    ''' An undo record's name labels its group of edits in Word's undo list, so users see these
    ''' strings.
    ''' </summary>
    Public Const THEME_CHANGE As String = "Change Theme"
    Public Const PAGE_SIZE_CHANGE As String = "Change Trim Size"
    Public Const INSERT_SECTION_BREAK As String = "Insert Section Break"
    Public Const METRIC_STYLE_APPLICATION As String = "StyleApplied"
    Public Const METRIC_USER_ACTION As String = "UserAction"

    ' Messages
    Public Const MSG_KPR_NOT_INSTALLED As String = "Kindle Previewer is not installed. Install it to preview your book."
    ''' <summary>
    ''' Phrased as a question for a yes/no prompt, unlike MSG_SAVE_DOC, which only tells the user
    ''' what to do.
    ''' </summary>
    Public Const MSG_DOC_NOT_SAVED As String = "The document must be saved before preview. Save it now?"
    Public Const MSG_SAVE_DOC As String = "Save the document before previewing it."
    Public Const NOT_CONNECTED As String = "No internet connection. Connect and try again."
    Public Const GUTTER_CHANGE_MESSAGE As String = "The gutter of your book changes with its page count."
    Public Const TEMPLATE_PROPERTIES_NOT_LOADED As String = "The template information could not be loaded."
    Public Const NO_BOOK_TITLE_AND_AUTHOR_NAME_FOUND As String = "Mark a Book Title and an Author Name to insert the header."
    Public Const NO_BOOK_TITLE_FOUND As String = "Mark a Book Title to insert the header."
    Public Const NO_AUTHOR_NAME_FOUND As String = "Mark an Author Name to insert the header."
    Public Const NO_TITLE_PAGE_FOUND_FOR_FOOTER As String = "Mark a Chapter Title or a Page Title to insert page numbers."
    Public Const AUTO_UPDATE_TITLE As String = "UPDATE AVAILABLE"

    ' Progress dialog of the conversion
    Public Const OPTIMIZE_FORM_TITLE As String = "Preparing your book"
    ''' <summary>
    ''' Ends with a space so the item name can follow it directly.
    ''' </summary>
    Public Const OPTIMIZE_LABEL As String = "Optimizing: "
    Public Const OPTIMIZE_FORM_WIDTH As Integer = 400
    Public Const OPTIMIZE_FORM_HEIGHT As Integer = 150
    ''' <summary>
    ''' Pixels: the bar spans x 20 to 20 + 340 = 360 of the 400-wide form, and starts 50 down in its
    ''' 150 height.
    ''' </summary>
    Public Const PROGRESS_BAR_WIDTH As Integer = 340
    Public Const PROGRESS_BAR_LOCATION_X As Integer = 20
    Public Const PROGRESS_BAR_LOCATION_Y As Integer = 50

    ' Gallery tips
    Public Const SCREEN_TIP_BOOK_TITLE As String = "Book Title"
    ''' <summary>
    ''' One screen tip and one super tip for each of StyleIdentifier's 19 gallery ids. The screen
    ''' tip is the short heading; the super tip is the longer text shown under it.
    ''' </summary>
    Public Const SCREEN_TIP_BOOK_SUBTITLE As String = "Book Subtitle"
    Public Const SCREEN_TIP_AUTHOR_NAME As String = "Author Name"
    Public Const SCREEN_TIP_PART_TITLE As String = "Part Title"
    Public Const SCREEN_TIP_PART_SUBTITLE As String = "Part Subtitle"
    Public Const SCREEN_TIP_PAGE_TITLE As String = "Other Page Title"
    Public Const SCREEN_TIP_FIRST_PARAGRAPH As String = "First Paragraph"
    Public Const SCREEN_TIP_OPENING_QUOTE As String = "Opening Quote"
    Public Const SCREEN_TIP_OPENING_QUOTE_CREDIT As String = "Opening Quote Credit"
    Public Const SCREEN_TIP_DEDICATION As String = "Dedication Text"
    Public Const SCREEN_TIP_COPYRIGHT_TEXT As String = "Copyright Text"
    Public Const SCREEN_TIP_CHAPTER_TITLE As String = "Chapter Title"
    Public Const SCREEN_TIP_CHAPTER_SUBTITLE As String = "Chapter Subtitle"
    Public Const SCREEN_TIP_CHAPTER_FIRST_PARAGRAPH As String = "Chapter First Paragraph"
    Public Const SCREEN_TIP_BLOCK_QUOTE As String = "Block Quote"
    Public Const SCREEN_TIP_POEM As String = "Poem"
    Public Const SCREEN_TIP_CHAPTER_QUOTE As String = "Chapter Quote"
    Public Const SCREEN_TIP_SUBCHAPTERTITLE As String = "Subchapter Title"
    Public Const SCREEN_TIP_SEPARATOR As String = "Separator"
    Public Const SUPER_TIP_BOOK_TITLE As String = "The title of your book, on its title page."
    Public Const SUPER_TIP_BOOK_SUBTITLE As String = "The subtitle of your book, below its title."
    Public Const SUPER_TIP_AUTHOR_NAME As String = "The name of the author, on the title page."
    Public Const SUPER_TIP_PART_TITLE As String = "The title of a part; it starts a new page."
    Public Const SUPER_TIP_PART_SUBTITLE As String = "The subtitle of a part, below its title."
    Public Const SUPER_TIP_PAGE_TITLE As String = "The title of a page such as Acknowledgements; it starts a new page."
    Public Const SUPER_TIP_FIRST_PARAGRAPH As String = "The first paragraph of a page such as the preface."
    Public Const SUPER_TIP_OPENING_QUOTE As String = "A quote at the start of the book."
    Public Const SUPER_TIP_OPENING_QUOTE_CREDIT As String = "Who said the opening quote."
    Public Const SUPER_TIP_DEDICATION As String = "The dedication of the book."
    Public Const SUPER_TIP_COPYRIGHT_TEXT As String = "The copyright notice of the book."
    Public Const SUPER_TIP_CHAPTER_TITLE As String = "The title of a chapter; it starts a new page and enters the table of contents."
    Public Const SUPER_TIP_CHAPTER_SUBTITLE As String = "The subtitle of a chapter, below its title."
    Public Const SUPER_TIP_CHAPTER_FIRST_PARAGRAPH As String = "The first paragraph of a chapter, with a drop cap."
    Public Const SUPER_TIP_BLOCK_QUOTE As String = "A long quotation set apart from the text."
    Public Const SUPER_TIP_POEM As String = "Lines of verse."
    Public Const SUPER_TIP_CHAPTER_QUOTE As String = "A quote at the start of a chapter."
    Public Const SUPER_TIP_SUBCHAPTERTITLE As String = "The title of a section inside a chapter."
    Public Const SUPER_TIP_SEPARATOR As String = "A break between scenes, in the symbols of the theme."

    ' Servers (the appSettings of KindleCreateAddIn.dll.config point them elsewhere) and their
    ' request parts
    Public ReadOnly FORESTER_URL As String = If(ConfigurationManager.AppSettings("MetricsUrl"), "https://metrics.example/1/action")
    ''' <summary>
    ''' Appended to FORESTER_URL. The query ends with session=kca_, so a session value must be
    ''' concatenated right after it; the other upper-case tokens are literal text here.
    ''' </summary>
    Public Const METRIC_SUFFIX_URL As String = "?marketplaceId=MARKETPLACE_ID&requestId=kca-request-id&session=kca_"
    ''' <summary>
    ''' Like the other URL fields, AppSettings returns Nothing when the key is missing, and If(a, b)
    ''' then falls back to the default.
    ''' </summary>
    Public ReadOnly DET_HOST As String = If(ConfigurationManager.AppSettings("UploadsHost"), "https://uploads.example")
    Public Const DET_DSN_NAME As String = "kca"
    Public Const DET_DEVICE_TYPE As String = "DEVICE_TYPE_ID"
    Public ReadOnly UPDATES_JSON_URL As String = If(ConfigurationManager.AppSettings("UpdatesJsonUrl"), "https://updates.example/kca/update.json")
    Public ReadOnly ONLINE_CHECK_URL As String = If(ConfigurationManager.AppSettings("OnlineCheckUrl"), "http://www.google.com")
    ''' <summary>
    ''' Content type and method of the update-info request to UPDATES_JSON_URL.
    ''' </summary>
    Public Const UPDATES_JSON_CONTENT_TYPE As String = "application/json"
    Public Const UPDATES_JSON_METHOD As String = "GET"
    Public Const NOTICES_LINK As String = "https://help.example/notices"
    Public Const TERMS_LINK As String = "https://help.example/conditions-of-use"
    Public Const PRIVACY_LINK As String = "https://help.example/privacy"
    Public Const FEEDBACK_MAIL_ID As String = "mailto:kca-feedback@example.com"
    Public Const FEEDBACK_SUBJECT As String = "Feedback on Kindle Create Add-in"
    ''' <summary>
    ''' A String.Format pattern in which {0} takes the comment: String.Format(FEEDBACK_MESSAGE,
    ''' "Nice") gives Comments: Nice.
    ''' </summary>
    Public Const FEEDBACK_MESSAGE As String = "Comments: {0}"

    ' Timers (milliseconds)
    Public Const TIMER_INTERVAL As Integer = 300000
    ''' <summary>
    ''' 3600000 ms is one hour; TIMER_INTERVAL's 300000 ms is five minutes.
    ''' </summary>
    Public Const UPDATES_PERIOD As Integer = 3600000
    ''' <summary>
    ''' Counted in days, not milliseconds. AppData adds it to Now for its default NextFeedbackPopup,
    ''' which is therefore 30 days after the object is created.
    ''' </summary>
    Public Const FEEDBACK_POP_UP_DURATION_DAYS As Integer = 30

    ' Files and folders inside the program folder
    Public Const UPLOADS_FOLDER As String = "uploads"
    Public Const FEEDBACK_DIR As String = "feedback"
    Public Const FEEDBACK_FILES_DIR As String = "files"
    Public Const FEEDBACK_FILE_EXTENSION As String = ".json"
    ''' <summary>
    ''' Appended to a base name, so a name X gives X_feedback.zip.
    ''' </summary>
    Public Const FEEDBACK_ZIP_FILE_SUFFIX As String = "_feedback.zip"
    Public Const UPDATES_JSON_LOCATION As String = "updates\update.json"
    Public Const UPDATES_EXE_LOCATION As String = "updates\KindleCreateAddInSetup.exe"
    Public Const GUIDE_PDF As String = "data\UserGuide.pdf"
    Public Const SAMPLE_DOCX As String = "data\Sample.docx"

End Module
