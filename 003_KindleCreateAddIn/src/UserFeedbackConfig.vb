' Holds the settings the feedback dialog reads when it builds its controls: layout percentages,
' the display texts, how many rating stars to show, the two star images and the contact font. The
' constructor calls the base constructor first, then fills every field with a default.
' FeedbackMail is assembled once from ContactLinkText, so changing ContactLinkText later does not
' change FeedbackMail. The window then finds the clickable part of the contact label by searching
' FeedbackMail for ContactLinkText.
Imports System.Drawing

Public Class UserFeedbackConfig
    Inherits GuideWizardConfig

    ''' <summary>
    ''' Backs MaxRating, the number of star picture boxes the window creates, one per rating step;
    ''' zero or less creates none.
    ''' </summary>
    Private m_maximumRating As Integer
    Private m_ratingQuestion As String
    Private m_commentsHeader As String
    Private m_submitBtnText As String
    Private m_conditionsText As String
    Private m_feedbackMail As String
    Private m_contactLabelFont As Font
    Private m_contactLinkText As String
    Private m_conditionsUrl As String
    ''' <summary>
    ''' The window assigns this same Bitmap object to every star box. It tells selected stars from
    ''' unselected ones by comparing against RatingSelectedImage with Equals, so the two images must
    ''' be different objects.
    ''' </summary>
    Private m_ratingUnselectedImage As Bitmap
    Private m_ratingSelectedImage As Bitmap

    Public Property MaxRating() As Integer
        Get
            Return m_maximumRating
        End Get
        Set(ByVal value As Integer)
            m_maximumRating = value
        End Set
    End Property

    Public Property RatingQuestion() As String
        Get
            Return m_ratingQuestion
        End Get
        Set(ByVal value As String)
            m_ratingQuestion = value
        End Set
    End Property

    Public Property CommentsHeader() As String
        Get
            Return m_commentsHeader
        End Get
        Set(ByVal value As String)
            m_commentsHeader = value
        End Set
    End Property

    Public Property SubmitBtnText() As String
        Get
            Return m_submitBtnText
        End Get
        Set(ByVal value As String)
            m_submitBtnText = value
        End Set
    End Property

    Public Property ConditionsText() As String
        Get
            Return m_conditionsText
        End Get
        Set(ByVal value As String)
            m_conditionsText = value
        End Set
    End Property

    Public Property FeedbackMail() As String
        Get
            Return m_feedbackMail
        End Get
        Set(ByVal value As String)
            m_feedbackMail = value
        End Set
    End Property

    Public Property ContactLabelFont() As Font
        Get
            Return m_contactLabelFont
        End Get
        Set(ByVal value As Font)
            m_contactLabelFont = value
        End Set
    End Property

    Public Property ContactLinkText() As String
        Get
            Return m_contactLinkText
        End Get
        Set(ByVal value As String)
            m_contactLinkText = value
        End Set
    End Property
    Public Property ConditionsUrl() As String
        Get
            Return m_conditionsUrl
        End Get
        Set(ByVal value As String)
            m_conditionsUrl = value
        End Set
    End Property

    Public Property RatingUnselectedImage() As Bitmap
        Get
            Return m_ratingUnselectedImage
        End Get
        Set(ByVal value As Bitmap)
            m_ratingUnselectedImage = value
        End Set
    End Property

    Public Property RatingSelectedImage() As Bitmap
        Get
            Return m_ratingSelectedImage
        End Get
        Set(ByVal value As Bitmap)
            m_ratingSelectedImage = value
        End Set
    End Property

    Public Sub New()
        MyBase.New
        Me.WidthPercent = 30
        Me.HeightPercent = 45
        ' The window scales HorizontalPadding against the content panel's width and VerticalGap
        ' against its height.
        Me.HorizontalPadding = 4
        Me.VerticalGap = 4
        Me.TitleBarHeight = 15
        Me.TitleText = "SEND FEEDBACK ON KINDLE CREATE ADD-IN"
        Me.RatingQuestion = "How would you rate your experience with Kindle Create Add-in?"
        Me.CommentsHeader = "Comments (optional)"
        Me.SubmitBtnText = "Submit"
        Me.ConditionsText = "Conditions for use"
        Me.ContactLinkText = "click here"
        ' ContactLinkText must already be set, because its current value is copied into this
        ' sentence. The window later needs to find that exact text inside FeedbackMail.
        Me.FeedbackMail = "If you are willing to be contacted regarding your feedback, please " + ContactLinkText + " to send us an Email."
        Me.ConditionsUrl = "https://help.example/conditions-of-use"
        Me.CancelButtonText = "Cancel"
        Me.MaxRating = 5
        ' Each image is loaded once here and shared by all star boxes, not copied per box.
        Me.RatingUnselectedImage = KindleAddInUtility.getImage("UnselectedStar")
        Me.RatingSelectedImage = KindleAddInUtility.getImage("SelectedStar")
        Me.ContactLabelFont = New Font("Open Sans", 11, FontStyle.Italic)
    End Sub
End Class
