<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutBoxForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.m_aboutInfo = New System.Windows.Forms.Label()
        Me._mCloseButton = New System.Windows.Forms.Button()
        Me._mNotices = New System.Windows.Forms.Label()
        Me._mTermsOfUse = New System.Windows.Forms.Label()
        Me._mPrivacy = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._mVersionValue = New System.Windows.Forms.Label()
        Me._mVersionKey = New System.Windows.Forms.Label()
        Me._mCopyright = New System.Windows.Forms.Label()
        Me._mPictureBox = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me._mPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'm_aboutInfo
        '
        Me.m_aboutInfo.AutoSize = True
        Me.m_aboutInfo.Location = New System.Drawing.Point(109, 9)
        Me.m_aboutInfo.Name = "m_aboutInfo"
        Me.m_aboutInfo.Size = New System.Drawing.Size(324, 39)
        Me.m_aboutInfo.TabIndex = 0
        Me.m_aboutInfo.Text = "The Kindle Create Add-in for Microsoft Word is an easy way for " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "authors to produce beautiful " & _
    "looking Kindle books with professional " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "styles for title pages, drop caps, and chapter heading." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        '_mCloseButton
        '
        Me._mCloseButton.BackColor = System.Drawing.SystemColors.Highlight
        Me._mCloseButton.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me._mCloseButton.Location = New System.Drawing.Point(54, 132)
        Me._mCloseButton.Name = "_mCloseButton"
        Me._mCloseButton.Size = New System.Drawing.Size(338, 30)
        Me._mCloseButton.TabIndex = 3
        Me._mCloseButton.Text = "Close"
        Me._mCloseButton.UseVisualStyleBackColor = False
        '
        '_mNotices
        '
        Me._mNotices.AutoSize = True
        Me._mNotices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mNotices.ForeColor = System.Drawing.SystemColors.HotTrack
        Me._mNotices.Location = New System.Drawing.Point(116, 106)
        Me._mNotices.Name = "_mNotices"
        Me._mNotices.Size = New System.Drawing.Size(50, 13)
        Me._mNotices.TabIndex = 4
        Me._mNotices.Text = "Notices"
        '
        '_mTermsOfUse
        '
        Me._mTermsOfUse.AutoSize = True
        Me._mTermsOfUse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mTermsOfUse.ForeColor = System.Drawing.SystemColors.HotTrack
        Me._mTermsOfUse.Location = New System.Drawing.Point(192, 106)
        Me._mTermsOfUse.Name = "_mTermsOfUse"
        Me._mTermsOfUse.Size = New System.Drawing.Size(82, 13)
        Me._mTermsOfUse.TabIndex = 5
        Me._mTermsOfUse.Text = "Terms of Use"
        '
        '_mPrivacy
        '
        Me._mPrivacy.AutoSize = True
        Me._mPrivacy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mPrivacy.ForeColor = System.Drawing.SystemColors.HotTrack
        Me._mPrivacy.Location = New System.Drawing.Point(303, 106)
        Me._mPrivacy.Name = "_mPrivacy"
        Me._mPrivacy.Size = New System.Drawing.Size(49, 13)
        Me._mPrivacy.TabIndex = 6
        Me._mPrivacy.Text = "Privacy"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(172, 106)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = " |"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(280, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = " |"
        '
        '_mVersionValue
        '
        Me._mVersionValue.AutoSize = True
        Me._mVersionValue.Location = New System.Drawing.Point(157, 65)
        Me._mVersionValue.Name = "_mVersionValue"
        Me._mVersionValue.Size = New System.Drawing.Size(39, 13)
        Me._mVersionValue.TabIndex = 7
        Me._mVersionValue.Text = "Label7"
        '
        '_mVersionKey
        '
        Me._mVersionKey.AutoSize = True
        Me._mVersionKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._mVersionKey.Location = New System.Drawing.Point(109, 65)
        Me._mVersionKey.Name = "_mVersionKey"
        Me._mVersionKey.Size = New System.Drawing.Size(53, 13)
        Me._mVersionKey.TabIndex = 1
        Me._mVersionKey.Text = "Version:"
        '
        '_mCopyright
        '
        Me._mCopyright.AutoSize = True
        Me._mCopyright.Location = New System.Drawing.Point(19, 82)
        Me._mCopyright.Name = "_mCopyright"
        Me._mCopyright.Size = New System.Drawing.Size(256, 13)
        Me._mCopyright.TabIndex = 2
        Me._mCopyright.Text = "© Copyright Amazon.com 2016. All Rights Reserved."
        '
        '_mPictureBox
        '
        Me._mPictureBox.Location = New System.Drawing.Point(28, 9)
        Me._mPictureBox.Name = "_mPictureBox"
        Me._mPictureBox.Size = New System.Drawing.Size(75, 69)
        Me._mPictureBox.TabIndex = 10
        Me._mPictureBox.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(109, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Version:"
        '
        'AboutBoxForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(455, 182)
        Me.Controls.Add(Me._mPictureBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._mVersionValue)
        Me.Controls.Add(Me._mPrivacy)
        Me.Controls.Add(Me._mTermsOfUse)
        Me.Controls.Add(Me._mNotices)
        Me.Controls.Add(Me._mCloseButton)
        Me.Controls.Add(Me._mCopyright)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me._mVersionKey)
        Me.Controls.Add(Me.m_aboutInfo)
        Me.Name = "AboutBoxForm"
        Me.Text = "AboutBoxForm"
        CType(Me._mPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents m_aboutInfo As System.Windows.Forms.Label
    Friend WithEvents _mCloseButton As System.Windows.Forms.Button
    Friend WithEvents _mNotices As System.Windows.Forms.Label
    Friend WithEvents _mTermsOfUse As System.Windows.Forms.Label
    Friend WithEvents _mPrivacy As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _mVersionValue As System.Windows.Forms.Label
    Friend WithEvents _mVersionKey As System.Windows.Forms.Label
    Friend WithEvents _mCopyright As System.Windows.Forms.Label
    Friend WithEvents _mPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
