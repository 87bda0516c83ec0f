Public Class EventHandler
    Inherits Object

    Private LOG As Global.KindleCreateAddIn.KCALogger

    Public WithEvents App As Microsoft.Office.Interop.Word.Application

    Public Sub New()
        MyBase.New()
        LOG = LoggerInstance.getLogger()


    End Sub


    ''' <summary>
    ''' 1. Verify that the file is a kindle file.
    ''' 2. Set the template from the name of the template attached to the document.
    ''' 3. Set the trim size of the document from the name of the template attached to the document.
    ''' </summary>
    Private Sub App_DocumentChange() Handles App.DocumentChange
        LOG.logInfo("Document Change")

        Dim attachedTemplateString As String


        Dim doc As Microsoft.Office.Interop.Word.Document = Nothing

        ' Stays False unless the attached template is recognised.
        Dim isKindleBook As Boolean = False
        ' Reading ActiveDocument throws when Word has no document open; returning here leaves the
        ' tab's template, trim size and Kindle flag as they were.
        Try
            doc = Globals.ThisAddIn.Application.ActiveDocument
        Catch ex As Exception
            LOG.logError("Unable to get Current Document", ex)
            Return
        End Try

        attachedTemplateString = doc.BuiltInDocumentProperties(Microsoft.Office.Interop.Word.WdBuiltInProperty.wdPropertyTemplate).Value

        If KindleAddInUtility.isValidKindleTemplate(attachedTemplateString) Then
            isKindleBook = True
            Dim templateName As String = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(attachedTemplateString)
            Dim trimSize As String = KindleTemplateHelper.getTrimSizeFromAttachedTemplate(attachedTemplateString)
            Kindle_Tab.setCurrentTemplate(templateName)
            Kindle_Tab.setCurrentTrimSize(trimSize)
            LOG.logInfo("Book Id: " & KindleAddInUtility.getBookId())
        End If

        ' Runs for every document change, so switching to a non-template document clears the flag
        ' set for an earlier one.
        Kindle_Tab.setIsKindleBook(isKindleBook)
    End Sub

    Private Sub App_WindowSelectionChange(ByVal Sel As Microsoft.Office.Interop.Word.Selection) Handles App.WindowSelectionChange
        Kindle_Tab.UpdateLabel()
    End Sub

    ''' <summary>
    '''     Runs whenever a document is saved.
    ''' 
    ''' Run all updates on meta data here that need to be checked before publishing.
    ''' </summary>
    Private Sub App_DocumentBeforeSave() Handles App.DocumentBeforeSave
        LOG.logInfo("Document Saved")
        ' The flag reflects the last DocumentChange, so the gutter and table of contents are only
        ' touched in documents recognised as template-based.
        If Kindle_Tab.getIsKindleBook() Then
            Macros.setGutter(Common.SHOW_GUTTER_CHANGE_ALERT_MESSAGE)
            Macros.updateTableOfContents()


            LOG.logInfo("Book Id: " & KindleAddInUtility.getBookId())


        End If


    End Sub

End Class
