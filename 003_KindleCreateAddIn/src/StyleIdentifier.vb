''' <summary>
''' Item ids of the element galleries; a template's AssetMap keys its images by the same ids.
''' </summary>
Public Class StyleIdentifier
    ''' <summary>
    ''' Lower-case ids, one for each of the 19 gallery items; Common has one SCREEN_TIP_ and one
    ''' SUPER_TIP_ constant for each id.
    ''' </summary>
    Public Const BOOK_TITLE As String = "booktitle"
    Public Const BOOK_SUBTITLE As String = "booksubtitle"
    Public Const AUTHOR_NAME As String = "authorname"
    Public Const PART_TITLE As String = "parttitle"
    Public Const PART_SUBTITLE As String = "partsubtitle"
    Public Const PAGE_TITLE As String = "pagetitle"
    Public Const FIRST_PARAGRAPH As String = "firstparagraph"
    Public Const OPENING_QUOTE As String = "openingquote"
    Public Const OPENING_QUOTE_CREDIT As String = "openingquotecredit"
    ''' <summary>
    ''' Has the same member name as Common.DEDICATION, whose value is Dedication Page; qualify it
    ''' with the class or module name.
    ''' </summary>
    Public Const DEDICATION As String = "dedication"
    Public Const COPYRIGHT_TEXT As String = "copyrighttext"
    Public Const CHAPTER_TITLE As String = "chaptertitle"
    Public Const CHAPTER_SUBTITLE As String = "chaptersubtitle"
    Public Const CHAPTER_FIRST_PARAGRAPH As String = "chapterfirstparagraph"
    Public Const BLOCK_QUOTE As String = "blockquote"
    Public Const POEM As String = "poem"
    Public Const CHAPTER_QUOTE As String = "chapterquote"
    Public Const SUBCHAPTER_TITLE As String = "subchaptertitle"
    Public Const SEPARATOR As String = "separator"
End Class
