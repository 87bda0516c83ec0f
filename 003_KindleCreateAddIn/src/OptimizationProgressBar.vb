' Shows a fixed-size modal dialog with a percent label and a progress bar. CreateForm must run
' before ShowForm, which blocks its caller until CloseForm is called. UpdateProgress moves the bar
' to a step number and rewrites the label from the bar's own value and maximum.
Imports System.Windows.Forms
Class OptimizationProgressBar
    Private optimizationForm As Form = New Form()
    Private optimizeProgressBar As ProgressBar = New ProgressBar()
    Private optimizingLabel As Label = New Label()

    Public Sub CreateForm(maxValue As Integer)
        optimizationForm.Text = Common.OPTIMIZE_FORM_TITLE
        optimizationForm.Width = Common.OPTIMIZE_FORM_WIDTH
        optimizationForm.Height = Common.OPTIMIZE_FORM_HEIGHT
        optimizationForm.Icon = KindleAddInUtility.getIconFromBitmap(My.Resources.icon_16x16)
        optimizationForm.ControlBox = False
        optimizationForm.FormBorderStyle = FormBorderStyle.FixedDialog
        optimizationForm.MaximizeBox = False
        optimizationForm.StartPosition = FormStartPosition.CenterScreen

        ' With Minimum 1 and Maximum maxValue, UpdateProgress throws for any value below 1 or
        ' above maxValue.
        optimizeProgressBar.Minimum = 1
        optimizeProgressBar.Maximum = maxValue
        optimizeProgressBar.Visible = True
        optimizeProgressBar.Width = Common.PROGRESS_BAR_WIDTH
        optimizeProgressBar.Location = New System.Drawing.Point(Common.PROGRESS_BAR_LOCATION_X, Common.PROGRESS_BAR_LOCATION_Y)

        optimizingLabel.Location = New System.Drawing.Point(10, 10)
        optimizationForm.Controls.Add(optimizingLabel)
        optimizationForm.Controls.Add(optimizeProgressBar)
    End Sub

    Public Sub ShowForm()
        ' Blocks until CloseForm closes the dialog. A closed modal form is only hidden, so it is disposed here.
        optimizationForm.ShowDialog()
        optimizationForm.Dispose()
    End Sub

    Public Sub UpdateProgress(value As Integer)
        optimizeProgressBar.Value = value
        optimizingLabel.Text = getLabelText()
    End Sub

    Public Function getOptimizedPercent() As Integer
        ' VB "/" divides as Double, so 5 of 20 gives 25; Convert.ToInt32 rounds half to even, so 1
        ' of 8, which is 12.5, shows as 12.
        Return Convert.ToInt32((optimizeProgressBar.Value / optimizeProgressBar.Maximum) * 100)
    End Function

    Public Function getLabelText() As String
        Return Common.OPTIMIZE_LABEL & getOptimizedPercent() & "%"
    End Function

    Public Sub CloseForm()
        optimizationForm.Close()
    End Sub
End Class
