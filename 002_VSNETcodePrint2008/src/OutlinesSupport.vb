' The collapsed outlines of a source file as the editor shows them once the file is opened:
' every #Region (VB) / #region (C#) block is collapsed, its banner being the region's name.
Namespace Global.OutlinesSupport

    Public Class Outline
        Public BannerText As String
        Public IsCollapsed As Boolean
        Public IsExpanded As Boolean
        Public EndLine As Integer
    End Class

    Public Class Outlines

        Public Sub New()
        End Sub

        ' Fills col with Outline entries keyed by the (Int32, 1-based) line where each region starts.
        ' The text is read from the saved file.
        Public Sub ProcessHiddenRegions(ByVal fileName As String, ByVal dte As EnvDTE80.DTE2, ByVal col As SortedList)
            If Not IO.File.Exists(fileName) Then Return
            Dim opt As System.Text.RegularExpressions.RegexOptions = System.Text.RegularExpressions.RegexOptions.IgnoreCase
            Dim startRx As New System.Text.RegularExpressions.Regex("^\s*#\s*region\b(.*)$", opt)
            Dim endRx As New System.Text.RegularExpressions.Regex("^\s*#\s*end\s*region\b", opt)
            Dim open As New Stack(Of Outline)
            Dim starts As New Stack(Of Integer)
            Dim lines() As String = IO.File.ReadAllLines(fileName)
            For i As Integer = 0 To lines.Length - 1
                Dim m As System.Text.RegularExpressions.Match = startRx.Match(lines(i))
                If m.Success Then
                    Dim name As String = m.Groups(1).Value.Trim()
                    If name.StartsWith("""") Then
                        Dim q As Integer = name.IndexOf(""""c, 1)
                        name = If(q > 0, name.Substring(1, q - 1), name.Substring(1))
                    End If
                    open.Push(New Outline With {.BannerText = If(name = "", "...", name), .IsCollapsed = True, .IsExpanded = False})
                    starts.Push(i + 1)
                ElseIf open.Count > 0 AndAlso endRx.IsMatch(lines(i)) Then
                    Dim o As Outline = open.Pop()
                    o.EndLine = i + 1
                    col(starts.Pop()) = o
                End If
            Next
        End Sub

    End Class

End Namespace
