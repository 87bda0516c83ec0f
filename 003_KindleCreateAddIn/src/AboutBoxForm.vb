' Builds a fixed-size About dialog for the add-in: the constructor sets its title, icons and
' border, and shows the version only when one can be read. Three clickable items each open a web
' page through the shared utility, and hovering any of them switches the form's cursor to a hand
' until the pointer leaves.
Option Strict Off
Option Explicit On
Public Class AboutBoxForm


#Region "Public Fields"

#End Region

#Region "Private Fields"

    Private Readonly AboutBoxTitle As String = "About Kindle Create Add-in for Microsoft Word"

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Create About Box
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.StartPosition = FormStartPosition.CenterScreen

        ' set title and icon
        Me.Text = AboutBoxTitle
        Me.Icon =  KindleAddInUtility.getIconFromBitmap(My.Resources.icon_16x16)

        Me._mPictureBox.Image = My.Resources.icon_64x64

        ' A fixed dialog border with both maximize and minimize turned off keeps the window at its
        ' designed size.
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        ' Display Version
        Dim currentVersion As String = KindleAddInUtility.getCurrentVersion()
        ' When no version comes back, both the caption and the value are hidden rather than
        ' leaving a blank field.
        If (IsNothing(currentVersion)) Then
            Me._mVersionKey.Visible = False
            Me._mVersionValue.Visible = False
        Else
            Me._mVersionValue.Text = currentVersion
        End If

    End Sub

#End Region

#Region "UI Event Handlers"

    Private Sub _mCloseButton_Click(sender As Object, e As EventArgs) Handles _mCloseButton.Click
        Me.Close()
    End Sub

    Private Sub _mNotices_Click(sender As Object, e As EventArgs) Handles _mNotices.Click
        ' Open the Kindle Create Notices Web Page on click
        KindleAddInUtility.openUrl(Common.NOTICES_LINK)
    End Sub

    Private Sub _mTermsOfUse_Click(sender As Object, e As EventArgs) Handles _mTermsOfUse.Click
        ' Open the Kindle Create Term's of Use Web Page on click
        KindleAddInUtility.openUrl(Common.TERMS_LINK)
    End Sub

    Private Sub _mPrivacy_Click(sender As Object, e As EventArgs) Handles _mPrivacy.Click
        ' Open the Kindle Create Privacy Web Page on click
        KindleAddInUtility.openUrl(Common.PRIVACY_LINK)
    End Sub

    Private Sub changeCursorToHand(sender As Object, e As EventArgs) _
    Handles _mPrivacy.MouseHover, _mTermsOfUse.MouseHover, _mNotices.MouseHover
        ' The cursor is set on the whole form, so it stays a hand until the MouseLeave handler
        ' below puts the arrow back.
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub changeCursorToArrow(sender As Object, e As EventArgs) _
    Handles _mPrivacy.MouseLeave, _mTermsOfUse.MouseLeave, _mNotices.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

#End Region

End Class
