' A plain stand-in of the ComponentOne preview controls (C1.Win.C1Preview), not the real thing: a tool strip,
' a navigation panel with the outline tree, and a pane that draws the generated pages one below the other.
Namespace C1.Win.C1Preview
    ''' <summary>
    ''' Only None is declared here, whereas the C1Preview library's C1PreviewActionFlags has flags
    ''' for the individual preview actions; AvailablePreviewActions below is only stored and never
    ''' read, so it hides or disables nothing in this stub.
    ''' </summary>
    <Flags> Public Enum C1PreviewActionFlags As Integer
        None = 0
    End Enum
    Public Enum ZoomModeEnum
        Custom = 0
        ActualSize = 1
        TwoPages = 2
        PageWidth = 3
        WholePage = 4
    End Enum
    Public Enum MouseModeEnum
        Normal = 0
        Pan = 1
    End Enum

    ''' <summary>Pages stacked vertically and scrolled; page coordinates are pixels at DpiX/DpiY times the zoom.</summary>
    Public Class C1PreviewPane
        Inherits ScrollableControl
        Private Const Gap As Integer = 10
        Private m_Doc As C1.C1Preview.C1PrintDocument
        Private m_Zoom As Double = 1
        Private m_Mode As ZoomModeEnum = ZoomModeEnum.WholePage
        Private m_Tops As New List(Of Integer)

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
            AutoScroll = True
            BackColor = SystemColors.AppWorkspace
        End Sub

        Friend Property Document As C1.C1Preview.C1PrintDocument
            Get
                Return m_Doc
            End Get
            Set(value As C1.C1Preview.C1PrintDocument)
                m_Doc = value
                UpdatePages()
            End Set
        End Property
        Public Property IntegrateExternalTools As Boolean
        ''' <summary>
        ''' MouseMode, ShowPrintableArea and IntegrateExternalTools are only stored; the pane
        ''' handles no mouse input, so Pan lets nothing be dragged here, unlike the library's pane,
        ''' where it drags the page.
        ''' </summary>
        Public Property MouseMode As MouseModeEnum
        Public Property ShowPrintableArea As Boolean
        Public ReadOnly Property DpiX As Single = 96
        Public ReadOnly Property DpiY As Single = 96
        Public Property ZoomMode As ZoomModeEnum
            Get
                Return m_Mode
            End Get
            Set(value As ZoomModeEnum)
                m_Mode = value
                UpdatePages()
            End Set
        End Property
        ''' <summary>The zoom in use (set: a custom zoom).</summary>
        Public Property ZoomFactor As Double
            Get
                If m_Mode = ZoomModeEnum.Custom OrElse PageCount() = 0 Then Return m_Zoom
                Dim pg As C1.C1Preview.PreviewPage = m_Doc.Pages.Items(0)
                Dim fw As Double = (ClientSize.Width - 2 * Gap - SystemInformation.VerticalScrollBarWidth) / (pg.Width * DpiX / 1440)
                Dim fh As Double = (ClientSize.Height - 2 * Gap) / (pg.Height * DpiY / 1440)
                Select Case m_Mode
                    Case ZoomModeEnum.ActualSize : Return 1
                    Case ZoomModeEnum.PageWidth : Return Math.Max(0.05, fw)
                    Case Else : Return Math.Max(0.05, Math.Min(fw, fh))
                End Select
            End Get
            Set(value As Double)
                m_Zoom = value
                UpdatePages()
            End Set
        End Property

        Private Function PageCount() As Integer
            Return If(m_Doc Is Nothing, 0, m_Doc.Pages.Count)
        End Function

        ''' <summary>Recomputes the page positions and the scroll area.</summary>
        Friend Sub UpdatePages()
            m_Tops.Clear()
            Dim z As Double = ZoomFactor, y As Integer = Gap, w As Integer = 0
            For i As Integer = 0 To PageCount() - 1
                Dim pg As C1.C1Preview.PreviewPage = m_Doc.Pages.Items(i)
                m_Tops.Add(y)
                y += CInt(pg.Height * DpiY / 1440 * z) + Gap
                w = Math.Max(w, CInt(pg.Width * DpiX / 1440 * z) + 2 * Gap)
            Next
            AutoScrollMinSize = New Size(w, y)
            Invalidate()
        End Sub

        Private Function PageRect(i As Integer) As RectangleF
            Dim pg As C1.C1Preview.PreviewPage = m_Doc.Pages.Items(i), z As Double = ZoomFactor
            Dim w As Single = CSng(pg.Width * DpiX / 1440 * z), h As Single = CSng(pg.Height * DpiY / 1440 * z)
            Dim x As Single = Math.Max(Gap, (ClientSize.Width - w) / 2)
            Return New RectangleF(x + AutoScrollPosition.X, m_Tops(i) + AutoScrollPosition.Y, w, h)
        End Function

        ''' <summary>Page pixels (at DpiX/DpiY, unzoomed) to client pixels.</summary>
        Public Function DocumentToClient(pageIndex As Integer, r As RectangleF) As RectangleF
            If pageIndex >= m_Tops.Count Then Return RectangleF.Empty
            Dim pr As RectangleF = PageRect(pageIndex), z As Single = CSng(ZoomFactor)
            Return New RectangleF(pr.X + r.X * z, pr.Y + r.Y * z, r.Width * z, r.Height * z)
        End Function

        ''' <summary>Scrolls to page i, Top twips below its upper edge.</summary>
        Friend Sub ShowPage(i As Integer, top As Double)
            If i < m_Tops.Count Then AutoScrollPosition = New Point(-AutoScrollPosition.X, m_Tops(i) - Gap + CInt(top * DpiY / 1440 * ZoomFactor))
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            If m_Tops.Count <> PageCount() OrElse m_Mode <> ZoomModeEnum.Custom Then UpdatePages()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If m_Tops.Count <> PageCount() Then UpdatePages()
            Dim g As Graphics = e.Graphics
            For i As Integer = 0 To m_Tops.Count - 1
                Dim r As RectangleF = PageRect(i)
                If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                g.FillRectangle(Brushes.White, r)
                g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height)
                Dim state As Drawing2D.GraphicsState = g.Save()
                g.SetClip(r)
                g.TranslateTransform(r.X, r.Y)
                Dim s As Single = CSng(ZoomFactor * DpiX / 1440)
                g.ScaleTransform(s, s)
                m_Doc.DrawPage(g, i)
                g.Restore(state)
            Next
            MyBase.OnPaint(e)
        End Sub
    End Class

    Public Class C1PreviewOutlineView
        Inherits TreeView
    End Class
    ''' <summary>
    ''' This stub draws no thumbnails and ignores UseImageAsThumbnail, while the library's thumbnail
    ''' view shows small images of the pages.
    ''' </summary>
    Public Class C1PreviewThumbnailView
        Inherits Control
        Public Property UseImageAsThumbnail As Boolean
    End Class
    ''' <summary>
    ''' This stub is an empty control with no search box, and the constructor hides it; in the
    ''' library this panel searches the document text.
    ''' </summary>
    Public Class C1PreviewTextSearchPanel
        Inherits Control
    End Class
    Public Class C1PreviewNavigationPanel
        Inherits TabControl
    End Class

    Public Class C1PrintPreviewControl
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>A group of tool strip buttons shown as one strip.</summary>
        Public Class ToolBarBase
            Friend ReadOnly Strip As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None}
            ''' <summary>
            ''' Buttons made here get no Click handler, so Open, Print, Save, Reflow, Page Setup and
            ''' Select Text do nothing unless the caller attaches one; in the library these buttons
            ''' carry out their actions themselves.
            ''' </summary>
            Friend Function Button(text As String) As ToolStripButton
                Dim b As New ToolStripButton(text) With {.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText, .Name = text}
                Strip.Items.Add(b)
                Return b
            End Function
            Public Property Visible As Boolean
                Get
                    Return Strip.Visible
                End Get
                Set(value As Boolean)
                    Strip.Visible = value
                End Set
            End Property
        End Class
        Public Class FileToolBar
            Inherits ToolBarBase
            Public ReadOnly Property Open As ToolStripButton = Button("Open")
            Public ReadOnly Property PageSetup As ToolStripButton = Button("Page Setup")
            Public ReadOnly Property Reflow As ToolStripButton = Button("Reflow")
            Public ReadOnly Property Print As ToolStripButton = Button("Print")
            Public ReadOnly Property Save As ToolStripButton = Button("Save")
        End Class
        ''' <summary>
        ''' The page and navigation bars hold no buttons in this stub, while the library's bars hold
        ''' page-view and page-navigation buttons.
        ''' </summary>
        Public Class PageToolBar
            Inherits ToolBarBase
        End Class
        Public Class TextToolBar
            Inherits ToolBarBase
            Public ReadOnly Property SelectText As ToolStripButton = Button("Select Text")
        End Class
        Public Class NavigationToolBar
            Inherits ToolBarBase
        End Class
        Public Class PreviewToolBars
            Public ReadOnly Property File As New FileToolBar
            Public ReadOnly Property Page As New PageToolBar
            Public ReadOnly Property Text As New TextToolBar
            Public ReadOnly Property Navigation As New NavigationToolBar
        End Class

        Private ReadOnly m_Pane As New C1PreviewPane With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Outline As New C1PreviewOutlineView With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Thumbs As New C1PreviewThumbnailView With {.Dock = DockStyle.Fill}
        Private ReadOnly m_Search As New C1PreviewTextSearchPanel With {.Dock = DockStyle.Right, .Visible = False}
        Private ReadOnly m_Nav As New C1PreviewNavigationPanel With {.Dock = DockStyle.Left, .Width = 180}
        Private ReadOnly m_Top As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        Private ReadOnly m_Bars As New PreviewToolBars
        Private m_Doc As Object
        Private m_NavVisible As Boolean = True, m_TopVisible As Boolean = True

        Public Sub New()
            Dim pages As New TabPage("Pages"), outline As New TabPage("Outline")
            pages.Controls.Add(m_Thumbs)
            outline.Controls.Add(m_Outline)
            m_Nav.TabPages.Add(pages)
            m_Nav.TabPages.Add(outline)
            m_Top.Controls.AddRange({m_Bars.File.Strip, m_Bars.Page.Strip, m_Bars.Text.Strip, m_Bars.Navigation.Strip})
            Controls.AddRange({m_Pane, m_Search, m_Nav, m_Top})
            AddHandler m_Outline.AfterSelect, AddressOf OutlineSelected
        End Sub

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
        Public ReadOnly Property PreviewPane As C1PreviewPane
            Get
                Return m_Pane
            End Get
        End Property
        Public ReadOnly Property PreviewOutlineView As C1PreviewOutlineView
            Get
                Return m_Outline
            End Get
        End Property
        Public ReadOnly Property PreviewThumbnailView As C1PreviewThumbnailView
            Get
                Return m_Thumbs
            End Get
        End Property
        Public ReadOnly Property PreviewTextSearchPanel As C1PreviewTextSearchPanel
            Get
                Return m_Search
            End Get
        End Property
        Public ReadOnly Property PreviewNavigationPanel As C1PreviewNavigationPanel
            Get
                Return m_Nav
            End Get
        End Property
        Public ReadOnly Property ToolBars As PreviewToolBars
            Get
                Return m_Bars
            End Get
        End Property
        Public Property AvailablePreviewActions As C1PreviewActionFlags
        Public Property NavigationPanelVisible As Boolean
            Get
                Return m_NavVisible
            End Get
            Set(value As Boolean)
                m_NavVisible = value : m_Nav.Visible = value
            End Set
        End Property
        Public Property TopToolStripPanelVisible As Boolean
            Get
                Return m_TopVisible
            End Get
            Set(value As Boolean)
                m_TopVisible = value : m_Top.Visible = value
            End Set
        End Property

        ''' <summary>The document shown; its pages and outline are taken again whenever it is generated.</summary>
        Public Property Document As Object
            Get
                Return m_Doc
            End Get
            Set(value As Object)
                Dim old As C1.C1Preview.C1PrintDocument = TryCast(m_Doc, C1.C1Preview.C1PrintDocument)
                If old IsNot Nothing Then RemoveHandler old.Generated, AddressOf DocumentGenerated
                m_Doc = value
                Dim doc As C1.C1Preview.C1PrintDocument = TryCast(value, C1.C1Preview.C1PrintDocument)
                If doc IsNot Nothing Then AddHandler doc.Generated, AddressOf DocumentGenerated
                DocumentGenerated(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub DocumentGenerated(sender As Object, e As EventArgs)
            Dim doc As C1.C1Preview.C1PrintDocument = TryCast(m_Doc, C1.C1Preview.C1PrintDocument)
            m_Pane.Document = doc
            m_Outline.Nodes.Clear()
            If doc IsNot Nothing Then AddNodes(m_Outline.Nodes, doc.Outlines)
        End Sub

        Private Shared Sub AddNodes(nodes As TreeNodeCollection, outlines As C1.C1Preview.OutlineNodeCollection)
            For Each n As C1.C1Preview.OutlineNode In outlines.Items
                Dim tn As TreeNode = nodes.Add(n.Text)
                tn.Tag = n
                AddNodes(tn.Nodes, n.Children)
            Next
        End Sub

        Private Sub OutlineSelected(sender As Object, e As TreeViewEventArgs)
            Dim n As C1.C1Preview.OutlineNode = TryCast(e.Node.Tag, C1.C1Preview.OutlineNode)
            If n IsNot Nothing AndAlso n.Location IsNot Nothing AndAlso n.Location.Fragments.Count > 0 Then m_Pane.ShowPage(n.Location.Fragments(0).PageIndex, n.Location.Fragments(0).Twips.Y)
        End Sub

        ''' <summary>
        ''' Both ISupportInitialize methods are empty in this stub, so designer initialisation
        ''' defers nothing.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
