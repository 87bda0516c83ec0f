''' <summary>
''' Names of the Kindle styles that the templates define, and Word's Normal style.
''' </summary>
Public Class StyleConstants
    ''' <summary>
    ''' Left out of Common.KINDLE_STYLES, which lists every other name in this class.
    ''' </summary>
    Public Const NORMAL As String = "Normal"
    ''' <summary>
    ''' Each K style has a StyleIdentifier id whose value is the style name without the K,
    ''' lower-cased: KBookTitle pairs with booktitle, and all 19 follow this pattern.
    ''' </summary>
    Public Const KBOOK_TITLE As String = "KBookTitle"
    Public Const KBOOK_SUBTITLE As String = "KBookSubtitle"
    Public Const KAUTHOR_NAME As String = "KAuthorName"
    Public Const KDEDICATION As String = "KDedication"
    Public Const KOPENING_QUOTE As String = "KOpeningQuote"
    Public Const KOPENING_QUOTE_CREDIT As String = "KOpeningQuoteCredit"
    Public Const KCHAPTER_QUOTE As String = "KChapterQuote"
    Public Const KCOPYRIGHT_TEXT As String = "KCopyrightText"
    Public Const KPAGE_TITLE As String = "KPageTitle"
    Public Const KFIRST_PARAGRAPH As String = "KFirstParagraph"
    Public Const KCHAPTER_TITLE As String = "KChapterTitle"
    Public Const KCHAPTER_SUBTITLE As String = "KChapterSubtitle"
    Public Const KSEPARATOR As String = "KSeparator"
    Public Const KBLOCK_QUOTE As String = "KBlockQuote"
    Public Const KSUBCHAPTER_TITLE As String = "KSubchapterTitle"
    Public Const KPART_TITLE As String = "KPartTitle"
    Public Const KPART_SUBTITLE As String = "KPartSubtitle"
    Public Const KPOEM As String = "KPoem"
    ''' <summary>
    ''' A new style here is not in Common.KINDLE_STYLES until it is added to that array by hand.
    ''' </summary>
    Public Const KCHAPTER_FIRST_PARAGRAPH As String = "KChapterFirstParagraph"
End Class
