''' <summary>
''' Keeps clsFont objects in a DictionaryBase keyed by their FontFor text, upper-cased with the
''' g_enUS culture, so lookups with any casing of the same name find one entry. Each member that
''' takes a name or font normalises the key the same way, which is what lets Add, Replace, Contains,
''' Font, Remove and the indexer agree.
''' </summary>
Friend Class clsFonts
    Inherits Collections.DictionaryBase

    Dim COMPONENT_NAME As String = "clsFonts"

    Friend Sub Add(ByVal Font As clsFont)
        ' The underlying dictionary rejects a duplicate key, so adding a second font with the same
        ' FontFor in any casing throws; use Replace instead.
        Dictionary.Add(Font.FontFor.ToUpper(g_enUS), Font)
    End Sub

    Friend Sub Add(ByVal FontFor As String, ByVal ID As Integer, ByVal DisplayName As String, ByVal FontName As String, ByVal FontSize As Integer, ByVal FontForeground As String, ByVal FontBackground As String, ByVal FontBold As Boolean, ByVal FontItalic As Boolean, ByVal FontUnderlined As Boolean, ByVal IndividuallySet As Boolean, ByVal ASPNETFont As Boolean)
        Dictionary.Add(FontFor.ToString.ToUpper(g_enUS), New clsFont(FontFor, ID, DisplayName, FontName, FontSize, FontForeground, FontBackground, FontBold, FontItalic, FontUnderlined, IndividuallySet, ASPNETFont))
    End Sub

    Friend Sub Remove(ByVal FontFor As String)
        Dictionary.Remove(FontFor.ToUpper(g_enUS))
    End Sub

    Friend Sub Remove(ByVal Font As clsFont)
        Dictionary.Remove(Font.FontFor.ToUpper(g_enUS))
    End Sub

    Friend Sub Replace(ByVal Font As clsFont)
        ' Removing an absent key is not an error, so Replace works as add-or-replace.
        Dictionary.Remove(Font.FontFor.ToUpper(g_enUS))
        Add(Font)
    End Sub

    Friend Function Contains(ByVal FontFor As String) As Boolean
        Return (Dictionary.Contains(FontFor.ToUpper(g_enUS)))
    End Function

    Friend Function Contains(ByVal FontFor As clsFont) As Boolean
        Return (Dictionary.Contains(FontFor.FontFor.ToUpper(g_enUS)))
    End Function

    Friend Function Font(ByVal FontFor As String) As clsFont
        Dim Key As String

        If Contains(FontFor) Then
            Key = FontFor.ToUpper(g_enUS)
            Return (Dictionary.Item(Key))
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Looks the font up by the enum member's name, upper-cased. A missing entry yields Nothing
    ''' rather than an exception.
    ''' </summary>
    Friend Function Font(ByVal FontFor As enFONTS) As clsFont
        Dim Key As String

        Key = FontFor.ToString.ToUpper(g_enUS)
        Return (Dictionary.Item(Key))
    End Function

    Friend Sub RemoveAll()
        Dictionary.Clear()
    End Sub

    Friend Function Keys() As ICollection
        Return (Dictionary.Keys)
    End Function

    ''' <summary>
    ''' Lists the stored keys, already upper-cased, with a CR LF after each.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""
        Dim de As IDictionaryEnumerator
        de = CType(Keys().GetEnumerator(), IDictionaryEnumerator)
        While de.MoveNext()
            s &= de.Key & vbCrLf
        End While
        Return (s)
    End Function

    ''' <summary>
    ''' This indexer upper-cases with the en-US culture, like the other members. Setting
    ''' an absent key adds it.
    ''' </summary>
    Friend Default Property Item(ByVal FontFor As String) As clsFont

        ' Assumes a string is passed in since this collection
        ' uses the string as the key. So it's not an array.

        'DICTIONARY BASED INDEXING, NOT ONE-UP NUMBERING
        'AS IN A COLLECTION.
        Get
            Return (CType(Dictionary.Item(FontFor.ToUpper(g_enUS)), clsFont))
        End Get

        Set(ByVal Value As clsFont)
            ' The value is stored under the upper-cased index key even if its own FontFor differs.
            Dictionary.Item(FontFor.ToUpper(g_enUS)) = Value
        End Set
    End Property
End Class
