' Resizes the text of the active Word document toward Common.FONT_SIZE. It first sets all text to
' the default font, then tallies the font size of each paragraph outside tables, picks the most
' frequent size and grows or shrinks the whole document in supported-size steps. The constructor
' builds the progress dialog, and startScaling runs the work on a BackgroundWorker while that
' dialog blocks the caller. Progress is a running step count in completedWork, reported through
' ProgressChanged, and the completion handler closes the dialog, which releases startScaling.
Imports System.ComponentModel

Partial Public Class ScaleFontSizeWorker
    Private WithEvents backgroundWorker As New BackgroundWorker()

    Private optimizationStatus As OptimizationProgressBar = New OptimizationProgressBar()
    Private maxValue As Integer = 0
    Private parasCount As Integer = 0
    Private completedWork As Integer = 0

    Public Sub New()
        updateParasCount()
        ' One step for the font reset, one per paragraph, and at most one per supported size for
        ' the grow or shrink steps.
        maxValue = parasCount + Common.SUPPORTED_FONT_SIZE.Length + 1
        optimizationStatus.CreateForm(maxValue)
    End Sub

    Public Sub startScaling()
        backgroundWorker.WorkerReportsProgress = True
        backgroundWorker.RunWorkerAsync()
        optimizationStatus.ShowForm()
    End Sub

    Private Sub _BGW_DoWork(sender As Object, e As DoWorkEventArgs) Handles backgroundWorker.DoWork
        Dim application = KindleAddInUtility.GetApplicationObject()
        ' Turned off during the edits and back on at the end; on failure the completion handler
        ' turns it back on.
        application.ScreenUpdating = False
        Dim doc As Microsoft.Office.Interop.Word.Document = KindleAddInUtility.GetActiveDocument()
        doc.Content.Font.Name = Common.DEFAULT_FONT
        completedWork = completedWork + 1
        backgroundWorker.ReportProgress(completedWork)

        ' Late-bound dictionary from font size to the number of paragraphs with that size; a
        ' paragraph of mixed sizes reports Word's undefined size value, which is counted like any
        ' other key.
        Dim fontBlock = CreateObject("scripting.dictionary")
        Dim paras = 0

        For Each para In doc.Paragraphs
            Dim range As Microsoft.Office.Interop.Word.Range = para.Range
            If (range.Information(Microsoft.Office.Interop.Word.WdInformation.wdWithInTable)) Then
                Continue For
            End If
            completedWork = completedWork + 1
            backgroundWorker.ReportProgress(completedWork)
            Dim font As Microsoft.Office.Interop.Word.Font = range.Font
            Dim fontSize As Single = font.Size
            If (fontBlock.Exists(fontSize)) Then
                fontBlock.Item(fontSize) = fontBlock.Item(fontSize) + 1
            Else
                fontBlock.Add(fontSize, 1)
            End If
            paras = paras + 1
            ' parasCount includes table paragraphs, so this limit counts only the non-table
            ' paragraphs already tallied.
            If (paras = parasCount) Then
                Exit For
            End If
        Next


        Dim maxFontSize As Single = 0
        Dim maxCount = 0
        ' Strict ">" keeps the first size seen on a tie; with no paragraphs counted, maxFontSize
        ' stays 0 and the grow branch runs.
        For Each key In fontBlock
            If (fontBlock.Item(key) > maxCount) Then
                maxCount = fontBlock.Item(key)
                maxFontSize = key
            End If
        Next

        doc.Content.Select()
        Dim selection As Microsoft.Office.Interop.Word.Selection = KindleAddInUtility.GetSelection()
        Dim selectionFont As Microsoft.Office.Interop.Word.Font = selection.Font

        If (maxFontSize < Common.FONT_SIZE) Then
            Dim smallerFont As Single = KindleAddInUtility.getLargestFontSizeSmallerThanKey(maxFontSize)
            ' Example: if the next smaller supported size is at index 3 and FONT_SIZE at index 5,
            ' Grow runs twice.
            Dim increaseFontSizeBy As Integer = Array.IndexOf(Common.SUPPORTED_FONT_SIZE, Common.FONT_SIZE) -
            Array.IndexOf(Common.SUPPORTED_FONT_SIZE, smallerFont)
            While (increaseFontSizeBy > 0)
                completedWork = completedWork + 1
                backgroundWorker.ReportProgress(completedWork)
                selectionFont.Grow()
                increaseFontSizeBy = increaseFontSizeBy - 1
            End While
        ElseIf (maxFontSize > Common.FONT_SIZE) Then
            Dim largerFont As Single = KindleAddInUtility.getSmallestFontSizeGreaterThanKey(maxFontSize)
            Dim decreaseFontSizeBy As Integer = Array.IndexOf(Common.SUPPORTED_FONT_SIZE, largerFont) -
             Array.IndexOf(Common.SUPPORTED_FONT_SIZE, Common.FONT_SIZE)
            While (decreaseFontSizeBy > 0)
                completedWork = completedWork + 1
                backgroundWorker.ReportProgress(completedWork)
                selectionFont.Shrink()
                decreaseFontSizeBy = decreaseFontSizeBy - 1
            End While
        End If
        ' Moving to the first page collapses the whole-document selection made for resizing.
        selection.GoTo(What:=Microsoft.Office.Interop.Word.WdGoToItem.wdGoToPage, _
                   Which:=Microsoft.Office.Interop.Word.WdGoToDirection.wdGoToFirst)
        ' Only advances the count until it reaches maxValue, so the bar ends full however few
        ' steps the work above took.
        For Each para As Microsoft.Office.Interop.Word.Paragraph In doc.Paragraphs
            If completedWork >= maxValue Then
                Exit For
            End If
            completedWork = completedWork + 1
            backgroundWorker.ReportProgress(completedWork)
        Next
        application.ScreenUpdating = True
    End Sub

    Private Sub _BGW_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) _
        Handles backgroundWorker.ProgressChanged
        ' ProgressPercentage carries the step count, not a percentage; the bar's maximum turns it
        ' into one.
        optimizationStatus.UpdateProgress(e.ProgressPercentage)
    End Sub

    Private Sub _BGW_Completed(sender As Object, e As RunWorkerCompletedEventArgs) _
        Handles backgroundWorker.RunWorkerCompleted
        ' A failure in DoWork ends it before screen updating is switched back on.
        If e.Error IsNot Nothing Then
            MetricManager.logMetric("ERROR", e.Error.Message)
            KindleAddInUtility.GetApplicationObject().ScreenUpdating = True
        End If
        optimizationStatus.CloseForm()
    End Sub

    Private Sub updateParasCount()
        ' Counts every paragraph, table paragraphs included, so maxValue can exceed the real work,
        ' which the final loop makes up.
        parasCount = KindleAddInUtility.GetActiveDocument().Paragraphs.Count
    End Sub
End Class
