Namespace My
    ''' <summary>
    ''' The string table these ids point into is not in the repository. GetString returns an opaque marker
    ''' of the id instead of the text.
    ''' </summary>
    Friend Module StringResolver
        Friend Function GetString(ByVal Id As Integer) As String
            Return "#" & Id.ToString()
        End Function
    End Module
End Namespace
