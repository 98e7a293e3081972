' A plain stand-in of the ComponentOne document library, not the real thing: printing (System.Drawing.Printing)
' and export of the generated pages' text to HTML, RTF and PDF (through PDFsharp, with the DejaVu fonts).
Namespace C1.C1Preview
    Public Class OutputRange
        Public Sub New(fromPage As Integer, toPage As Integer)
            Me.FromPage = fromPage : Me.ToPage = toPage
        End Sub
        Friend ReadOnly FromPage, ToPage As Integer
    End Class
    Public Class PrintOptions
        Public Property AutoRotate As Boolean = True
    End Class

    Public Class C1PrintManager
        Public Property Document As Object
        Public Property Range As OutputRange
        Public ReadOnly Property PrintOptions As New PrintOptions

        ''' <summary>Sends the pages of Range (1-based, all when unset) to the printer.</summary>
        Friend Sub Print(ps As Printing.PrinterSettings, pgs As Printing.PageSettings)
            Dim doc As C1PrintDocument = DirectCast(Document, C1PrintDocument)
            If doc.Pages.Count = 0 Then doc.Generate()
            Dim i As Integer = If(Range Is Nothing, 1, Math.Max(1, Range.FromPage))
            Dim last As Integer = If(Range Is Nothing OrElse Range.ToPage <= 0, doc.Pages.Count, Math.Min(doc.Pages.Count, Range.ToPage))
            If i > last Then Return
            Using pd As New Printing.PrintDocument
                pd.PrinterSettings = ps
                If pgs IsNot Nothing Then pd.DefaultPageSettings = pgs
                AddHandler pd.QueryPageSettings, Sub(s, e) e.PageSettings.Landscape = doc.Pages.Items(i - 1).Landscape
                AddHandler pd.PrintPage, Sub(s, e)
                                             Dim g As Drawing2D.GraphicsState = e.Graphics.Save()
                                             e.Graphics.PageUnit = GraphicsUnit.Point
                                             e.Graphics.ScaleTransform(0.05F, 0.05F)
                                             doc.DrawPage(e.Graphics, i - 1)
                                             e.Graphics.Restore(g)
                                             i += 1
                                             e.HasMorePages = i <= last
                                         End Sub
                pd.Print()
            End Using
        End Sub
    End Class
End Namespace

Namespace C1.C1Preview.Export
    Public MustInherit Class Exporter
        Public Event LongOperation As C1.C1Preview.LongOperationEventHandler
        Public Property Document As Object
        ''' <summary>
        ''' ShowOptions and Preview are stored but never read in this stub. In ComponentOne,
        ''' ShowOptions shows an export options dialog first, and Preview opens the exported file
        ''' afterwards.
        ''' </summary>
        Public Property ShowOptions As Boolean
        Public Property Preview As Boolean

        ''' <summary>Writes the document's pages to fileName (generating it first if it has no pages).</summary>
        Public Sub Export(fileName As String)
            Dim doc As C1PrintDocument = DirectCast(Document, C1PrintDocument)
            If doc.Pages.Count = 0 Then doc.Generate()
            Write(doc, fileName)
        End Sub
        Friend MustOverride Sub Write(doc As C1PrintDocument, fileName As String)

        ''' <summary>Raises LongOperation for page i of n; True when the user cancelled.</summary>
        Friend Function Cancelled(i As Integer, n As Integer) As Boolean
            Dim e As New LongOperationEventArgs(i / Math.Max(1, n))
            RaiseEvent LongOperation(Me, e)
            Return e.Cancel
        End Function
    End Class

    Public Class PdfSecurity
        Public Property AllowCopyContent As Boolean = True
        Public Property AllowEditContent As Boolean = True
        Public Property AllowPrint As Boolean = True
        Public Property OwnerPassword As String
    End Class

    Public Class PdfExporter
        Inherits Exporter
        ''' <summary>
        ''' UseCompression and EmbedTrueTypeFonts are never read in Write. ComponentOne uses them to
        ''' compress the PDF content and to embed TrueType fonts.
        ''' </summary>
        Public Property UseCompression As Boolean
        Public Property EmbedTrueTypeFonts As Boolean
        Public ReadOnly Property Security As New PdfSecurity

        Friend Overrides Sub Write(doc As C1PrintDocument, fileName As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New DejaVuFontResolver
            Using pdf As New PdfSharp.Pdf.PdfDocument
                With doc.DocumentInfo
                    If .Title IsNot Nothing Then pdf.Info.Title = .Title
                    If .Author IsNot Nothing Then pdf.Info.Author = .Author
                    If .Subject IsNot Nothing Then pdf.Info.Subject = .Subject
                    If .Creator IsNot Nothing Then pdf.Info.Creator = .Creator
                End With
                Dim fonts As New Dictionary(Of Font, PdfSharp.Drawing.XFont)
                For i As Integer = 0 To doc.Pages.Count - 1
                    If Cancelled(i, doc.Pages.Count) Then Exit For
                    Dim pg As PreviewPage = doc.Pages.Items(i), page As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    page.Width = PdfSharp.Drawing.XUnit.FromPoint(pg.Width / 20)
                    page.Height = PdfSharp.Drawing.XUnit.FromPoint(pg.Height / 20)
                    Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page)
                        For Each it As LItem In pg.Items
                            If String.IsNullOrEmpty(it.Text) Then Continue For
                            If Not fonts.ContainsKey(it.Font) Then fonts(it.Font) = New PdfSharp.Drawing.XFont(it.Font.Name, it.Font.SizeInPoints, CType(it.Font.Style And (FontStyle.Bold Or FontStyle.Italic), PdfSharp.Drawing.XFontStyleEx))
                            gfx.DrawString(it.Text, fonts(it.Font), New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(it.Color.ToArgb())), it.X / 20, it.Y / 20, PdfSharp.Drawing.XStringFormats.TopLeft)
                        Next
                    End Using
                Next
                If Not String.IsNullOrEmpty(Security.OwnerPassword) Then
                    With pdf.SecuritySettings
                        .OwnerPassword = Security.OwnerPassword
                        .PermitExtractContent = Security.AllowCopyContent
                        .PermitModifyDocument = Security.AllowEditContent
                        .PermitPrint = Security.AllowPrint
                    End With
                End If
                pdf.Save(fileName)
            End Using
        End Sub
    End Class

    Public Class RtfExporter
        Inherits Exporter
        Public Property Paginated As Boolean
        Public Property UseDrawingCanvas As Boolean
        Public Property FixedPositioning As Boolean
        ''' <summary>
        ''' OpenXmlDocument is ignored here, so RTF is always written. ComponentOne produces an
        ''' Office Open XML document when it is set.
        ''' </summary>
        Public Property OpenXmlDocument As Boolean

        Friend Overrides Sub Write(doc As C1PrintDocument, fileName As String)
            Dim sb As New System.Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern Courier New;}}\f0\fs18" & vbCrLf)
            For i As Integer = 0 To doc.Pages.Count - 1
                If Cancelled(i, doc.Pages.Count) Then Exit For
                If i > 0 Then sb.Append(If(Paginated, "\page" & vbCrLf, "\par" & vbCrLf))
                For Each row As String In doc.PageText(i)
                    For Each ch As Char In row
                        Select Case ch
                            Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                            Case ChrW(0) To ChrW(127) : sb.Append(ch)
                            Case Else : sb.Append("\u").Append(CShort(AscW(ch))).Append("?"c)
                        End Select
                    Next
                    sb.Append("\par" & vbCrLf)
                Next
            Next
            sb.Append("}")
            IO.File.WriteAllText(fileName, sb.ToString(), System.Text.Encoding.ASCII)
        End Sub
    End Class

    Public Class HtmlExporter
        Inherits Exporter
        Public Property Paginated As Boolean
        Public Property FixedPositioning As Boolean

        Friend Overrides Sub Write(doc As C1PrintDocument, fileName As String)
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("<!DOCTYPE html>").AppendLine("<html><head><meta charset=""utf-8""><title>" & Net.WebUtility.HtmlEncode(If(doc.DocumentInfo.Title, "")) & "</title></head><body>")
            For i As Integer = 0 To doc.Pages.Count - 1
                If Cancelled(i, doc.Pages.Count) Then Exit For
                If i > 0 AndAlso Paginated Then sb.AppendLine("<hr>")
                sb.Append("<pre>")
                For Each row As String In doc.PageText(i)
                    sb.AppendLine(Net.WebUtility.HtmlEncode(row))
                Next
                sb.AppendLine("</pre>")
            Next
            sb.AppendLine("</body></html>")
            IO.File.WriteAllText(fileName, sb.ToString(), New System.Text.UTF8Encoding(False))
        End Sub
    End Class

    Public Class ExportProvider
        Private ReadOnly m_Make As Func(Of Exporter)
        Friend Sub New(make As Func(Of Exporter))
            m_Make = make
        End Sub
        Public Function NewExporter() As Exporter
            Return m_Make()
        End Function
    End Class
    Public NotInheritable Class ExportProviders
        Public Shared ReadOnly Property PdfExportProvider As New ExportProvider(Function() New PdfExporter)
        Public Shared ReadOnly Property RtfExportProvider As New ExportProvider(Function() New RtfExporter)
        Public Shared ReadOnly Property HtmlExportProvider As New ExportProvider(Function() New HtmlExporter)
    End Class
    Public NotInheritable Class ExportUtil
        Public Shared Function GetMinPageNumber(doc As System.Drawing.Printing.PrintDocument) As Integer
            Return doc.PrinterSettings.MinimumPage
        End Function
        Public Shared Function GetMaxPageNumber(doc As System.Drawing.Printing.PrintDocument) As Integer
            Return doc.PrinterSettings.MaximumPage
        End Function
    End Class

    ''' <summary>PDFsharp fonts: every family maps to DejaVu Sans, Sans Mono (fixed-pitch names) or Serif.</summary>
    Friend Class DejaVuFontResolver
        Implements PdfSharp.Fonts.IFontResolver
        Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Dim n As String = familyName.ToLowerInvariant()
            Dim face As String = "DejaVuSans", slant As String = "Oblique"
            If n.Contains("mono") OrElse n.Contains("courier") OrElse n.Contains("consol") OrElse n.Contains("fixed") Then
                face = "DejaVuSansMono"
            ElseIf (n.Contains("serif") AndAlso Not n.Contains("sans")) OrElse n.Contains("times") OrElse n.Contains("georgia") Then
                face = "DejaVuSerif" : slant = "Italic"
            End If
            If isBold OrElse isItalic Then face &= "-" & If(isBold, "Bold", "") & If(isItalic, slant, "")
            Return New PdfSharp.Fonts.FontResolverInfo(face)
        End Function
        Public Function GetFont(faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return IO.File.ReadAllBytes(IO.Path.Combine("/usr/share/fonts/truetype/dejavu", faceName & ".ttf"))
        End Function
    End Class
End Namespace

Namespace C1.C1Preview.Forms
    ''' <summary>Runs printing and export straight away (no progress window).</summary>
    Public NotInheritable Class ProgressForm
        Public Shared Sub DoPrint(pm As C1.C1Preview.C1PrintManager, ps As System.Drawing.Printing.PrinterSettings, pgs As System.Drawing.Printing.PageSettings)
            pm.Print(ps, pgs)
        End Sub
        Public Shared Sub DoExport(exporter As C1.C1Preview.Export.Exporter, fileName As String)
            exporter.Export(fileName)
        End Sub
    End Class
End Namespace
