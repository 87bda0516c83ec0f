''' <summary>
''' One entry of PageMargin.json. PageMarginParser keys entries by name.
''' </summary>
Public Class PageMargin
    Public Sub New()
    End Sub
    Public Property name As String
    'Margins are in points(1/72 of an inch)
    Public Property topMargin As Double
    Public Property bottomMargin As Double
    Public Property innerMargin As Double
    Public Property outerMargin As Double
    'Header footer is distance from edge of paper
    Public Property headerDistance As Double
    Public Property footerDistance As Double

    Public Property pageWidth As Double
    Public Property pageHeight As Double
End Class
