''' <summary>
''' Shows a fixed-size update dialog listing the given feature descriptions in a list box, which
''' starts hidden and is toggled with its label through the shared featuresViewed flag. Cancel logs
''' an ignored metric and closes the dialog. Install logs an added metric, closes the dialog and all
''' documents, starts the available installer, pauses one second, then quits the host application.
''' </summary>
Public Class AutoUpdatePopUp
    ''' <summary>
    ''' Starts False, so the list and its label begin hidden and the details button first shows
    ''' them.
    ''' </summary>
    Dim featuresViewed As Boolean = False

    Public Sub New(ByVal featuresList As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()
        Me.StartPosition = Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Common.AUTO_UPDATE_TITLE

        Me.Icon = KindleAddInUtility.getIconFromBitmap(My.Resources.icon_16x16)
        _mPictureBox.Image = My.Resources.icon_64x64

        Me.AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AutoSize = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' Add any initialization after the InitializeComponent() call.
        If IsNothing(featuresList) Then
            ' A null list leaves the list box empty and skips the visibility lines below, so the
            ' details controls keep their designer visibility.
            Exit Sub
        End If

        If featuresList.Count = 0 Then
            ' Adding the placeholder changes the caller's own list, not a copy.
            featuresList.Add("No description")
        End If

        For Each feature As String In featuresList
            m_featuresListBox.Items.Add(feature)
        Next
        m_featuresListBox.Visible = featuresViewed
        m_detailsLabel.Visible = featuresViewed

    End Sub

    Private Sub m_CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles m_CancelButton.Click
        MetricManager.logMetric(New Metric("Auto-update-ignored", "", ""))
        Me.Close()
    End Sub

    Private Sub m_showDetailsButton_Click(sender As System.Object, e As System.EventArgs) Handles m_showDetailsButton.Click
        ' Each click flips the flag, so the visibility and the button text alternate.
        featuresViewed = Not featuresViewed
        m_detailsLabel.Visible = featuresViewed
        m_featuresListBox.Visible = featuresViewed

        If featuresViewed Then
            m_showDetailsButton.Text = "Hide Details"
        Else
            m_showDetailsButton.Text = "Show Details"
        End If
    End Sub

    Private Sub m_InstallButton_Click(sender As System.Object, e As System.EventArgs) Handles m_InstallButton.Click
        MetricManager.logMetric(New Metric("Auto-update-added", "", ""))
        Me.Close()
        KindleAddInUtility.closeAllDocuments()
        'Run Installer
        Process.Start(KindleAddInUtility.getAvailableInstaller(), "/s /v""/qb""")
        Threading.Thread.Sleep(1000)
        'Close Word
        Globals.ThisAddIn.Application.Quit()
    End Sub
End Class
