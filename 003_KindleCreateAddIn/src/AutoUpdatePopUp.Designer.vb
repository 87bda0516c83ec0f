<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoUpdatePopUp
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
        Me._mUpdatePanel = New System.Windows.Forms.Panel()
        Me.m_showDetailsButton = New System.Windows.Forms.Button()
        Me.m_CancelButton = New System.Windows.Forms.Button()
        Me.m_InstallButton = New System.Windows.Forms.Button()
        Me.m_UpdateTextLabel = New System.Windows.Forms.Label()
        Me.m_warningLabel = New System.Windows.Forms.Label()
        Me.m_featuresListBox = New System.Windows.Forms.ListBox()
        Me.m_detailsLabel = New System.Windows.Forms.Label()
        Me._mPictureBox = New System.Windows.Forms.PictureBox()
        Me._mUpdatePanel.SuspendLayout()
        CType(Me._mPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_mUpdatePanel
        '
        Me._mUpdatePanel.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me._mUpdatePanel.Controls.Add(Me.m_showDetailsButton)
        Me._mUpdatePanel.Controls.Add(Me.m_CancelButton)
        Me._mUpdatePanel.Controls.Add(Me.m_InstallButton)
        Me._mUpdatePanel.Controls.Add(Me.m_UpdateTextLabel)
        Me._mUpdatePanel.Location = New System.Drawing.Point(103, 12)
        Me._mUpdatePanel.Name = "_mUpdatePanel"
        Me._mUpdatePanel.Size = New System.Drawing.Size(377, 100)
        Me._mUpdatePanel.TabIndex = 0
        '
        'm_showDetailsButton
        '
        Me.m_showDetailsButton.Location = New System.Drawing.Point(17, 60)
        Me.m_showDetailsButton.Name = "m_showDetailsButton"
        Me.m_showDetailsButton.Size = New System.Drawing.Size(89, 23)
        Me.m_showDetailsButton.TabIndex = 3
        Me.m_showDetailsButton.Text = "Show Details"
        Me.m_showDetailsButton.UseVisualStyleBackColor = True
        '
        'm_CancelButton
        '
        Me.m_CancelButton.Location = New System.Drawing.Point(139, 59)
        Me.m_CancelButton.Name = "m_CancelButton"
        Me.m_CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.m_CancelButton.TabIndex = 2
        Me.m_CancelButton.Text = "Cancel"
        Me.m_CancelButton.UseVisualStyleBackColor = True
        '
        'm_InstallButton
        '
        Me.m_InstallButton.Location = New System.Drawing.Point(249, 60)
        Me.m_InstallButton.Name = "m_InstallButton"
        Me.m_InstallButton.Size = New System.Drawing.Size(75, 23)
        Me.m_InstallButton.TabIndex = 1
        Me.m_InstallButton.Text = "Install"
        Me.m_InstallButton.UseVisualStyleBackColor = True
        '
        'm_UpdateTextLabel
        '
        Me.m_UpdateTextLabel.AutoSize = True
        Me.m_UpdateTextLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_UpdateTextLabel.Location = New System.Drawing.Point(14, 19)
        Me.m_UpdateTextLabel.Name = "m_UpdateTextLabel"
        Me.m_UpdateTextLabel.Size = New System.Drawing.Size(346, 26)
        Me.m_UpdateTextLabel.TabIndex = 0
        Me.m_UpdateTextLabel.Text = "A newer version is available." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Would you like to update " & _
    "to the newest version of Kindle Create Add-in?"
        '
        'm_warningLabel
        '
        Me.m_warningLabel.AutoSize = True
        Me.m_warningLabel.Location = New System.Drawing.Point(12, 129)
        Me.m_warningLabel.Name = "m_warningLabel"
        Me.m_warningLabel.Size = New System.Drawing.Size(293, 13)
        Me.m_warningLabel.TabIndex = 2
        Me.m_warningLabel.Text = "*You'll need to save documents and close word for Installing."
        '
        'm_featuresListBox
        '
        Me.m_featuresListBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_featuresListBox.FormattingEnabled = True
        Me.m_featuresListBox.ItemHeight = 15
        Me.m_featuresListBox.Location = New System.Drawing.Point(12, 179)
        Me.m_featuresListBox.Name = "m_featuresListBox"
        Me.m_featuresListBox.Size = New System.Drawing.Size(468, 94)
        Me.m_featuresListBox.TabIndex = 3
        '
        'm_detailsLabel
        '
        Me.m_detailsLabel.AutoSize = True
        Me.m_detailsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.m_detailsLabel.Location = New System.Drawing.Point(12, 152)
        Me.m_detailsLabel.Name = "m_detailsLabel"
        Me.m_detailsLabel.Size = New System.Drawing.Size(86, 15)
        Me.m_detailsLabel.TabIndex = 4
        Me.m_detailsLabel.Text = "What's New!"
        '
        '_mPictureBox
        '
        Me._mPictureBox.Location = New System.Drawing.Point(24, 31)
        Me._mPictureBox.Name = "_mPictureBox"
        Me._mPictureBox.Size = New System.Drawing.Size(73, 64)
        Me._mPictureBox.TabIndex = 5
        Me._mPictureBox.TabStop = False
        '
        'AutoUpdatePopUp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 295)
        Me.Controls.Add(Me._mPictureBox)
        Me.Controls.Add(Me.m_detailsLabel)
        Me.Controls.Add(Me.m_featuresListBox)
        Me.Controls.Add(Me.m_warningLabel)
        Me.Controls.Add(Me._mUpdatePanel)
        Me.Name = "AutoUpdatePopUp"
        Me.Text = "Form1"
        Me._mUpdatePanel.ResumeLayout(False)
        Me._mUpdatePanel.PerformLayout()
        CType(Me._mPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _mUpdatePanel As System.Windows.Forms.Panel
    Friend WithEvents m_UpdateTextLabel As System.Windows.Forms.Label
    Friend WithEvents m_CancelButton As System.Windows.Forms.Button
    Friend WithEvents m_InstallButton As System.Windows.Forms.Button
    Friend WithEvents m_warningLabel As System.Windows.Forms.Label
    Friend WithEvents m_featuresListBox As System.Windows.Forms.ListBox
    Friend WithEvents m_detailsLabel As System.Windows.Forms.Label
    Friend WithEvents m_showDetailsButton As System.Windows.Forms.Button
    Friend WithEvents _mPictureBox As System.Windows.Forms.PictureBox
End Class
