' A plain stand-in of the ComponentOne document library (C1.C1Preview), not the real thing: the document
' and a simple page flow. Objects are measured with System.Drawing in twips and stacked down the page;
' pages break by height, at BreakBefore/BreakAfter and at layout changes; headers and footers get their
' page-number fields per page; each object records the page it landed on (fragments).
Namespace C1.C1Preview

    ''' <summary>One thing drawn on a page, in twips: text (with an optional background Fill), a fill,
    ''' an image or a polyline. With Owner set it only marks where that object landed.</summary>
    Friend Class LItem
        Friend X, Y, W, H As Double
        Friend Text As String
        Friend Font As Font
        Friend Color As Color
        Friend Fill As Color
        Friend Image As Image
        Friend Points As PointF()
        Friend PenWidth As Double
        Friend Owner As RenderObject
    End Class

    ''' <summary>A row of items; pages break between lines.</summary>
    Friend Class LLine
        Friend Height, Width As Double
        Friend ReadOnly Items As New List(Of LItem)
        Friend Sub Shift(dx As Double, dy As Double)
            For Each it As LItem In Items
                it.X += dx : it.Y += dy
            Next
        End Sub
    End Class

    Friend Class PreviewPage
        Friend Width, Height, Left, ContentWidth, TopMargin, BodyTop, BodyBottom As Double
        Friend Landscape As Boolean
        Friend Layout As PageLayout
        Friend Header, Footer As RenderObject
        Friend Items As New List(Of LItem)
    End Class

    Public Class C1PrintDocument
        Implements IDisposable
        Private ReadOnly m_Style As New Style
        Private ReadOnly m_Body As New RenderArea
        Private Shared ReadOnly s_World As New Dictionary(Of Font, Font)
        Private m_Current As Flow
        Private m_Generating As Boolean
        Friend Pass As Integer

        Public Sub New()
            m_Body.Doc = Me
            m_Body.Style.Container = m_Style
            ResolvedUnit = UnitTypeEnum.Twips
            DefaultUnit = UnitTypeEnum.Twips
            TagOpenParen = "["
            TagCloseParen = "]"
        End Sub

        Public Event BusyStateChanged As EventHandler
        Public Event LongOperation As LongOperationEventHandler
        Friend Event Generated As EventHandler

        Public ReadOnly Property Style As Style
            Get
                Return m_Style
            End Get
        End Property
        Public ReadOnly Property Body As RenderArea
            Get
                Return m_Body
            End Get
        End Property
        Public ReadOnly Property PageLayouts As New PageLayouts
        Public ReadOnly Property PageLayout As PageLayout
            Get
                Return PageLayouts.Default
            End Get
        End Property
        Public ReadOnly Property Pages As New PageCollection
        Public ReadOnly Property Outlines As New OutlineNodeCollection
        Public ReadOnly Property DocumentInfo As New DocumentInfo
        Public Property AllowNonReflowableDocs As Boolean
        Public Property ResolvedUnit As UnitTypeEnum
        Public Property DefaultUnit As UnitTypeEnum
        Public Property TagOpenParen As String
        Public Property TagCloseParen As String
        Public ReadOnly Property IsGenerating As Boolean
            Get
                Return m_Generating
            End Get
        End Property
        Public Function IsInlineStarted() As Boolean
            Return m_Current IsNot Nothing
        End Function

        ''' <summary>Lays the body out into pages; a second pass runs when a TOC or index needs the pages of
        ''' objects that come after it.</summary>
        Public Sub Generate()
            m_Generating = True
            RaiseEvent BusyStateChanged(Me, EventArgs.Empty)
            Try
                For pass As Integer = 1 To 2
                    StartDoc()
                    Dim kids As RenderObject() = m_Body.Children.Items.ToArray()
                    For i As Integer = 0 To kids.Length - 1
                        Dim e As New LongOperationEventArgs(i / kids.Length)
                        RaiseEvent LongOperation(Me, e)
                        If e.Cancel Then Exit For
                        RenderBlock(kids(i))
                    Next
                    Dim again As Boolean = m_Current.NeedsSecondPass
                    EndDoc()
                    If Not again Then Exit For
                Next
            Finally
                m_Generating = False
                RaiseEvent LongOperation(Me, New LongOperationEventArgs(1))
                RaiseEvent BusyStateChanged(Me, EventArgs.Empty)
                RaiseEvent Generated(Me, EventArgs.Empty)
            End Try
        End Sub

        Public Sub StartDoc()
            Pass += 1
            Pages.Items.Clear()
            m_Current = New Flow(Me)
            m_Current.Begin()
        End Sub
        Public Sub RenderBlock(ro As RenderObject)
            m_Current.Place(ro)
        End Sub
        Public Sub EndDoc()
            m_Current.Finish()
            m_Current = Nothing
        End Sub

        ''' <summary>Converts from ResolvedUnit to units (pixels at the given dpi).</summary>
        Public Function FromRU(r As RectangleD, units As UnitTypeEnum, dpiX As Single, dpiY As Single) As RectangleD
            Dim f As Double = Unit.Factor(ResolvedUnit)
            Dim fx As Double = If(units = UnitTypeEnum.Pixel, 1440 / dpiX, Unit.Factor(units))
            Dim fy As Double = If(units = UnitTypeEnum.Pixel, 1440 / dpiY, Unit.Factor(units))
            Return New RectangleD(r.X * f / fx, r.Y * f / fy, r.Width * f / fx, r.Height * f / fy)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Pages.Items.Clear()
        End Sub

        ''' <summary>Draws page index with world coordinates in twips (the caller sets the transform).</summary>
        Friend Sub DrawPage(g As Graphics, index As Integer)
            For Each it As LItem In Pages.Items(index).Items
                If it.Points IsNot Nothing Then
                    If it.Points.Length < 2 Then Continue For
                    Dim pts As PointF() = Array.ConvertAll(it.Points, Function(p) New PointF(CSng(p.X + it.X), CSng(p.Y + it.Y)))
                    Using pen As New Pen(it.Color, CSng(Math.Max(1, it.PenWidth)))
                        g.DrawLines(pen, pts)
                    End Using
                ElseIf it.Image IsNot Nothing Then
                    g.DrawImage(it.Image, New RectangleF(CSng(it.X), CSng(it.Y), CSng(it.W), CSng(it.H)))
                Else
                    If it.Fill.A > 0 Then
                        Using b As New SolidBrush(it.Fill)
                            g.FillRectangle(b, CSng(it.X), CSng(it.Y), CSng(it.W), CSng(it.H))
                        End Using
                    End If
                    If Not String.IsNullOrEmpty(it.Text) Then
                        Dim f As Font = Nothing
                        If Not s_World.TryGetValue(it.Font, f) Then
                            f = New Font(it.Font.FontFamily, it.Font.SizeInPoints * 20, it.Font.Style, GraphicsUnit.World)
                            s_World(it.Font) = f
                        End If
                        Using b As New SolidBrush(it.Color)
                            g.DrawString(it.Text, f, b, CSng(it.X), CSng(it.Y), Flow.Format)
                        End Using
                    End If
                End If
            Next
        End Sub

        ''' <summary>The text of a page as rows (items on one height joined, a space where there is a gap).</summary>
        Public Function PageText(index As Integer) As List(Of String)
            Dim items As List(Of LItem) = Pages.Items(index).Items.FindAll(Function(it) Not String.IsNullOrEmpty(it.Text))
            items.Sort(Function(a, b) If(Math.Abs(a.Y - b.Y) > 1, a.Y.CompareTo(b.Y), a.X.CompareTo(b.X)))
            Dim rows As New List(Of String), sb As New System.Text.StringBuilder
            Dim y As Double = Double.NaN, right As Double = 0
            For Each it As LItem In items
                If Double.IsNaN(y) OrElse Math.Abs(it.Y - y) > 1 Then
                    If Not Double.IsNaN(y) Then rows.Add(sb.ToString())
                    sb.Clear() : y = it.Y : right = 0
                ElseIf it.X > right + 40 Then
                    sb.Append(" "c)
                End If
                sb.Append(it.Text)
                right = it.X + it.W
            Next
            If Not Double.IsNaN(y) Then rows.Add(sb.ToString())
            Return rows
        End Function
    End Class

    ''' <summary>One layout run of a document: measuring objects into lines and stacking the lines on pages.</summary>
    Friend Class Flow
        Friend Shared ReadOnly Format As StringFormat = MakeFormat()
        Private Shared ReadOnly s_G As Graphics = MakeGraphics()
        Private Shared ReadOnly s_Widths As New Dictionary(Of String, Double)
        Private ReadOnly m_Doc As C1PrintDocument
        Private m_Page As PreviewPage
        Private m_Layout, m_Next, m_Restore As PageLayout
        Private m_Y As Double
        Private m_Empty, m_BreakPending As Boolean
        Friend NeedsSecondPass As Boolean
        Private m_PageNo, m_PageCount As Integer

        Friend Sub New(doc As C1PrintDocument)
            m_Doc = doc
        End Sub

        Private Shared Function MakeFormat() As StringFormat
            Dim f As StringFormat = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
            f.FormatFlags = f.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces Or StringFormatFlags.NoWrap
            Return f
        End Function
        Private Shared Function MakeGraphics() As Graphics
            Dim g As Graphics = Graphics.FromImage(New Bitmap(1, 1))
            g.PageUnit = GraphicsUnit.Pixel
            Return g
        End Function

        ''' <summary>Width of text in twips (cached per font and text).</summary>
        Friend Shared Function TextWidth(text As String, f As Font) As Double
            If text.Length = 0 Then Return 0
            Dim key As String = f.Name & "|" & f.SizeInPoints & "|" & CInt(f.Style) & "|" & text
            Dim w As Double
            SyncLock s_Widths
                If s_Widths.TryGetValue(key, w) Then Return w
                w = s_G.MeasureString(text, f, PointF.Empty, Format).Width * 1440 / s_G.DpiX
                If s_Widths.Count > 200000 Then s_Widths.Clear()
                s_Widths(key) = w
            End SyncLock
            Return w
        End Function
        Private Shared Function LineHeight(f As Font) As Double
            Return f.GetHeight(1440.0F)
        End Function

        ' ---------------------------------------------------------------- pages
        Friend Sub Begin()
            m_Layout = m_Doc.PageLayout
            NewPage()
        End Sub

        Private Sub NewPage()
            If m_Next IsNot Nothing Then m_Layout = m_Next : m_Next = Nothing
            Dim dl As PageLayout = m_Doc.PageLayout
            Dim ps As C1PageSettings = If(m_Layout.PageSettings, dl.PageSettings)
            Dim first As Boolean = m_Doc.Pages.Items.Count = 0
            m_Page = New PreviewPage With {.Layout = m_Layout, .Width = ps.Width.ToTwips(), .Height = ps.Height.ToTwips(), .Landscape = ps.Landscape, .Left = ps.LeftMargin.ToTwips(), .TopMargin = ps.TopMargin.ToTwips()}
            m_Page.ContentWidth = m_Page.Width - m_Page.Left - ps.RightMargin.ToTwips()
            If Not (first AndAlso Not m_Doc.PageLayouts.PrintHeaderOnFirstPage) Then m_Page.Header = If(m_Layout.PageHeader, dl.PageHeader)
            If Not (first AndAlso Not m_Doc.PageLayouts.PrintFooterOnFirstPage) Then m_Page.Footer = If(m_Layout.PageFooter, dl.PageFooter)
            m_Doc.Pages.Items.Add(m_Page)
            m_PageNo = m_Doc.Pages.Items.Count : m_PageCount = m_PageNo
            m_Page.BodyTop = m_Page.TopMargin + HeightOf(m_Page.Header)
            m_Page.BodyBottom = m_Page.Height - ps.BottomMargin.ToTwips() - HeightOf(m_Page.Footer)
            m_Y = m_Page.BodyTop : m_Empty = True : m_BreakPending = False
        End Sub

        Private Function HeightOf(ro As RenderObject) As Double
            If ro Is Nothing Then Return 0
            If ro.Style.Container Is Nothing Then ro.Style.Container = m_Doc.Style
            Return Measure(ro, m_Page.ContentWidth, False).Sum(Function(l) l.Height)
        End Function

        ''' <summary>Starts a new page; an empty current page is reused (with the new layout).</summary>
        Private Sub Break()
            If m_Empty Then m_Doc.Pages.Items.RemoveAt(m_Doc.Pages.Items.Count - 1)
            NewPage()
        End Sub

        ''' <summary>Puts ro into the page flow.</summary>
        Friend Sub Place(ro As RenderObject)
            ro.Doc = m_Doc
            If ro.Style.Container Is Nothing Then ro.Style.Container = m_Doc.Body.Style
            Dim lc As LayoutChangeBase = ro.LayoutChangeBefore
            Dim restore As PageLayout = Nothing
            If lc IsNot Nothing AndAlso lc.PageLayout IsNot Nothing Then
                If lc.Nested Then restore = m_Layout
                m_Next = lc.PageLayout
            End If
            If m_BreakPending OrElse ro.BreakBefore = BreakEnum.Page OrElse TypeOf lc Is LayoutChangeNewPage Then Break()
            Dim sp As Integer = m_Doc.Pages.Items.Count - 1, sy As Double = m_Y
            If TypeOf ro Is RenderArea AndAlso ro.Width.IsAuto Then
                For Each c As RenderObject In DirectCast(ro, RenderArea).Children.Items.ToArray()
                    Place(c)
                Next
            Else
                For Each ln As LLine In Measure(ro, m_Page.ContentWidth, False)
                    If m_Y + ln.Height > m_Page.BodyBottom AndAlso Not m_Empty Then NewPage()
                    Put(m_Page, m_Doc.Pages.Items.Count - 1, ln, m_Page.Left, m_Y)
                    m_Y += ln.Height
                    If ln.Height > 0 Then m_Empty = False
                Next
            End If
            Dim ep As Integer = m_Doc.Pages.Items.Count - 1
            For p As Integer = sp To ep
                Dim pg As PreviewPage = m_Doc.Pages.Items(p)
                Dim t As Double = If(p = sp, sy, pg.BodyTop), b As Double = If(p = ep, m_Y, pg.BodyBottom)
                AddFragment(ro, p, New RectangleD(pg.Left, t, pg.ContentWidth, Math.Max(0, b - t)))
            Next
            If restore IsNot Nothing Then m_Next = restore
            If ro.BreakAfter = BreakEnum.Page Then m_BreakPending = True
        End Sub

        Private Sub AddFragment(ro As RenderObject, page As Integer, r As RectangleD)
            If ro.Pass <> m_Doc.Pass Then ro.Frags.Clear() : ro.Pass = m_Doc.Pass
            ro.Doc = m_Doc
            Dim f As RenderFragment = If(TypeOf ro Is RenderRectangle, New RenderRectangleFragment(), New RenderFragment())
            f.Init(m_Doc, page, r)
            ro.Frags.Add(f)
        End Sub

        Private Sub Put(pg As PreviewPage, index As Integer, ln As LLine, x As Double, y As Double)
            ln.Shift(x, y)
            For Each it As LItem In ln.Items
                If it.Owner IsNot Nothing Then
                    AddFragment(it.Owner, index, New RectangleD(it.X, it.Y, it.W, it.H))
                Else
                    pg.Items.Add(it)
                End If
            Next
        End Sub

        ''' <summary>Page numbers are known now: headers, footers, watermark (behind) and overlay (on top).</summary>
        Friend Sub Finish()
            m_PageCount = m_Doc.Pages.Items.Count
            For i As Integer = 0 To m_PageCount - 1
                Dim pg As PreviewPage = m_Doc.Pages.Items(i)
                m_PageNo = i + 1
                Dim body As List(Of LItem) = pg.Items
                pg.Items = New List(Of LItem)
                Stack(pg, i, If(pg.Layout.Watermark, m_Doc.PageLayout.Watermark), pg.BodyTop)
                pg.Items.AddRange(body)
                Stack(pg, i, pg.Header, pg.TopMargin)
                Stack(pg, i, pg.Footer, pg.BodyBottom)
                Stack(pg, i, If(pg.Layout.Overlay, m_Doc.PageLayout.Overlay), pg.BodyTop)
            Next
        End Sub

        Private Sub Stack(pg As PreviewPage, index As Integer, ro As RenderObject, y As Double)
            If ro Is Nothing Then Return
            If ro.Style.Container Is Nothing Then ro.Style.Container = m_Doc.Style
            For Each ln As LLine In Measure(ro, pg.ContentWidth, True)
                Put(pg, index, ln, pg.Left, y)
                y += ln.Height
            Next
        End Sub

        ' ---------------------------------------------------------------- measuring
        ''' <summary>Lays ro out in width w (0: unbounded) as lines with items relative to its top left.
        ''' With mark, the first line also carries a marker for ro's own fragment.</summary>
        Friend Function Measure(ro As RenderObject, w As Double, mark As Boolean) As List(Of LLine)
            ro.Doc = m_Doc
            Dim s As Style = ro.Style
            If Not ro.Width.IsAuto Then w = ro.Width.ToTwips(w)
            Dim pl As Double = s.Padding.Left.ToTwips(w), pr As Double = s.Padding.Right.ToTwips(w)
            Dim lines As List(Of LLine) = Content(ro, If(w > 0, Math.Max(1, w - pl - pr), 0))
            For Each ln As LLine In lines
                ln.Shift(pl, 0) : ln.Width += pl + pr
            Next
            ' Only the top and bottom borders are drawn in this stub, while C1 also draws the left
            ' and right borders of a styled object.
            Dim bt As LineDef = s.Borders.Top, bb As LineDef = s.Borders.Bottom
            Dim st As Double = s.Spacing.Top.ToTwips(), pt As Double = s.Padding.Top.ToTwips()
            Dim pb As Double = s.Padding.Bottom.ToTwips(), sb As Double = s.Spacing.Bottom.ToTwips()
            If st + pt > 0 OrElse bt IsNot Nothing Then lines.Insert(0, Gap(st + pt, bt, st, w))
            If pb + sb > 0 OrElse bb IsNot Nothing Then lines.Add(Gap(pb + sb, bb, pb, w))
            If mark Then
                If lines.Count = 0 Then lines.Add(New LLine)
                lines(0).Items.Add(New LItem With {.Owner = ro, .W = Math.Max(w, lines.Max(Function(l) l.Width)), .H = lines.Sum(Function(l) l.Height)})
            End If
            Return lines
        End Function

        Private Shared Function Gap(h As Double, ld As LineDef, y As Double, w As Double) As LLine
            Dim ln As New LLine With {.Height = h}
            If ld IsNot Nothing Then ln.Items.Add(New LItem With {.Y = y, .Points = {New PointF(0, 0), New PointF(CSng(w), 0)}, .Color = ld.Color, .PenWidth = ld.Width.ToTwips()})
            Return ln
        End Function

        Private Function Content(ro As RenderObject, w As Double) As List(Of LLine)
            Dim s As Style = ro.Style
            If TypeOf ro Is RenderText Then
                Return TextLines({Tuple.Create(DirectCast(ro, RenderText).Text, s)}, w, s)
            ElseIf TypeOf ro Is RenderParagraph Then
                Dim runs As New List(Of Tuple(Of String, Style))
                For Each po As ParagraphObject In DirectCast(ro, RenderParagraph).Content.Items
                    po.Style.Container = s
                    ' Only ParagraphText runs are laid out here, so inline ParagraphImage objects
                    ' are dropped, while C1 renders them within the paragraph.
                    If TypeOf po Is ParagraphText Then runs.Add(Tuple.Create(DirectCast(po, ParagraphText).Text, po.Style))
                Next
                Return TextLines(runs, w, s)
            ElseIf TypeOf ro Is RenderRichText Then
                ' The RTF is reduced to its plain text in this stub, so fonts and colours inside
                ' it are lost, while C1 renders the formatted rich text.
                Using box As New RichTextBox
                    box.Rtf = DirectCast(ro, RenderRichText).Rtf
                    Return TextLines({Tuple.Create(box.Text, s)}, w, s)
                End Using
            ElseIf TypeOf ro Is RenderImage Then
                Return ImageLines(DirectCast(ro, RenderImage), w)
            ElseIf TypeOf ro Is RenderPolygon Then
                Dim ln As New LLine, pts As UnitPoint() = DirectCast(ro, RenderPolygon).Line.Points
                If pts IsNot Nothing AndAlso s.ShapeLine IsNot Nothing Then
                    ln.Items.Add(New LItem With {.Points = Array.ConvertAll(pts, Function(p) New PointF(CSng(p.X.ToTwips()), CSng(p.Y.ToTwips()))), .Color = s.ShapeLine.Color, .PenWidth = s.ShapeLine.Width.ToTwips()})
                End If
                Return New List(Of LLine) From {ln}
            ElseIf TypeOf ro Is RenderTable Then
                Return TableLines(DirectCast(ro, RenderTable), w)
            ElseIf TypeOf ro Is RenderArea Then
                Dim lines As New List(Of LLine)
                For Each c As RenderObject In DirectCast(ro, RenderArea).Children.Items
                    Dim cl As List(Of LLine) = Measure(c, w, True)
                    Dim cw As Double = If(cl.Count = 0, 0, cl.Max(Function(l) l.Width))
                    Dim k As Double = If(c.Style.FlowAlign = FlowAlignEnum.Center, 0.5, If(c.Style.FlowAlign = FlowAlignEnum.Far, 1, 0))
                    If w > cw Then cl.ForEach(Sub(l) l.Shift((w - cw) * k, 0))
                    lines.AddRange(cl)
                Next
                Return lines
            ElseIf TypeOf ro Is RenderToc Then
                NeedsSecondPass = True
                Dim toc As RenderToc = DirectCast(ro, RenderToc), lines As New List(Of LLine)
                For Each item As Tuple(Of String, RenderObject, Integer) In toc.Items
                    Dim indent As Double = item.Item3 * toc.LevelSpacing.ToTwips(w)
                    lines.AddRange(Entry(item.Item1, PageOf(item.Item2), s, w, indent))
                Next
                Return lines
            ElseIf TypeOf ro Is RenderIndex Then
                NeedsSecondPass = True
                Dim idx As RenderIndex = DirectCast(ro, RenderIndex), lines As New List(Of LLine), letter As String = Nothing
                For Each e As IndexEntry In idx.Entries.Items
                    Dim first As String = If(e.Text, " ").PadRight(1).Substring(0, 1).ToUpperInvariant()
                    If first <> letter Then letter = first : lines.AddRange(TextLines({Tuple.Create(letter, idx.HeadingStyle)}, w, idx.HeadingStyle))
                    Dim pages As IEnumerable(Of String) = e.Occurrences.Items.Select(Function(o) PageOf(o.Target.Target)).Where(Function(p) p <> "").Distinct()
                    lines.AddRange(Entry(e.Text, String.Join(", ", pages), idx.EntryStyles(0), w, 0))
                Next
                Return lines
            End If
            Return New List(Of LLine)
        End Function

        ''' <summary>A TOC/index entry: text from indent, the page numbers at the right of its first line.</summary>
        Private Function Entry(text As String, pages As String, s As Style, w As Double, indent As Double) As List(Of LLine)
            Dim f As Font = s.Font, pw As Double = TextWidth(pages, f)
            Dim lines As List(Of LLine) = TextLines({Tuple.Create(text, s)}, If(w > 0, Math.Max(1, w - indent - pw - 200), 0), s)
            lines.ForEach(Sub(l) l.Shift(indent, 0))
            If pages <> "" Then lines(0).Items.Add(New LItem With {.X = Math.Max(w - pw, lines(0).Width + indent + 200), .Text = pages, .Font = f, .Color = s.TextColor, .W = pw, .H = LineHeight(f)})
            Return lines
        End Function

        Private Shared Function PageOf(ro As RenderObject) As String
            If ro Is Nothing OrElse ro.Frags.Count = 0 Then Return ""
            Return (ro.Frags(0).PageIndex + 1).ToString()
        End Function

        ''' <summary>Page-number fields: [PageNo] and [PageCount] with the document's tag parens; "~~~" before a paren is dropped.</summary>
        Private Function Expand(text As String) As String
            If text Is Nothing OrElse text.IndexOf("Page", StringComparison.Ordinal) < 0 Then Return If(text, "")
            Dim o As String = m_Doc.TagOpenParen, c As String = m_Doc.TagCloseParen
            text = text.Replace("~~~" & o, o).Replace("~~~" & c, c)
            Return text.Replace(o & "PageNo" & c, m_PageNo.ToString()).Replace(o & "PageCount" & c, m_PageCount.ToString())
        End Function

        ''' <summary>Runs of text (each with its style) in lines of width w (0: no wrapping), aligned per s.</summary>
        Private Function TextLines(runs As IEnumerable(Of Tuple(Of String, Style)), w As Double, s As Style) As List(Of LLine)
            Dim lines As New List(Of LLine), ln As New LLine, x As Double = 0
            Dim wrap As Boolean = w > 0 AndAlso s.WordWrap, align As AlignHorzEnum = s.TextAlignHorz
            Dim last As Font = s.Font
            Dim endLine As Action = Sub()
                                        If ln.Height = 0 Then ln.Height = LineHeight(last)
                                        ln.Width = x
                                        ' Only Center and Right shift a line, so Justify text is
                                        ' left aligned in this stub, while C1 stretches justified
                                        ' lines to the full width.
                                        If w > x AndAlso (align = AlignHorzEnum.Center OrElse align = AlignHorzEnum.Right) Then ln.Shift((w - x) * If(align = AlignHorzEnum.Center, 0.5, 1), 0)
                                        lines.Add(ln) : ln = New LLine : x = 0
                                    End Sub
            For Each r As Tuple(Of String, Style) In runs
                Dim f As Font = r.Item2.Font, col As Color = r.Item2.TextColor, back As Color = r.Item2.BackColor
                last = f
                Dim parts As String() = Expand(r.Item1).Replace(vbCr, "").Split(ControlChars.Lf)
                For k As Integer = 0 To parts.Length - 1
                    If k > 0 Then endLine()
                    Dim tokens As IEnumerable(Of String) = If(wrap, System.Text.RegularExpressions.Regex.Matches(parts(k), "\S+\s*|\s+").Cast(Of System.Text.RegularExpressions.Match)().Select(Function(m) m.Value), {parts(k)})
                    For Each tok As String In tokens
                        Dim tw As Double = TextWidth(tok, f)
                        If wrap AndAlso x > 0 AndAlso x + tw > w Then endLine()
                        Dim prev As LItem = If(ln.Items.Count > 0, ln.Items(ln.Items.Count - 1), Nothing)
                        If prev IsNot Nothing AndAlso prev.Font Is f AndAlso prev.Color = col AndAlso prev.Fill = back Then
                            prev.Text &= tok : prev.W += tw
                        ElseIf tok.Length > 0 Then
                            ln.Items.Add(New LItem With {.X = x, .Text = tok, .Font = f, .Color = col, .Fill = back, .W = tw, .H = LineHeight(f)})
                        End If
                        x += tw
                        ln.Height = Math.Max(ln.Height, LineHeight(f))
                    Next
                Next
            Next
            endLine()
            Return lines
        End Function

        Private Shared Function ImageLines(ri As RenderImage, w As Double) As List(Of LLine)
            Dim lines As New List(Of LLine)
            If ri.Image Is Nothing Then Return lines
            Dim res As Single = If(ri.Image.HorizontalResolution > 0, ri.Image.HorizontalResolution, 96)
            Dim iw As Double = ri.Image.Width * 1440 / res, ih As Double = ri.Image.Height * 1440 / res
            If w > 0 AndAlso iw > w Then ih *= w / iw : iw = w
            Dim x As Double = If(w > iw AndAlso ri.Style.ImageAlign.AlignHorz = ImageAlignHorzEnum.Center, (w - iw) / 2, 0)
            Dim ln As New LLine With {.Height = ih, .Width = x + iw}
            ln.Items.Add(New LItem With {.X = x, .Image = ri.Image, .W = iw, .H = ih})
            lines.Add(ln)
            Return lines
        End Function

        ''' <summary>One line per row; fixed and percentage columns first, auto columns share the rest.</summary>
        Private Function TableLines(t As RenderTable, w As Double) As List(Of LLine)
            Dim n As Integer = t.Cols.Count, cw(Math.Max(0, n - 1)) As Double, fixedW As Double = 0, autos As Integer = 0
            For c As Integer = 0 To n - 1
                If t.Cols(c).Width.IsAuto Then autos += 1 Else cw(c) = t.Cols(c).Width.ToTwips(w) : fixedW += cw(c)
            Next
            For c As Integer = 0 To n - 1
                If t.Cols(c).Width.IsAuto Then cw(c) = If(w > 0, Math.Max(0, w - fixedW) / autos, 1440)
            Next
            Dim lines As New List(Of LLine)
            For Each row As TableRow In t.Rows.Items
                Dim ln As New LLine With {.Width = cw.Sum()}, fills As New List(Of LItem)
                Dim x As Double = 0, col As Integer = 0
                While col < n
                    Dim cell As TableCell = Nothing
                    row.Cells.TryGetValue(col, cell)
                    ' Only column spans are laid out here, while C1 also lets a cell span rows and
                    ' cover the rows below it.
                    Dim span As Integer = If(cell Is Nothing, 1, Math.Min(Math.Max(1, cell.SpanCols), n - col))
                    Dim width As Double = 0
                    For k As Integer = col To col + span - 1
                        width += cw(k)
                    Next
                    If cell IsNot Nothing Then
                        Dim cs As Style = cell.Style, pl As Double = cs.Padding.Left.ToTwips(width)
                        Dim inner As Double = Math.Max(1, width - pl - cs.Padding.Right.ToTwips(width))
                        Dim cl As List(Of LLine) = If(cell.RenderObject IsNot Nothing, Measure(cell.RenderObject, inner, True), If(cell.Text IsNot Nothing, TextLines({Tuple.Create(cell.Text, cs)}, inner, cs), New List(Of LLine)))
                        Dim y As Double = cs.Padding.Top.ToTwips()
                        For Each l As LLine In cl
                            l.Shift(x + pl, y) : ln.Items.AddRange(l.Items) : y += l.Height
                        Next
                        ln.Height = Math.Max(ln.Height, y + cs.Padding.Bottom.ToTwips())
                        If cs.BackColor.A > 0 Then fills.Add(New LItem With {.X = x, .W = width, .Fill = cs.BackColor})
                    End If
                    x += width : col += span
                End While
                For Each it As LItem In ln.Items
                    If TypeOf it.Owner Is RenderRectangle AndAlso it.Owner.Height.IsAuto Then it.H = ln.Height - it.Y
                Next
                fills.ForEach(Sub(f) f.H = ln.Height)
                If row.Style.BackColor.A > 0 Then fills.Insert(0, New LItem With {.W = ln.Width, .H = ln.Height, .Fill = row.Style.BackColor})
                ln.Items.InsertRange(0, fills)
                lines.Add(ln)
            Next
            Return lines
        End Function
    End Class
End Namespace
