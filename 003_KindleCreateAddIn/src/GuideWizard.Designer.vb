Partial Class GuideWizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents m_titlePanel As New System.Windows.Forms.Panel()
    Friend WithEvents m_tabsPanel As New System.Windows.Forms.Panel()
    Friend WithEvents m_parentContentPanel As New System.Windows.Forms.Panel()
    Friend WithEvents m_navigationPanel As New System.Windows.Forms.Panel()
    Friend WithEvents m_contentChildren As New System.Collections.Generic.List(Of System.Windows.Forms.Panel)
    Friend WithEvents m_currentPanelIndicator As New System.Windows.Forms.Panel()
    Friend WithEvents m_titleLabel As New System.Windows.Forms.Label()
    Friend WithEvents m_tabButtons As New System.Collections.Generic.List(Of System.Windows.Forms.Button)
    Friend WithEvents m_cancelNavigationBtn As New System.Windows.Forms.Button()
    Friend WithEvents m_navigateBtn As New System.Windows.Forms.Button()
End Class
