''' <summary>
''' Config class for OOBE window UI
''' </summary>
Public Class OOBEConfig
    Inherits GuideWizardConfig

    ''' <summary>
    ''' Entries at the same index across these lists describe the same tour page, and ShowOOBEWindow
    ''' creates one control per entry of each list, so a page is added or removed by editing every
    ''' list at the same position.
    ''' </summary>
    Public Sub New()
        Me.FormName = "OOBE_Tour_Window"
        Me.ContentTitles = New List(Of String)({"Kindle tab", "Get started", "Marking elements", _
                                                "Previewing your book", "Paperback options"})
        ' Images are loaded by resource name, in the same order as ContentTitles.
        Me.ContentImages = New List(Of Bitmap)({KindleAddInUtility.getImage("KindleTab"), KindleAddInUtility.getImage("GetStarted"), _
                                                KindleAddInUtility.getImage("MarkingElements"), KindleAddInUtility.getImage("PreviewingYourBook"), _
                                                KindleAddInUtility.getImage("PaperbackOptions")})
        Me.TitleText = "LEARN ABOUT KINDLE CREATE ADD-IN FOR MICROSOFT WORD"
        Me.PanelTitles = New List(Of String)({"USING THE KINDLE TAB", "GETTING STARTED", _
                                              "IDENTIFYING ELEMENTS FOR QUICK STYLING ", "PREVIEW YOUR EBOOK", _
                                              "YOU CAN PREPARE A PRINT VERSION AS WELL"})
        ' The same separator image is listed once per page because ShowOOBEWindow creates a
        ' separate PictureBox for each entry.
        Me.SeparatorImageList = New List(Of Bitmap)({KindleAddInUtility.getImage("PanelSeparator"), KindleAddInUtility.getImage("PanelSeparator"), _
                                                     KindleAddInUtility.getImage("PanelSeparator"), KindleAddInUtility.getImage("PanelSeparator"), _
                                                     KindleAddInUtility.getImage("PanelSeparator")})
        ' In a WinForms Label a single & marks a mnemonic by default, so "&&" in the last text
        ' shows as one ampersand.
        Me.PanelTextList = New List(Of String)({"Formatting your book for publication on Kindle has never " +
                                                "been easier, click on the Kindle tab to quickly style your " +
                                                "book to be ready for publication as you write.", "On the left " +
                                                "most side of the ribbon you will find a helpful button for getting " +
                                                "started. This will prepare your file for Kindle and help you select stylistic theme for your book, set the paragraph " +
                                                "indent and trim size. These settings apply across the entire " +
                                                "book.", "Quickly identify elements such as Chapter Title for " +
                                                "styling and automatic addition to the Table of Contents on " +
                                                "Kindle.", "Launch Kindle Previewer directly from the add-in " +
                                                "to see what your ebook will be like on device.", "Upload your " +
                                                "finished Word document to Kindle Direct Publishing && publish " +
                                                "as Kindle eBook or paperback."})
        ' Only the first page has footer text; the empty strings keep this list aligned with the
        ' other four pages.
        Me.PanelFooterText = New List(Of String)({"The Kindle tab will give you access to tools to " +
                                                  "quickly style your book as you write with just a few clicks.", "", "",
                                                  "", ""})
    End Sub
End Class
