''' <summary>
''' Layout helpers of the windows: sizes from percentages, positions relative to another control,
''' and text measurements.
''' </summary>
Public Module FormControlUtility

    ''' <summary>Percentages of the parent's width and height.</summary>
    Public Function getSize(widthPercent As Double, heightPercent As Double, parent As Control) As Size
        Return New Size(CInt(KindleAddInUtility.getPercentValue(widthPercent, parent.Width)), CInt(KindleAddInUtility.getPercentValue(heightPercent, parent.Height)))
    End Function

    Public Sub horizontalCenterAlign(control As Control, parent As Control)
        control.Left = (parent.Width - control.Width) \ 2
    End Sub

    Public Sub verticalCenterAlign(control As Control, parent As Control)
        control.Top = (parent.Height - control.Height) \ 2
    End Sub

    Public Sub centerAlign(control As Control, parent As Control)
        horizontalCenterAlign(control, parent)
        verticalCenterAlign(control, parent)
    End Sub

    ''' <summary>Just below the anchor, at its left edge.</summary>
    Public Sub positionControlDown(control As Control, anchor As Control)
        control.Location = New Point(anchor.Left, anchor.Top + anchor.Height)
    End Sub

    ''' <summary>Just right of the anchor, at its top.</summary>
    Public Sub positionControlToRight(control As Control, anchor As Control)
        control.Location = New Point(anchor.Left + anchor.Width, anchor.Top)
    End Sub

    Public Sub positionControlRightWithGap(control As Control, anchor As Control, gap As Double)
        control.Location = New Point(CInt(anchor.Left + anchor.Width + gap), anchor.Top)
    End Sub

    ''' <summary>
    ''' A gap below the anchor (a label's wrapped height when it is one); centred in the parent when
    ''' a parent is given, else left where it is horizontally.
    ''' </summary>
    Public Sub positionControlDownWithGap(control As Control, anchor As Control, gap As Double, parent As Control)
        control.Top = CInt(anchor.Top + getControlHeight(anchor, If(parent, anchor.Parent)) + gap)
        If parent IsNot Nothing Then
            horizontalCenterAlign(control, parent)
        End If
    End Sub

    ''' <summary>A gap below the anchor label's wrapped text.</summary>
    Public Sub positionControlDownLabelWithGap(control As Control, anchor As Control, parent As Control, gap As Double)
        control.Top = CInt(anchor.Top + getControlHeight(anchor, parent) + gap)
    End Sub

    ''' <summary>A label's height is that of its text wrapped at its width (or its parent's).</summary>
    Public Function getLabelHeight(label As Control, parent As Control) As Integer
        Dim width As Integer = If(label.Width > 0, label.Width, If(parent Is Nothing, 0, parent.Width))
        Return TextRenderer.MeasureText(label.Text, label.Font, New Size(Math.Max(width, 1), Integer.MaxValue), TextFormatFlags.WordBreak).Height
    End Function

    Public Function getControlHeight(control As Control, parent As Control) As Integer
        If TypeOf control Is Label Then
            Return getLabelHeight(control, parent)
        End If
        Return control.Height
    End Function

    Public Function getWidthFromString(control As Control) As Integer
        Return TextRenderer.MeasureText(control.Text, control.Font).Width
    End Function

    Public Function getHeightFromString(control As Control) As Integer
        Return TextRenderer.MeasureText(control.Text, control.Font).Height
    End Function

    ''' <summary>The largest size of the image's proportions that fits the box.</summary>
    Public Function ResizeImageWithAspectRatio(original As Size, maxWidth As Double, maxHeight As Double) As Size
        If original.Width = 0 OrElse original.Height = 0 Then
            Return New Size(0, 0)
        End If
        Dim scale As Double = Math.Min(maxWidth / original.Width, maxHeight / original.Height)
        Return New Size(CInt(original.Width * scale), CInt(original.Height * scale))
    End Function

End Module
