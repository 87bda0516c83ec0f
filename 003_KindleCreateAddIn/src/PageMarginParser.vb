' Loads named page margin presets from data\PageMargin.json into a shared map keyed by name; the
' map stays empty until this runs.
Imports System.IO

Public Class PageMarginParser
    Public Shared pageSizeToPageMarginMap As Dictionary(Of String, PageMargin) = New Dictionary(Of String, PageMargin)

    Public Shared Sub parseAndPopulatePageMarginMap()
        Dim json = File.ReadAllText(Path.Combine(KindleAddInUtility.getProgramFolder(), "data\PageMargin.json"))
        Dim pageMarginList As List(Of PageMargin) = JsonParser.getObjectFromJsonString(Of List(Of PageMargin))(json)
        For Each margin In pageMarginList
            ' Add throws on a repeated name, including when this method is called a second time.
            pageSizeToPageMarginMap.Add(margin.name, margin)
        Next
    End Sub
End Class
