''' <summary>
''' Stores clsHTMLElementProfile objects in a DictionaryBase keyed by ElementName exactly as given.
''' Unlike clsFonts, no case folding is done, so names that differ only in case are separate
''' entries. Add throws on a duplicate name, while Remove of an absent name does nothing.
''' </summary>
Friend Class clsHTMLElementProfiles
    Inherits Collections.DictionaryBase

    Friend Sub Add(ByVal HTMLElementProfile As clsHTMLElementProfile)
        Dictionary.Add(HTMLElementProfile.ElementName, HTMLElementProfile)
    End Sub
    Friend Sub Add(ByVal ElementName As String, ByVal Before As Integer, ByVal InsideStart As Integer, ByVal InsideEnd As Integer, ByVal After As Integer, ByVal Indent As Boolean, ByVal Format As Boolean)
        ' Builds the profile from the layout values and uses the same ElementName as its key.
        Dictionary.Add(ElementName, New clsHTMLElementProfile(ElementName, Before, InsideStart, InsideEnd, After, Indent, Format))
    End Sub
    Friend Sub Remove(ByVal ElementName As String)
        Dictionary.Remove(ElementName)
    End Sub
    Friend Sub Remove(ByVal HTMLElementProfile As clsHTMLElementProfile)
        Dictionary.Remove(HTMLElementProfile.ElementName)
    End Sub
    Friend Function Contains(ByVal HTMLElementProfile As clsHTMLElementProfile) As Boolean
        Return (Dictionary.Contains(HTMLElementProfile.ElementName))
    End Function
    Friend Function Contains(ByVal ElementName As String) As Boolean
        Return (Dictionary.Contains(ElementName))
    End Function
    Friend Sub RemoveAll()
        Dictionary.Clear()
    End Sub
    Friend Function Keys() As ICollection
        Return (Dictionary.Keys)
    End Function
    Friend Default Property Item(ByVal ElementName As String) As clsHTMLElementProfile
        Get
            ' An absent name yields Nothing rather than an exception.
            Return (CType(Dictionary.Item(ElementName), clsHTMLElementProfile))
        End Get
        Set(ByVal Value As clsHTMLElementProfile)
            Dictionary.Item(ElementName) = Value
        End Set
    End Property
End Class
