' Applies a named Word style to the paragraphs under the current selection. The helper keeps the
' application, document and selection it was built with. Each call reads the selection's range at
' that moment, widens it to whole paragraphs, trims spaces and tabs next to paragraph marks
' through find-and-replace, and then sets the style.
Imports Word = Microsoft.Office.Interop.Word

Public Class StyleApplicationHelper

    Private _mApp As Word.Application
    Private _mDocument As Word.Document
    Private _mSelection As Word.Selection

    Sub New(app As Word.Application, document As Word.Document, selection As Word.Selection)
        _mApp = app
        _mDocument = document
        _mSelection = selection
    End Sub

    ''' <summary>
    ''' True when the range reaches the document's final character, so it includes the last
    ''' paragraph mark.
    ''' </summary>
    Private Function isEndOfDocument(selectedRange As Word.Range) As Boolean
        Return (selectedRange.End = _mDocument.Range.End)
    End Function

    Private Sub styleNotFound(styleName As String)
        MetricManager.logMetric("StyleNotFound-" & styleName, "")
    End Sub

    ''' <summary>
    ''' Moves the start back to the start of the range's first paragraph and the end forward to the
    ''' end of paragraph paraCount. For example, a range from the middle of one paragraph to the
    ''' middle of the next has paraCount 2 and grows to cover both paragraphs in full.
    ''' </summary>
    Private Sub extendSelectedRange(selectedRange As Word.Range, paraCount As Integer)
        If IsNothing(selectedRange) Then
            Return
        End If
        Dim firstParaRange As Word.Range = selectedRange.Paragraphs(1).Range
        Dim compareRange As Word.Range = selectedRange.Paragraphs(paraCount).Range
        If Not IsNothing(firstParaRange) AndAlso Not selectedRange.Start = firstParaRange.Start Then
            selectedRange.Start = firstParaRange.Start
        End If
        If Not IsNothing(firstParaRange) AndAlso selectedRange.End < compareRange.End Then
            selectedRange.End = compareRange.End
        End If
    End Sub

    Private Sub removeSpacesAfterParagraphBreak(range As Word.Range)
        KindleAddInUtility.findAndReplace(range, Common.LEADING_SPACES_AND_TABS, Common.PARAGRAPH_BREAK_CHARACTER)
    End Sub

    Private Sub removeSpacesBeforeParagraphBreak(range As Word.Range)
        KindleAddInUtility.findAndReplace(range, Common.TRAILING_SPACES_AND_TABS, Common.PARAGRAPH_BREAK_CHARACTER)
    End Sub
    ''' <summary>
    ''' Styles whole paragraphs: the selection grows to the paragraphs it touches (a first-paragraph
    ''' style takes only the first), spaces and tabs around their marks go (the document's last mark
    ''' stays as it is), then the style is applied. A style the document lacks is only logged.
    ''' </summary>
    Public Sub applyStyleToSelectedParagraphs(styleName As String)
        ' The count is taken before any widening, so it includes every paragraph the selection
        ' touches, even partly.
        Dim selectedRange As Word.Range = _mSelection.Range
        Dim paraCount As Integer = selectedRange.Paragraphs.Count
        If KindleAddInUtility.isFirstParagraphStyle(styleName) Then
            selectedRange = selectedRange.Paragraphs(1).Range
            paraCount = 1
        End If
        extendSelectedRange(selectedRange, paraCount)
        removeSpacesAfterParagraphBreak(selectedRange)
        If Not isEndOfDocument(selectedRange) Then
            removeSpacesBeforeParagraphBreak(selectedRange)
        End If
        Try
            selectedRange.Style = _mDocument.Styles(styleName)
        Catch ex As Exception
            styleNotFound(styleName)
        End Try
    End Sub
End Class
