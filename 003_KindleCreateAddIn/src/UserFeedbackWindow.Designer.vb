Partial Class UserFeedbackWindow
    Inherits GuideWizard

    Friend m_contentPanel As New System.Windows.Forms.Panel
    Friend m_titleTextLabel As New System.Windows.Forms.Label
    Friend m_ratingsQuestionLabel As New System.Windows.Forms.Label
    Friend m_commentsHeaderLabel As New System.Windows.Forms.Label
    Friend m_conditionsLinkLabel As New System.Windows.Forms.LinkLabel
    Friend m_contactLinkLabel As New System.Windows.Forms.LinkLabel
    Friend m_ratingsImageList As New List(Of PictureBox)
    Friend m_commentsTextBox As New System.Windows.Forms.TextBox
    Friend m_horizontalLine As New System.Windows.Forms.Label
    Friend m_submitButton As New System.Windows.Forms.Button
    Friend m_cancelButton As New System.Windows.Forms.Button

End Class
