' Shared helpers for a Word add-in. They fetch the running Word application, the active document
' and the selection, and they read and write registry values that flag a first launch and hold a
' lasting app ID. They also build file and template names and edit documents through Word's Find,
' custom properties and undo records. Most document helpers go through GetApplicationObject and
' GetActiveDocument, which log any failure via handleException and return Nothing, so callers must
' check for Nothing. APP_ID is shared state: SetAppId (also run by GetAppID) fills it, and
' getAppIdWithVersion reads it.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Cryptography

Imports Microsoft.Office.Tools.Word
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Imports Microsoft.Win32

Imports Word = Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core

Public Class KindleAddInUtility

    Private Shared LOG As KCALogger = LoggerInstance.getLogger()
    ''' <summary>
    ''' Stays Nothing until SetAppId or GetAppID runs; getAppIdWithVersion reads it without filling
    ''' it first.
    ''' </summary>
    Public Shared APP_ID As String = Nothing

    ''' <summary>
    ''' Any exception from reaching the add-in's application is logged and reported as an ERROR
    ''' metric, and Nothing is returned instead of the exception being raised.
    ''' </summary>
    Public Shared Function GetApplicationObject() As Word.Application
        Dim application As Word.Application = Nothing
        Try
            application = Globals.ThisAddIn.Application
        Catch e As Exception
            handleException(e)
        End Try
        Return application
    End Function

    ''' <summary>
    ''' Returns Nothing both when the application is unavailable and when reading ActiveDocument
    ''' throws, for example when no document is open.
    ''' </summary>
    Public Shared Function GetActiveDocument() As Word.Document
        Dim doc As Word.Document = Nothing
        Dim application As Word.Application = GetApplicationObject()
        Try
            If Not IsNothing(application) Then
                doc = application.ActiveDocument
            End If
        Catch e As Exception
            handleException(e)
        End Try
        Return doc
    End Function

    Public Shared Function GetSelection() As Word.Selection
        Dim selection As Word.Selection = Nothing
        Dim application As Word.Application = GetApplicationObject()
        Try
            If Not IsNothing(application) Then
                selection = application.Selection
            End If
        Catch e As Exception
            handleException(e)
        End Try
        Return selection
    End Function

    ''' <summary>
    ''' Reads the value named by DBNull.Value.ToString under KPR_REGISTRY_DATA and appends
    ''' KINDLE_PREVIEWER_APP after a backslash; when the value is missing, Nothing is returned
    ''' unchanged.
    ''' </summary>
    Public Shared Function getKPRPath() As String
        Dim kprPath As String = My.Computer.Registry.GetValue(KPR_REGISTRY_DATA, DBNull.Value.ToString, Nothing)
        If Not IsNothing(kprPath) Then
            kprPath = kprPath & "\" & KINDLE_PREVIEWER_APP
        End If
        Return kprPath
    End Function

    ''' <summary>
    ''' Acts as a one-shot flag: a missing "install" value defaults to True, and it is then written
    ''' as False, so only the first call after the value is reset returns True.
    ''' </summary>
    Public Shared Function isFirstLaunchOfCurrentVersion() As Boolean
        Dim isFirstLaunch As Boolean = False
        Dim installFlag As Boolean = My.Computer.Registry.GetValue(FIRST_LOAD_REGISTRY_DATA, "install", True)
        If installFlag Then
            isFirstLaunch = True
            My.Computer.Registry.SetValue(FIRST_LOAD_REGISTRY_DATA, "install", False)
        End If
        Return isFirstLaunch
    End Function

    ''' <summary>
    ''' A new GUID is created only when the registry holds no appId; that path also persists the
    ''' GUID and logs the NewInstallation and platform metrics, so these metrics are sent once per
    ''' stored ID.
    ''' </summary>
    Public Shared Sub SetAppId()
        APP_ID = My.Computer.Registry.GetValue(FIRST_LOAD_REGISTRY_DATA, "appId", Nothing)
        If IsNothing(APP_ID) Then
            APP_ID = Guid.NewGuid().ToString()
            My.Computer.Registry.SetValue(FIRST_LOAD_REGISTRY_DATA, "appId", APP_ID)
            MetricManager.logMetric(New Metric("NewInstallation", "", ""))
            logPlatformMetrics()
        End If
    End Sub

    Public Shared Function getCurrentVersion() As String
        Return My.Computer.Registry.GetValue(FIRST_LOAD_REGISTRY_DATA, VERSION_REGISTRY_DATA, Nothing)
    End Function
    Public Shared Function getAppIdWithVersion() As String
        Return getCurrentVersion() + "_" + APP_ID
    End Function
    ''' <summary>
    ''' Inserts a paragraph and then undoes it inside one custom undo record named through
    ''' getCommonName, before checking whether the document has unsaved changes.
    ''' </summary>
    Public Shared Function getCurrentFilePath() As String
        Dim doc As Word.Document = Globals.ThisAddIn.Application.ActiveDocument
        Dim undoRecord As Word.UndoRecord = GetApplicationObject().UndoRecord
        undoRecord.StartCustomRecord(getCommonName("Launch KPR"))
        Dim selection As Word.Selection = GetSelection()
        selection.TypeParagraph()
        undoRecord.EndCustomRecord()
        GetActiveDocument().Undo()
        ' On Yes the document is saved; on No, a document never written to disk gets the
        ' MSG_SAVE_DOC message and Nothing; otherwise the path of the last saved copy is returned.
        If Not doc.Saved Then
            Dim result As MsgBoxResult = MsgBox(MSG_DOC_NOT_SAVED, MsgBoxStyle.YesNo, "SAVE FOR PREVIEW")
            If result = MsgBoxResult.Yes Then
                doc.Save()
            ElseIf result = MsgBoxResult.No Then
                If Not IO.File.Exists(doc.FullName) Then
                    MsgBox(MSG_SAVE_DOC)
                    Return Nothing
                End If
            End If
        End If
        Return doc.FullName
    End Function

    Public Shared Function getProgramFolder() As String
        ' Root folder for the add-in's own files, placed under the roaming application-data
        ' folder; the features JSON and installer paths below are built from it.
        Return System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "KindleAddIn")
    End Function

    Public Shared Function getFeaturesJson() As String
        Return System.IO.Path.Combine(KindleAddInUtility.getProgramFolder(), UPDATES_JSON_LOCATION)
    End Function

    Public Shared Function getAvailableInstaller() As String
        Return System.IO.Path.Combine(KindleAddInUtility.getProgramFolder(), UPDATES_EXE_LOCATION)
    End Function

    ''' <summary>
    ''' Always closes the first document, because each Close shrinks the collection; the loop ends
    ''' when Count reaches zero, and the user is prompted to save each changed document.
    ''' </summary>
    Public Shared Sub closeAllDocuments()
        Dim application As Word.Application = GetApplicationObject()
        With application
            Do While .Documents.Count <> 0
                .Documents(1).Close(SaveChanges:=Microsoft.Office.Interop.Word.WdSaveOptions.wdPromptToSaveChanges)
            Loop
        End With
    End Sub

    ''' <summary>
    ''' Adds a space before each uppercase letter. The loop starts at index 1, so the first
    ''' character is never copied; for example, "KChapterTitle" becomes " Chapter Title".
    ''' </summary>
    Public Shared Function getCommonName(styleName As String) As String
        Dim commonName As String = ""
        For index As Integer = 1 To styleName.Length - 1
            If System.Char.IsUpper(styleName(index)) Then
                commonName = commonName & " "
            End If
            commonName = commonName & styleName(index)
        Next index
        Return commonName
    End Function

    Private Shared Sub handleException(ByVal ex As Exception)
        LOG.logError(ex.Message, ex.ToString)
        MetricManager.logMetric(New Metric("ERROR", ex.Message, ""))
    End Sub

    ''' <summary>
    ''' Connectivity counts as present only if a stream to ONLINE_CHECK_URL can be opened; any
    ''' exception, including DNS or timeout failures, yields False.
    ''' </summary>
    Public Shared Function CheckForInternetConnection() As Boolean
        Try
            Using client = New WebClient()
                Using stream = client.OpenRead(Common.ONLINE_CHECK_URL)
                    Return True
                End Using
            End Using
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole response body as text, or Nothing when creating, sending or reading the
    ''' request fails; failures are logged with the last segment of the URI path.
    ''' </summary>
    Public Shared Function SendRequest(uri As Uri, contentType As String, method As String) As String
        Dim jsonString As String = Nothing
        Try
            Dim request As WebRequest = WebRequest.Create(uri)
            request.ContentType = contentType
            request.Method = method
            Dim dataStream As Stream = request.GetResponse().GetResponseStream()
            Dim reader As New StreamReader(dataStream)
            jsonString = reader.ReadToEnd()
            reader.Close()
            dataStream.Close()
            Return jsonString
        Catch ex As Exception
            MetricManager.logMetric("Unable to send request", Path.GetFileName(uri.AbsoluteUri))
            LOG.logError(ex.Message, ex)
        End Try
        Return jsonString
    End Function

    ''' <summary>
    ''' Returns False only when the ping throws; the call's own Boolean result is not consulted.
    ''' </summary>
    Public Shared Function CheckInternalUser() As Boolean
        Try
            My.Computer.Network.Ping("intranet.example")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The book ID lives in a custom document property. Reading a missing property throws, and that
    ''' path creates a new GUID, stores it on the document and logs a NewBook metric, so later calls
    ''' return the same ID.
    ''' </summary>
    Public Shared Function getBookId() As String
        Dim bookId As String
        Dim doc As Word.Document = GetActiveDocument()
        If IsNothing(doc) Then
            Return String.Empty
        End If
        Dim docProperties As DocumentProperties = CType(doc.CustomDocumentProperties, DocumentProperties)
        Try
            bookId = CStr(docProperties.Item(BOOK_PROPERTY_NAME).Value)
        Catch ex As Exception
            bookId = Guid.NewGuid().ToString()
            docProperties.Add(BOOK_PROPERTY_NAME, False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, bookId)
            MetricManager.logMetric(New Metric("NewBook", "", bookId))
        End Try
        Return bookId
    End Function
    Public Shared Function getTemplateNameWithoutVersion(templateName As String) As String
        ' Removes every "-1.0" occurrence; for example, "Name_6x9-1.0.dotx" becomes
        ' "Name_6x9.dotx".
        Return Replace(templateName, "-1.0", "")
    End Function
    Public Shared Sub logException(ByVal ex As Exception)
        MetricManager.logMetric("Exception", ex.Message)
    End Sub
    Public Shared Function getBaseDirectory() As String
        ' CodeBase is a file URI, so it is turned into a local path. The three GetDirectoryName
        ' calls go from the assembly file to its folder and then up two more levels.
        Dim executingFilePath As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase()
        Dim uri As New Uri(executingFilePath)
        executingFilePath = uri.LocalPath()
        Return System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(executingFilePath)))
    End Function

    Public Shared Function getGutterValue() As Double
        Dim application As Word.Application = GetApplicationObject()
        Dim gutter As Double
        Dim pageCount As Integer = getPageCount()
        ' Gutter width grows with length: fewer than 400 pages gives 0.25 inch, 400 to 600
        ' inclusive gives 0.375 inch, and more gives 0.5 inch. For example, 500 pages gives 0.375
        ' inch, which is 27 points.
        Select Case pageCount
            Case Is < 400
                gutter = application.InchesToPoints(0.25F)
            Case 400 To 600
                gutter = application.InchesToPoints(0.375F)
            Case Else
                gutter = application.InchesToPoints(0.5F)
        End Select
        Return gutter
    End Function

    Public Shared Function getPageCount() As Integer
        Dim doc As Word.Document = KindleAddInUtility.GetActiveDocument()
        ' Asks Word to count pages, which can force a layout pass on long documents; it throws if
        ' no document is active.
        Return doc.ComputeStatistics(Word.WdStatistic.wdStatisticPages)
    End Function

    Public Shared Function getPageSize(doc As Word.Document) As String
        Dim pageSize As String
        If IsNothing(doc) Then
            Return Nothing
        End If
        ' Sizes are converted from points to inches and joined with "x"; a 6 by 9 inch page yields
        ' "6x9", while fractional sizes keep their decimals, as in "5.5x8.5".
        Dim docWidth As Double = doc.PageSetup.PageWidth / NUMBER_OF_POINTS_IN_AN_INCH
        Dim docHeight As Double = doc.PageSetup.PageHeight / NUMBER_OF_POINTS_IN_AN_INCH
        pageSize = docWidth & "x" & docHeight
        Return pageSize
    End Function

    Public Shared Function getTemplateName(templatetype As String, pageSize As String) As String
        Dim templateName As String
        ' Builds names shaped as type_size-version.extension from the shared constants, with
        ' pageSize typically coming from getPageSize.
        templateName = templatetype & UNDERSCORE & pageSize & HYPHEN & TEMPLATE_VERSION & DOT & TEMPLATE_EXTENSION
        Return templateName
    End Function
    Public Shared Function getConcatenatedString(string1 As String, string2 As String, joinString As String) As String
        ' In Visual Basic, Nothing compares equal to "", so Nothing is treated as empty. For
        ' example, ("a", "", ", ") returns "a" and ("a", "b", ", ") returns "a, b".
        If string1 = "" AndAlso string2 = "" Then
            Return ""
        End If
        If string1 = "" Then
            Return string2
        End If
        If string2 = "" Then
            Return string1
        End If
        Return string1 & joinString & string2
    End Function
    Public Shared Function getTemplateNameWithoutExtension(attachedTemplate As String) As String
        If Not IsNothing(attachedTemplate) Then
            attachedTemplate = attachedTemplate.Replace(DOT & TEMPLATE_EXTENSION, "")
        End If
        Return attachedTemplate
    End Function
    Public Shared Sub findAndReplace(range As Word.Range, textToFind As String, replacementText As String)
        Dim application As Word.Application = GetApplicationObject()
        If IsNothing(range) Then
            Return
        End If
        If IsNothing(textToFind) Then
            Return
        End If
        If IsNothing(replacementText) Then
            Return
        End If
        Try
            application.ScreenUpdating = False
            With range
                ' A paragraph mark is added in front of the range before the search, and it is
                ' removed again by the Characters.First.Delete below.
                .InsertBefore(vbCr)
                With .Find
                    .ClearFormatting()
                    .Replacement.ClearFormatting()
                    .Format = False
                    .Forward = True
                    .Wrap = Word.WdFindWrap.wdFindContinue
                    ' Patterns are Word wildcard expressions, so textToFind and replacementText
                    ' must follow wildcard syntax, not literal text.
                    .MatchWildcards = True
                    .Replacement.Text = replacementText
                    .Text = textToFind
                    .Execute(Replace:=Word.WdReplace.wdReplaceAll)
                    ' The same replace-all runs a second time over the result, so text that only
                    ' matches after the first pass's replacements is also replaced.
                    .Execute(Replace:=Word.WdReplace.wdReplaceAll)
                End With
                .Characters.First.Delete()
            End With
            ' Screen updating is turned back on in both the success and the exception paths so
            ' Word does not stay frozen.
            application.ScreenUpdating = True
        Catch e As Exception
            application.ScreenUpdating = True
            handleException(e)
        End Try
    End Sub

    Public Shared Function isFirstParagraphStyle(styleName As String) As Boolean
        If StyleConstants.KCHAPTER_FIRST_PARAGRAPH.Equals(styleName) OrElse StyleConstants.KFIRST_PARAGRAPH.Equals(styleName) Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function isValidAuthorName(authorName As String) As Boolean
        If authorName = String.Empty Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function isValidBookTitle(bookTitle As String) As Boolean
        If bookTitle = String.Empty Then
            Return False
        End If
        Return True
    End Function
    Public Shared Function getImage(imageName As String) As Bitmap
        If IsNothing(imageName) Then
            Return Nothing
        End If
        Return CType(My.Resources.Resources.ResourceManager.GetObject(imageName), Bitmap)
    End Function

    Public Shared Function isValidKindleTemplate(attachedTemplate As String) As Boolean
        ' The attached template is split into name, trim size and version, and all three must be
        ' recognized by their helpers for the result to be True.
        Dim templateName As String = KindleTemplateHelper.getTemplateNameFromAttachedTemplate(attachedTemplate)
        Dim templateTrimSize As String = KTemplateTrimSize.getTemplateTrimSizeFromAttachedTemplate(attachedTemplate)
        Dim templateVersion As String = KTemplateVersion.getTemplateVersionFromAttachedTemplate(attachedTemplate)
        Dim validTemplateName As Boolean = False
        If KindleTemplateHelper.isKindleTemplate(templateName) AndAlso KTemplateTrimSize.isTrimSizeSupported(templateTrimSize) Then
            validTemplateName = True
        End If
        If validTemplateName AndAlso KTemplateVersion.isTemplateVersionSupported(templateVersion) Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function getIconFromBitmap(img As Bitmap) As Icon
        If Not IsNothing(img) Then
            ' Creates a native icon handle from the bitmap and wraps it in an Icon.
            Dim iconHandle As IntPtr = img.GetHicon()
            Return Icon.FromHandle(iconHandle)
        End If
        Return Nothing
    End Function

    Public Shared Function getSmallestFontSizeGreaterThanKey(key As Single) As Single
        ' When no size is at least key, the search gives Nothing and the largest supported size is
        ' returned instead.
        Dim index = getSmallestIndexGreaterThanKey(SUPPORTED_FONT_SIZE, key, 0, SUPPORTED_FONT_SIZE.Length - 1)
        If IsNothing(index) Then
            Return SUPPORTED_FONT_SIZE.ElementAt(SUPPORTED_FONT_SIZE.Length - 1)
        Else
            Return SUPPORTED_FONT_SIZE.ElementAt(index)
        End If
    End Function

    Public Shared Function getLargestFontSizeSmallerThanKey(key As Single) As Single
        ' When every supported size is above key, the search gives Nothing and the smallest
        ' supported size is returned instead.
        Dim index = getLargestIndexSmallerThanKey(SUPPORTED_FONT_SIZE, key, 0, SUPPORTED_FONT_SIZE.Length - 1)
        If IsNothing(index) Then
            Return SUPPORTED_FONT_SIZE.ElementAt(0)
        Else
            Return SUPPORTED_FONT_SIZE.ElementAt(index)
        End If
    End Function

    ''' <summary>
    ''' Recursive binary search over an ascending array for the last index whose value is at most
    ''' key. With 8, 10, 12 and key 11, mid is 1, 10 fits, and the next value 12 is above 11, so it
    ''' returns 1. It returns Nothing when even the lowest value exceeds key.
    ''' </summary>
    Private Shared Function getLargestIndexSmallerThanKey(sortedArray As Single(), key As Single, lowPtr As Integer, highPtr As Integer)
        Dim midPtr As Integer = CInt(lowPtr + Math.Floor((highPtr - lowPtr) / 2))

        If midPtr = lowPtr Then
            If sortedArray.ElementAt(midPtr) > key Then
                Return Nothing
            End If
        End If

        If sortedArray.ElementAt(midPtr) <= key Then
            If midPtr = highPtr OrElse sortedArray.ElementAt(midPtr + 1) > key Then
                Return midPtr
            End If
        End If

        If sortedArray.ElementAt(midPtr) <= key Then
            Return getLargestIndexSmallerThanKey(sortedArray, key, midPtr + 1, highPtr)
        Else
            Return getLargestIndexSmallerThanKey(sortedArray, key, lowPtr, midPtr)
        End If
    End Function

    ''' <summary>
    ''' Recursive binary search for the first index whose value is at least key. With 8, 10, 12 and
    ''' key 11, mid 1 holds 10, so the search moves to index 2, where 12 qualifies and it returns 2.
    ''' It returns Nothing when every value is below key.
    ''' </summary>
    Private Shared Function getSmallestIndexGreaterThanKey(sortedArray As Single(), key As Single, lowPtr As Integer, highPtr As Integer)
        Dim midPtr As Integer = CInt(lowPtr + Math.Floor((highPtr - lowPtr) / 2))

        If midPtr = highPtr Then
            If sortedArray.ElementAt(midPtr) < key Then
                Return Nothing
            End If
        End If

        If sortedArray.ElementAt(midPtr) >= key Then
            If midPtr = lowPtr OrElse sortedArray.ElementAt(midPtr - 1) < key Then
                Return midPtr
            End If
        End If

        If sortedArray.ElementAt(midPtr) <= key Then
            Return getSmallestIndexGreaterThanKey(sortedArray, key, midPtr + 1, highPtr)
        Else
            Return getSmallestIndexGreaterThanKey(sortedArray, key, lowPtr, midPtr)
        End If
    End Function

    ''' <summary>
    ''' Scans all custom properties by name; a property that is missing and one whose value is
    ''' Nothing both give Nothing.
    ''' </summary>
    Private Shared Function ReadDocumentProperty(propertyName As String) As String
        ' Get properties collection .
        Dim properties As DocumentProperties = CType(GetActiveDocument().CustomDocumentProperties, DocumentProperties)
        ' Loop through properties.
        For Each prop In properties
            ' Test name.
            If prop.Name = propertyName Then
                ' Test value.
                If Not (IsNothing(prop.value)) Then
                    Return prop.Value.ToString()
                End If
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Templates without a theme name leave the document untouched.
    ''' </summary>
    Public Shared Sub changeThemeProperty(ByVal templateName As String)
        Dim themeName As String = KindleTemplateHelper.getThemeName(templateName)
        If IsNothing(themeName) Then
            Return
        End If
        Dim docCustomParameters As DocumentProperties = CType(GetActiveDocument().CustomDocumentProperties, DocumentProperties)
        ' Any existing theme property is deleted before Add, so the document ends up with one
        ' entry holding the new themeName.
        If Not IsNothing(ReadDocumentProperty(THEME_PROPERTY_NAME)) Then
            docCustomParameters.Item(THEME_PROPERTY_NAME).Delete()
        End If
        docCustomParameters.Add(THEME_PROPERTY_NAME, False, Microsoft.Office.Core.MsoDocProperties.msoPropertyTypeString, themeName)
    End Sub

    Public Shared Function getPercentValue(percent As Single, total As Single) As Single
        ' Computes percent of total; for example, 25 percent of 200 gives 50.
        Return (total * percent) / 100
    End Function

    Public Shared Sub logPlatformMetrics()
        ' log things like OS version, Word version
        Dim majorVersion As String = My.Computer.Registry.GetValue(HKLM_OS_REGISTRY, HKLM_OS_REGISTRY_KEY_MAJOR_VERSION, Nothing)
        Dim minorVersion As String = My.Computer.Registry.GetValue(HKLM_OS_REGISTRY, HKLM_OS_REGISTRY_KEY_MINOR_VERSION, Nothing)
        Dim wordVersion As String = My.Computer.Registry.GetValue(HKCR_WORD_VERSION, DBNull.Value.ToString, Nothing)
        ' Reports the OS version and the Word version as "major.minor-word"; a missing registry
        ' value becomes an empty part of the string.
        MetricManager.logMetric("AppPlatformInfo", majorVersion + "." + minorVersion + "-" + wordVersion)
    End Sub

    Public Shared Function GetAppID() As String
        ' Runs SetAppId on every call, so APP_ID is reloaded from the registry or created and
        ' stored before it is returned.
        SetAppId()

        Return APP_ID
    End Function

    Public Shared Sub openUrl(url As String)
        If CheckForInternetConnection() Then
            ' The URL is handed to the system's default handler only after the connectivity check
            ' passes; otherwise the NOT_CONNECTED message is shown.
            Process.Start(url)
        Else
            MsgBox(NOT_CONNECTED)
        End If
    End Sub

    ''' <summary>
    ''' True when a paragraph of the active document carries the style.
    ''' </summary>
    Public Shared Function checkStyleExistence(styleName As String) As Boolean
        Dim doc As Word.Document = GetActiveDocument()
        If IsNothing(doc) Then
            Return False
        End If
        ' Stops at the first match; paragraphs whose style is Nothing are skipped.
        For Each para As Word.Paragraph In doc.Paragraphs
            Dim paraStyle As Word.Style = para.Style
            If Not IsNothing(paraStyle) AndAlso paraStyle.NameLocal = styleName Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
