''' <summary>
''' Plain holder for one index's canvas, page counts, sorted list, name and key.
''' </summary>
Friend Class clsIndexEntry
    Friend IndexCanvas As S1PrintPreviewControl.S1RenderCanvas
    Friend ThisIndexPageCount As Integer
    Friend PagesBeforeThisIndex As Integer
    Friend IndexList As SortedList
    Friend Name As String
    Friend Key As String
End Class
