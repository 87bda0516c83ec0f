''' <summary>
''' Holds the layout, text and image settings for a four-step getting-started wizard, and fills all
''' of them in its constructor. The constructor first sets the inherited GuideWizardConfig members
''' (window size, form name, titles, separators, panel text), then each panel's own data. The
''' inherited lists each hold four entries in panel order (introduction, theme, trim size,
''' finalize), and each panel index property gives that panel's position in those lists. The theme
''' list is fetched from KindleTemplateHelper on every construction.
''' </summary>
Public Class GetStartedConfig
    Inherits GuideWizardConfig

    Public Property IntroductionImage As Bitmap
    Public Property IntroductionPanelIndex As Integer
    Public Property IntroTextPanelContent As List(Of String)

    Public Property ThemesPanelIndex As Integer
    Public Property KTemplateObjList As List(Of KTemplate)
    ''' <summary>
    ''' Position in KTemplateObjList that starts out selected; 0 picks the first template returned
    ''' by getTemplatesList.
    ''' </summary>
    Public Property DefaultThemeIndex As Integer

    Public Property TrimOptionsPanelIndex As Integer
    ''' <summary>
    ''' TrimSizeOptions, TrimSizeImages and TrimSizeImagesSelected are parallel lists, so entry i of
    ''' each describes the same size; adding a size means adding to all three in the same order.
    ''' </summary>
    Public Property TrimSizeOptions As List(Of String)
    Public Property TrimSizeImages As List(Of Bitmap)
    Public Property TrimSizeImagesSelected As List(Of Bitmap)
    ''' <summary>
    ''' Starting position in the trim lists; 0 selects the first option, the 6x9 size, with its
    ''' image at position 0.
    ''' </summary>
    Public Property DefaultTrimSizeIndex As Integer


    Public Property FinalizePanelIndex As Integer

    ''' <summary>
    ''' The three finalize lists are parallel, four entries each, so image i goes with title i and
    ''' text i.
    ''' </summary>
    Public Property FinalizePanelImages As List(Of Bitmap)
    Public Property FinalizePanelContentTitles As List(Of String)
    Public Property FinalizePanelContentText As List(Of String)

    Public Property GridSize As Double

    Public Property TextPanelFont As Font
    Public Property TextPanelColor As Color
    Public Sub New()
        'init from parent
        WidthPercent = 70
        HeightPercent = 82
        FormName = "GetStartedWindow"
        ' Each of the inherited lists below needs four entries in panel order, so position i
        ' belongs to the panel whose index property equals i.
        ContentTitles = New List(Of String)({"Introduction", "Step 1: Select a Theme", "Step 2: Trim Options", "Finalizing your book"})
        ' Nothing entries keep this list four items long, lining up with the panels even though
        ' none of them has a content image.
        ContentImages = New List(Of Bitmap)({Nothing, Nothing, Nothing, Nothing})
        TitleText = "GET STARTED"
        PanelTitles = New List(Of String)({"WELCOME TO THE KINDLE CREATE ADD-IN FOR WORD ",
                                           "SELECT THE THEME FOR YOUR BOOK",
                                           "SELECT YOUR BOOK’S PRINT TRIM SIZE ",
                                           "PREPARING YOUR BOOK FOR PUBLISHING"})
        ' The same separator image is fetched four times, once per panel, to keep the list length
        ' matching the panel count.
        SeparatorImageList = New List(Of Bitmap)({KindleAddInUtility.getImage("PanelSeparator"),
                                            KindleAddInUtility.getImage("PanelSeparator"),
                                            KindleAddInUtility.getImage("PanelSeparator"),
                                            KindleAddInUtility.getImage("PanelSeparator")})

        PanelTextList = New List(Of String)({"Formatting your book for publication on Kindle has never been easier, with this tool you are able to quickly style your book to be ready for publication as you write.",
                                            "The style from this theme will be automatically applied as you mark elements of your book.",
                                            "The trim sizes below are common for paperbacks and printable on demand through KDP print",
                                            "The ribbon has been organized to walk you through the creation of your book."})
        ' No panel has footer text, but the four Nothing entries keep the list aligned with the
        ' panels.
        PanelFooterText = New List(Of String)({Nothing, Nothing, Nothing, Nothing})
        '-----------------------------------
        'Intro Panel
        IntroductionPanelIndex = 0
        IntroductionImage = KindleAddInUtility.getImage("Introduction")
        IntroTextPanelContent = New List(Of String)({"Simply mark the common elements throughout your book such as Chapter Titles and they will be automatically styled.",
                                    "Elements used in navigation will be automatically added to the table of contents."})

        '------------------------------
        'Themes panel
        ThemesPanelIndex = 1
        ' The list is not copied or checked here, so DefaultThemeIndex 0 relies on at least one
        ' template being returned.
        KTemplateObjList = KindleTemplateHelper.getTemplatesList()
        DefaultThemeIndex = 0

        '------------------------------
        'Trim options panel
        TrimOptionsPanelIndex = 2
        TrimSizeOptions = New List(Of String)({KTemplateTrimSize.SIX_CROSS_NINE, KTemplateTrimSize.EIGHTPOINTFIVE_CROSS_ELEVEN})
        TrimSizeImages = New List(Of Bitmap)({KindleAddInUtility.getImage("Trimsize_6x9"),
                                                KindleAddInUtility.getImage("Trimsize_85x11")})
        TrimSizeImagesSelected = New List(Of Bitmap)({KindleAddInUtility.getImage("Trimsize_6x9_Selected"),
                                                KindleAddInUtility.getImage("Trimsize_85x11_Selected")})
        DefaultTrimSizeIndex = 0

        '-------------------------------------------
        'Finalize Panel
        FinalizePanelIndex = 3
        FinalizePanelImages = New List(Of Bitmap)({KindleAddInUtility.getImage("finalizeImage1"),
                                                  KindleAddInUtility.getImage("finalizeImage2"),
                                                  KindleAddInUtility.getImage("finalizeImage3"),
                                                  KindleAddInUtility.getImage("finalizeImage4")})

        FinalizePanelContentTitles = New List(Of String)({"Getting started", "Insert into book", "Applying book elements", "Finalize your book"})
        ' The doubled ampersands show as a single one where the text goes into a WinForms control
        ' that treats & as a mnemonic marker.
        FinalizePanelContentText = New List(Of String)({"To adjust any of the settings that you chose using this wizard you can readjust them here.",
                                                        "Insert elements (seperators && section breaks) or template pages (ie. dedication or copyright page)",
                                                        "Select && style any text in the book by highlighting the text then applying an element.",
                                                        "Review your book in the Kindle Previewer. Finalize your book with the prepare for publish wizard."})

        GridSize = 50

        'Set font and color
        TextPanelFont = New Font("Open Sans", 10, FontStyle.Regular)
        ' The three-argument FromArgb gives a fully opaque color, with alpha 255.
        TextPanelColor = Color.FromArgb(237, 246, 247)

    End Sub



End Class
