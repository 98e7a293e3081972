' A plain stand-in of the ComponentOne document library (C1.C1Preview), not the real thing: the object
' model the two parts call (units, styles, render objects, tables, TOC/index/outline, page layouts).
' Layout is in C1Layout.vb, printing and export in C1Export.vb, the preview controls in C1PreviewControl.vb.
Namespace C1.C1Preview

    Public Enum UnitTypeEnum
        Inch = 1
        Point = 2
        Mm = 3
        Pixel = 5
        Twips = 7
        Twip = 7
        Cm = 10
    End Enum

    ''' <summary>A length: absolute (value and unit), a percentage of the space it sits in, or auto.
    ''' Text it cannot read ("auto", expressions, hidden markers) is auto.</summary>
    Public Structure Unit
        Private m_Value As Double
        Private m_Type As UnitTypeEnum
        Private m_Mode As Integer   ' 0 auto, 1 absolute, 2 percent

        Public Sub New(value As Double, units As UnitTypeEnum)
            m_Value = value : m_Type = units : m_Mode = 1
        End Sub

        Public Sub New(text As String)
            Dim s As String = If(text, "").Trim().ToLowerInvariant().Replace(" ", "")
            Dim i As Integer = 0
            While i < s.Length AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c OrElse (i = 0 AndAlso (s(i) = "-"c OrElse s(i) = "+"c)))
                i += 1
            End While
            Dim v As Double
            If Not Double.TryParse(s.Substring(0, i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return
            Dim suffix As String = s.Substring(i)
            If suffix.StartsWith("%") Then m_Value = v : m_Mode = 2 : Return
            Select Case suffix
                Case "", "twips", "twip" : m_Type = UnitTypeEnum.Twips
                Case "pt" : m_Type = UnitTypeEnum.Point
                Case "mm" : m_Type = UnitTypeEnum.Mm
                Case "cm" : m_Type = UnitTypeEnum.Cm
                Case "in", "inch" : m_Type = UnitTypeEnum.Inch
                Case "px" : m_Type = UnitTypeEnum.Pixel
                Case "em" : m_Type = UnitTypeEnum.Point : v *= 12
                ' A suffix not matched here, such as a C1Preview unit expression like prev.right,
                ' returns before the mode is set, so the value stays auto; C1Preview itself
                ' evaluates such expressions when it lays the document out.
                Case Else : Return
            End Select
            m_Value = v : m_Mode = 1
        End Sub

        Friend ReadOnly Property IsAuto As Boolean
            Get
                Return m_Mode = 0
            End Get
        End Property

        ''' <summary>Twips; a percentage is taken of whole, auto is 0.</summary>
        Friend Function ToTwips(Optional whole As Double = 0) As Double
            If m_Mode = 1 Then Return m_Value * Factor(m_Type)
            If m_Mode = 2 Then Return whole * m_Value / 100
            Return 0
        End Function

        ''' <summary>Twips per unit.</summary>
        Friend Shared Function Factor(units As UnitTypeEnum) As Double
            Select Case units
                Case UnitTypeEnum.Inch : Return 1440
                Case UnitTypeEnum.Point : Return 20
                Case UnitTypeEnum.Mm : Return 1440 / 25.4
                Case UnitTypeEnum.Cm : Return 1440 / 2.54
                Case UnitTypeEnum.Pixel : Return 15
                Case Else : Return 1
            End Select
        End Function

        Public Function ConvertUnit(units As UnitTypeEnum) As Double
            Return ToTwips() / Factor(units)
        End Function

        Public Overrides Function ToString() As String
            Dim v As String = m_Value.ToString(Globalization.CultureInfo.InvariantCulture)
            If m_Mode = 0 Then Return "auto"
            If m_Mode = 2 Then Return v & "%"
            Select Case m_Type
                Case UnitTypeEnum.Inch : Return v & "in"
                Case UnitTypeEnum.Point : Return v & "pt"
                Case UnitTypeEnum.Mm : Return v & "mm"
                Case UnitTypeEnum.Cm : Return v & "cm"
                Case UnitTypeEnum.Pixel : Return v & "px"
                Case Else : Return v & "twips"
            End Select
        End Function

        Public Shared Widening Operator CType(text As String) As Unit
            Return New Unit(text)
        End Operator
        Public Shared Widening Operator CType(value As Double) As Unit
            Return New Unit(value, UnitTypeEnum.Twips)
        End Operator
        Public Shared Narrowing Operator CType(u As Unit) As String
            Return u.ToString()
        End Operator
    End Structure

    Public Structure UnitPoint
        Public Sub New(x As Unit, y As Unit)
            Me.X = x : Me.Y = y
        End Sub
        Public ReadOnly Property X As Unit
        Public ReadOnly Property Y As Unit
    End Structure

    Public Structure SizeD
        Friend Sub New(w As Double, h As Double)
            Width = w : Height = h
        End Sub
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double
    End Structure

    Public Structure RectangleD
        Friend Sub New(x As Double, y As Double, w As Double, h As Double)
            Me.X = x : Me.Y = y : Width = w : Height = h
        End Sub
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Width As Double
        Public ReadOnly Property Height As Double
        Public Function ToRectangleF() As RectangleF
            Return New RectangleF(CSng(X), CSng(Y), CSng(Width), CSng(Height))
        End Function
    End Structure

    Public Class LineDef
        Public Sub New(width As Unit, color As Color)
            Me.Width = width : Me.Color = color
        End Sub
        Public ReadOnly Property Width As Unit
        Public ReadOnly Property Color As Color
    End Class

    Public Enum AlignHorzEnum : Left : Center : Right : Justify : End Enum
    Public Enum AlignVertEnum : Top : Center : Bottom : End Enum
    Public Enum SplitBehaviorEnum : Never : End Enum
    Public Enum TableSizingModeEnum : Auto : Fixed : Manual : End Enum
    Public Enum BreakEnum : None : Page : End Enum
    Public Enum FlowAlignEnum : Near : Center : Far : End Enum
    Public Enum ImageAlignHorzEnum : Left : Center : End Enum
    Public Enum ImageAlignVertEnum : Top : Center : End Enum

    ' ---------------------------------------------------------------- style
    ''' <summary>Spacing / Padding of a style; the values live in the style, so they inherit like the rest.</summary>
    Public Class Offsets
        Private ReadOnly m_Style As Style, m_Key As String
        Friend Sub New(style As Style, key As String)
            m_Style = style : m_Key = key
        End Sub
        Public Property Left As Unit
            Get
                Return m_Style.GetOr(m_Key & "L", New Unit())
            End Get
            Set(v As Unit)
                m_Style.SetV(m_Key & "L", v)
            End Set
        End Property
        Public Property Right As Unit
            Get
                Return m_Style.GetOr(m_Key & "R", New Unit())
            End Get
            Set(v As Unit)
                m_Style.SetV(m_Key & "R", v)
            End Set
        End Property
        Public Property Top As Unit
            Get
                Return m_Style.GetOr(m_Key & "T", New Unit())
            End Get
            Set(v As Unit)
                m_Style.SetV(m_Key & "T", v)
            End Set
        End Property
        Public Property Bottom As Unit
            Get
                Return m_Style.GetOr(m_Key & "B", New Unit())
            End Get
            Set(v As Unit)
                m_Style.SetV(m_Key & "B", v)
            End Set
        End Property
        Public WriteOnly Property All As Unit
            Set(v As Unit)
                Left = v : Right = v : Top = v : Bottom = v
            End Set
        End Property
    End Class

    ''' <summary>Borders / GridLines of a style (not inherited).</summary>
    Public Class Borders
        Public Property Top As LineDef
        Public Property Bottom As LineDef
        Public Property Left As LineDef
        Public Property Right As LineDef
        Public WriteOnly Property All As LineDef
            Set(v As LineDef)
                Left = v : Right = v : Top = v : Bottom = v
            End Set
        End Property
        Friend Function Copy() As Borders
            Return DirectCast(MemberwiseClone(), Borders)
        End Function
    End Class

    Public Class ImageAlign
        Public Property AlignHorz As ImageAlignHorzEnum
        Public Property AlignVert As ImageAlignVertEnum
        Public Property BestFit As Boolean
        Public Property KeepAspectRatio As Boolean = True
    End Class

    Public Class StyleCollection
        Private ReadOnly m_Owner As Style
        Friend Sub New(owner As Style)
            m_Owner = owner
        End Sub
        Public Function Add() As Style
            Return New Style With {.Parent = m_Owner}
        End Function
    End Class

    ''' <summary>Values not set here come from Parent; ambient ones (font, text colour, alignment, wrap)
    ''' also from AmbientParent and then from the style of the object this one sits in (Container).</summary>
    Public Class Style
        Private Shared ReadOnly s_Ambient As New HashSet(Of String)({"FontName", "FontSize", "FontBold", "FontItalic", "FontUnderline", "TextColor", "TextAlignHorz", "WordWrap"})
        Private Shared ReadOnly s_Fonts As New Dictionary(Of String, Font)
        Private m_Values As New Dictionary(Of String, Object)
        Friend Container As Style

        Public Property Parent As Style
        Public Property AmbientParent As Style

        Friend Function GetV(name As String) As Object
            Dim v As Object = Nothing
            If m_Values.TryGetValue(name, v) Then Return v
            Dim ambient As Boolean = s_Ambient.Contains(name)
            If ambient AndAlso AmbientParent IsNot Nothing Then v = AmbientParent.GetV(name)
            If v Is Nothing AndAlso Parent IsNot Nothing Then v = Parent.GetV(name)
            If v Is Nothing AndAlso ambient AndAlso Container IsNot Nothing Then v = Container.GetV(name)
            Return v
        End Function
        Friend Function GetOr(Of T)(name As String, def As T) As T
            Dim v As Object = GetV(name)
            Return If(v Is Nothing, def, CType(v, T))
        End Function
        Friend Sub SetV(name As String, value As Object)
            m_Values(name) = value
        End Sub
        Friend Function Copy() As Style
            Dim s As Style = DirectCast(MemberwiseClone(), Style)
            s.m_Values = New Dictionary(Of String, Object)(m_Values)
            s._Borders = _Borders.Copy() : s._GridLines = _GridLines.Copy()
            Return s
        End Function

        Public ReadOnly Property Children As StyleCollection
            Get
                Return New StyleCollection(Me)
            End Get
        End Property
        Public Property TextAlignHorz As AlignHorzEnum
            Get
                Return GetOr("TextAlignHorz", AlignHorzEnum.Left)
            End Get
            Set(v As AlignHorzEnum)
                SetV("TextAlignHorz", v)
            End Set
        End Property
        Public Property TextAlignVert As AlignVertEnum
            Get
                Return GetOr("TextAlignVert", AlignVertEnum.Top)
            End Get
            Set(v As AlignVertEnum)
                SetV("TextAlignVert", v)
            End Set
        End Property
        Public Property TextAngle As Double
            Get
                Return GetOr("TextAngle", 0.0)
            End Get
            Set(v As Double)
                SetV("TextAngle", v)
            End Set
        End Property
        Public Property WordWrap As Boolean
            Get
                Return GetOr("WordWrap", True)
            End Get
            Set(v As Boolean)
                SetV("WordWrap", v)
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return GetOr("BackColor", Color.Transparent)
            End Get
            Set(v As Color)
                SetV("BackColor", v)
            End Set
        End Property
        Public Property TextColor As Color
            Get
                Return GetOr("TextColor", Color.Black)
            End Get
            Set(v As Color)
                SetV("TextColor", v)
            End Set
        End Property
        Public Property FontName As String
            Get
                Return GetOr("FontName", "Arial")
            End Get
            Set(v As String)
                SetV("FontName", v)
            End Set
        End Property
        Public Property FontSize As Single
            Get
                Return GetOr("FontSize", 10.0F)
            End Get
            Set(v As Single)
                SetV("FontSize", v)
            End Set
        End Property
        Public Property FontBold As Boolean
            Get
                Return GetOr("FontBold", False)
            End Get
            Set(v As Boolean)
                SetV("FontBold", v)
            End Set
        End Property
        Public Property FontItalic As Boolean
            Get
                Return GetOr("FontItalic", False)
            End Get
            Set(v As Boolean)
                SetV("FontItalic", v)
            End Set
        End Property
        Public Property FontUnderline As Boolean
            Get
                Return GetOr("FontUnderline", False)
            End Get
            Set(v As Boolean)
                SetV("FontUnderline", v)
            End Set
        End Property

        ''' <summary>The effective font, made of the font values found for this style (fonts are shared).</summary>
        Public Property Font As Font
            Get
                Dim st As FontStyle = If(FontBold, FontStyle.Bold, FontStyle.Regular) Or If(FontItalic, FontStyle.Italic, FontStyle.Regular) Or If(FontUnderline, FontStyle.Underline, FontStyle.Regular)
                Dim key As String = FontName & "|" & FontSize & "|" & CInt(st)
                Dim f As Font = Nothing
                SyncLock s_Fonts
                    If Not s_Fonts.TryGetValue(key, f) Then
                        f = New Font(FontName, FontSize, st)
                        s_Fonts(key) = f
                    End If
                End SyncLock
                Return f
            End Get
            Set(v As Font)
                FontName = v.Name : FontSize = v.SizeInPoints : FontBold = v.Bold : FontItalic = v.Italic : FontUnderline = v.Underline
            End Set
        End Property

        Public ReadOnly Property Borders As New Borders
        Public ReadOnly Property GridLines As New Borders
        Public ReadOnly Property Spacing As Offsets
            Get
                Return New Offsets(Me, "Sp")
            End Get
        End Property
        Public ReadOnly Property Padding As Offsets
            Get
                Return New Offsets(Me, "Pd")
            End Get
        End Property
        Public ReadOnly Property ImageAlign As New ImageAlign
        Public Property ShapeLine As LineDef
            Get
                Return GetOr(Of LineDef)("ShapeLine", Nothing)
            End Get
            Set(v As LineDef)
                SetV("ShapeLine", v)
            End Set
        End Property
        Public Property FlowAlign As FlowAlignEnum
            Get
                Return GetOr("FlowAlign", FlowAlignEnum.Near)
            End Get
            Set(v As FlowAlignEnum)
                SetV("FlowAlign", v)
            End Set
        End Property
        Public Property FlowAlignChildren As FlowAlignEnum
            Get
                Return GetOr("FlowAlignChildren", FlowAlignEnum.Near)
            End Get
            Set(v As FlowAlignEnum)
                SetV("FlowAlignChildren", v)
            End Set
        End Property
    End Class

    ' ---------------------------------------------------------------- render objects
    ''' <summary>Where (part of) an object landed: page index and bounds on the page, in the document's ResolvedUnit.</summary>
    Public Class RenderFragment
        Friend Twips As RectangleD
        Private m_Doc As C1PrintDocument
        Private m_Page As Integer
        Friend Sub Init(doc As C1PrintDocument, page As Integer, bounds As RectangleD)
            m_Doc = doc : m_Page = page : Twips = bounds
        End Sub
        Public ReadOnly Property BoundsOnPage As RectangleD
            Get
                Dim f As Double = Unit.Factor(m_Doc.ResolvedUnit)
                Return New RectangleD(Twips.X / f, Twips.Y / f, Twips.Width / f, Twips.Height / f)
            End Get
        End Property
        Public ReadOnly Property PageIndex As Integer
            Get
                Return m_Page
            End Get
        End Property
        Public ReadOnly Property Document As C1PrintDocument
            Get
                Return m_Doc
            End Get
        End Property
    End Class
    Public Class RenderRectangleFragment
        Inherits RenderFragment
        Public ReadOnly Property Bounds As RectangleD
            Get
                Return BoundsOnPage
            End Get
        End Property
    End Class
    Public Class RenderFragmentCollection
        Private ReadOnly m_List As List(Of RenderFragment)
        Friend Sub New(list As List(Of RenderFragment))
            m_List = list
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As RenderFragment
            Get
                Return m_List(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property
    End Class

    Public Class RenderObjectCollection
        Private ReadOnly m_Owner As RenderObject
        Friend ReadOnly Items As New List(Of RenderObject)
        Friend Sub New(owner As RenderObject)
            m_Owner = owner
        End Sub
        Public Sub Add(ro As RenderObject)
            ro.Style.Container = m_Owner.Style
            ro.Doc = m_Owner.Doc
            Items.Add(ro)
        End Sub
        Public Sub Remove(ro As RenderObject)
            Items.Remove(ro)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    ''' <summary>Base of the layout changes. Members it does not declare (reached by name at run time)
    ''' keep what is set on them in a property bag; what they would have done is not known.</summary>
    Public MustInherit Class LayoutChangeBase
        Inherits System.Dynamic.DynamicObject
        Private ReadOnly m_Bag As New Dictionary(Of String, Object)
        Friend Sub New(layout As PageLayout)
            PageLayout = layout
        End Sub
        Public Property Nested As Boolean
        Public Property PageLayout As PageLayout
        Public Overrides Function TryGetMember(binder As System.Dynamic.GetMemberBinder, ByRef result As Object) As Boolean
            result = Member(binder.Name)
            Return True
        End Function
        Public Overrides Function TryInvokeMember(binder As System.Dynamic.InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            result = Member(binder.Name)
            Return True
        End Function
        Public Overrides Function TrySetMember(binder As System.Dynamic.SetMemberBinder, value As Object) As Boolean
            m_Bag(binder.Name) = value
            Return True
        End Function
        Private Function Member(name As String) As Object
            If Not m_Bag.ContainsKey(name) Then m_Bag(name) = New LayoutChangeNoBreak(Nothing)
            Return m_Bag(name)
        End Function
    End Class
    Public Class LayoutChangeNewPage
        Inherits LayoutChangeBase
        Public Sub New(layout As PageLayout)
            MyBase.New(layout)
        End Sub
    End Class
    Public Class LayoutChangeNoBreak
        Inherits LayoutChangeBase
        Public Sub New(layout As PageLayout)
            MyBase.New(layout)
        End Sub
    End Class

    Public Class RenderObject
        Private m_Style As New Style
        Friend Frags As New List(Of RenderFragment)
        Friend Pass As Integer
        Friend Doc As C1PrintDocument

        Public ReadOnly Property Style As Style
            Get
                Return m_Style
            End Get
        End Property
        Public ReadOnly Property Fragments As RenderFragmentCollection
            Get
                Return New RenderFragmentCollection(Frags)
            End Get
        End Property
        Public ReadOnly Property Document As C1PrintDocument
            Get
                Return Doc
            End Get
        End Property
        Public Property BreakBefore As BreakEnum
        Public Property BreakAfter As BreakEnum
        Public Property LayoutChangeBefore As LayoutChangeBase
        Public Property X As Unit
        Public Property Y As Unit
        Public Property Width As Unit
        Public Property Height As Unit

        ''' <summary>Size of the object laid out in the given width (auto: unbounded), in the document's
        ''' ResolvedUnit, never below 1 twip.</summary>
        Public Function CalcSize(width As Unit, height As Unit) As SizeD
            Dim d As C1PrintDocument = If(Doc, New C1PrintDocument())
            Dim lines As List(Of LLine) = New Flow(d).Measure(Me, width.ToTwips(), False)
            Dim w As Double = 1, h As Double = 0
            For Each ln As LLine In lines
                w = Math.Max(w, ln.Width) : h += ln.Height
            Next
            Dim f As Double = Unit.Factor(d.ResolvedUnit)
            Return New SizeD(w / f, Math.Max(1, h) / f)
        End Function

        Public Function Clone() As RenderObject
            Dim c As RenderObject = DirectCast(MemberwiseClone(), RenderObject)
            c.m_Style = m_Style.Copy()
            c.Frags = New List(Of RenderFragment)
            Return c
        End Function
    End Class

    Public Class RenderArea
        Inherits RenderObject
        Private ReadOnly m_Children As RenderObjectCollection
        Public Sub New()
            m_Children = New RenderObjectCollection(Me)
        End Sub
        Public ReadOnly Property Children As RenderObjectCollection
            Get
                Return m_Children
            End Get
        End Property
    End Class
    Public Class RenderEmpty
        Inherits RenderObject
    End Class
    Public Class RenderText
        Inherits RenderObject
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Sub New(text As String, style As Style)
            Me.Text = text
            Me.Style.Parent = style : Me.Style.AmbientParent = style
        End Sub
        Public Property Text As String
    End Class
    Public Class ParagraphObject
        Private ReadOnly m_Style As New Style
        Public ReadOnly Property Style As Style
            Get
                Return m_Style
            End Get
        End Property
    End Class
    Public Class ParagraphText
        Inherits ParagraphObject
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Public Sub New(text As String, style As Style)
            Me.Text = text
            Me.Style.Parent = style : Me.Style.AmbientParent = style
        End Sub
        Public Property Text As String
    End Class
    Public Class ParagraphObjectCollection
        Friend ReadOnly Items As New List(Of ParagraphObject)
        Public Sub Add(po As ParagraphObject)
            Items.Add(po)
        End Sub
    End Class
    Public Class RenderParagraph
        Inherits RenderObject
        Private ReadOnly m_Content As New ParagraphObjectCollection
        Public Sub New()
        End Sub
        Public Sub New(style As Style)
            Me.Style.Parent = style : Me.Style.AmbientParent = style
        End Sub
        Public ReadOnly Property Content As ParagraphObjectCollection
            Get
                Return m_Content
            End Get
        End Property
        Public Property Text As String
            Get
                Dim sb As New System.Text.StringBuilder
                For Each po As ParagraphObject In m_Content.Items
                    If TypeOf po Is ParagraphText Then sb.Append(DirectCast(po, ParagraphText).Text)
                Next
                Return sb.ToString()
            End Get
            Set(v As String)
                m_Content.Items.Clear()
                m_Content.Add(New ParagraphText(v))
            End Set
        End Property
    End Class
    Public Class RenderImage
        Inherits RenderObject
        Public Sub New()
        End Sub
        Public Sub New(image As Image)
            Me.Image = image
        End Sub
        Public Property Image As Image
    End Class
    Public Class PolygonLine
        Public Property Points As UnitPoint()
        Public Property Closed As Boolean
    End Class
    Public Class RenderPolygon
        Inherits RenderObject
        Public ReadOnly Property Line As New PolygonLine
    End Class
    Public Class RenderRectangle
        Inherits RenderObject
    End Class
    Public Class RenderRichText
        Inherits RenderObject
        Public Sub New(rtf As String)
            Me.Rtf = rtf
        End Sub
        Friend ReadOnly Rtf As String
    End Class

    ' ---------------------------------------------------------------- tables (grow on access)
    Public Class TableCell
        Private ReadOnly m_Style As New Style
        Private m_Object As RenderObject
        Friend Sub New(row As TableRow)
            m_Style.Container = row.Style
        End Sub
        Public Property Text As String
        Public ReadOnly Property Style As Style
            Get
                Return m_Style
            End Get
        End Property
        Public ReadOnly Property CellStyle As Style
            Get
                Return m_Style
            End Get
        End Property
        Public Property RenderObject As RenderObject
            Get
                Return m_Object
            End Get
            Set(v As RenderObject)
                m_Object = v
                If v IsNot Nothing Then v.Style.Container = m_Style
            End Set
        End Property
        Public Property SpanCols As Integer = 1
        Public Property Tag As Object
    End Class
    Public Class TableCellCollection
        Private ReadOnly m_Table As RenderTable
        Friend Sub New(table As RenderTable)
            m_Table = table
        End Sub
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As TableCell
            Get
                Dim c As TableCol = m_Table.Cols(col)
                Dim r As TableRow = m_Table.Rows(row)
                If Not r.Cells.ContainsKey(col) Then r.Cells(col) = New TableCell(r)
                Return r.Cells(col)
            End Get
        End Property
    End Class
    Public Class TableCol
        Public ReadOnly Property Style As New Style
        Public Property Width As Unit
        Public Property SizingMode As TableSizingModeEnum
    End Class
    Public Class TableRow
        Friend ReadOnly Cells As New Dictionary(Of Integer, TableCell)
        Public ReadOnly Property Style As New Style
        Public Property SplitBehavior As SplitBehaviorEnum
    End Class
    Public Class TableColCollection
        Friend ReadOnly Items As New List(Of TableCol)
        Default Public ReadOnly Property Item(index As Integer) As TableCol
            Get
                While Items.Count <= index
                    Items.Add(New TableCol)
                End While
                Return Items(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class
    Public Class TableRowCollection
        Private ReadOnly m_Table As RenderTable
        Friend ReadOnly Items As New List(Of TableRow)
        Friend Sub New(table As RenderTable)
            m_Table = table
        End Sub
        Private Function NewRow() As TableRow
            Dim r As New TableRow
            r.Style.Container = m_Table.Style
            Return r
        End Function
        Default Public ReadOnly Property Item(index As Integer) As TableRow
            Get
                While Items.Count <= index
                    Items.Add(NewRow())
                End While
                Return Items(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Sub Insert(index As Integer, count As Integer)
            If index > 0 Then Dim r As TableRow = Item(index - 1)
            For i As Integer = 1 To count
                Items.Insert(index, NewRow())
            Next
        End Sub
    End Class
    Public Class TableVectorGroup
        Public ReadOnly Property Style As New Style
    End Class
    Public Class TableVectorGroupCollection
        Private ReadOnly m_Table As RenderTable
        Friend Sub New(table As RenderTable)
            m_Table = table
        End Sub
        ''' <summary>A group style for rows start..start+count-1: the rows take it as their container.</summary>
        Default Public ReadOnly Property Item(start As Integer, count As Integer) As TableVectorGroup
            Get
                Dim g As New TableVectorGroup
                g.Style.Container = m_Table.Style
                For i As Integer = start To start + count - 1
                    m_Table.Rows(i).Style.Container = g.Style
                Next
                Return g
            End Get
        End Property
    End Class
    Public Class RenderTable
        Inherits RenderObject
        Private ReadOnly m_Cells As TableCellCollection
        Private ReadOnly m_Rows As TableRowCollection
        Private ReadOnly m_Cols As New TableColCollection
        Public Sub New()
            m_Cells = New TableCellCollection(Me)
            m_Rows = New TableRowCollection(Me)
        End Sub
        Public Sub New(rows As Integer, cols As Integer)
            Me.New()
            If rows > 0 Then Dim r As TableRow = m_Rows(rows - 1)
            If cols > 0 Then Dim c As TableCol = m_Cols(cols - 1)
        End Sub
        Public ReadOnly Property Cells As TableCellCollection
            Get
                Return m_Cells
            End Get
        End Property
        Public ReadOnly Property Cols As TableColCollection
            Get
                Return m_Cols
            End Get
        End Property
        Public ReadOnly Property Rows As TableRowCollection
            Get
                Return m_Rows
            End Get
        End Property
        Public ReadOnly Property RowGroups As TableVectorGroupCollection
            Get
                Return New TableVectorGroupCollection(Me)
            End Get
        End Property
        Public Property RowSizingMode As TableSizingModeEnum
    End Class

    ' ---------------------------------------------------------------- TOC / index / outline
    Public Class RenderToc
        Inherits RenderObject
        Friend ReadOnly Items As New List(Of Tuple(Of String, RenderObject, Integer))
        Public Property LevelSpacing As Unit
        Public Sub AddItem(text As String, target As RenderObject, level As Integer)
            Items.Add(Tuple.Create(text, target, level))
        End Sub
    End Class
    Public Class StyleList
        Private ReadOnly m_Owner As Style
        Private ReadOnly m_Items As New List(Of Style)
        Friend Sub New(owner As Style)
            m_Owner = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Style
            Get
                While m_Items.Count <= index
                    m_Items.Add(New Style With {.Container = m_Owner})
                End While
                Return m_Items(index)
            End Get
        End Property
    End Class
    Public Class IndexEntryCollection
        Friend ReadOnly Items As New List(Of IndexEntry)
        Public Sub Add(e As IndexEntry)
            Items.Add(e)
        End Sub
    End Class
    Public Class RenderIndex
        Inherits RenderObject
        Private ReadOnly m_Heading As New Style
        Private ReadOnly m_Entry As StyleList
        Public Sub New()
            m_Heading.Container = Style
            m_Entry = New StyleList(Style)
        End Sub
        Public ReadOnly Property HeadingStyle As Style
            Get
                Return m_Heading
            End Get
        End Property
        Public ReadOnly Property EntryStyles As StyleList
            Get
                Return m_Entry
            End Get
        End Property
        Public Property RunIn As Boolean
        Public Property PageNumbersAtRight As Boolean
        Public Property FillChar As Char
        Public ReadOnly Property Entries As New IndexEntryCollection
    End Class
    Public Class IndexEntryOccurrenceCollection
        Friend ReadOnly Items As New List(Of IndexEntryOccurrence)
        Public Sub Add(o As IndexEntryOccurrence)
            Items.Add(o)
        End Sub
    End Class
    Public Class IndexEntry
        Public Sub New(text As String)
            Me.Text = text
        End Sub
        Friend ReadOnly Text As String
        Public ReadOnly Property Occurrences As New IndexEntryOccurrenceCollection
    End Class
    Public Class C1LinkTargetDocumentLocation
        Public Sub New(target As RenderObject)
            Me.Target = target
        End Sub
        Friend ReadOnly Target As RenderObject
    End Class
    Public Class IndexEntryOccurrence
        Public Sub New(target As C1LinkTargetDocumentLocation)
            Me.Target = target
        End Sub
        Friend ReadOnly Target As C1LinkTargetDocumentLocation
    End Class
    Public Class OutlineNodeCollection
        Friend ReadOnly Items As New List(Of OutlineNode)
        ''' <summary>Adds a node and returns its index.</summary>
        Public Function Add(text As String, location As RenderObject) As Integer
            Items.Add(New OutlineNode(text, location))
            Return Items.Count - 1
        End Function
        Default Public ReadOnly Property Item(index As Integer) As OutlineNode
            Get
                Return Items(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class
    Public Class OutlineNode
        Friend Sub New(text As String, location As RenderObject)
            Me.Text = text : Me.Location = location
        End Sub
        Public ReadOnly Property Text As String
        Public ReadOnly Property Location As RenderObject
        Public ReadOnly Property Children As New OutlineNodeCollection
    End Class

    ' ---------------------------------------------------------------- page layout
    Public Class C1PageSettings
        Public Property Color As Boolean = True
        Public Property Landscape As Boolean
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.Letter
        Public Property LeftMargin As Unit = New Unit(1, UnitTypeEnum.Inch)
        Public Property RightMargin As Unit = New Unit(1, UnitTypeEnum.Inch)
        Public Property TopMargin As Unit = New Unit(1, UnitTypeEnum.Inch)
        Public Property BottomMargin As Unit = New Unit(1, UnitTypeEnum.Inch)
        ''' <summary>Paper size in twips, portrait (a short table; other kinds are taken as Letter).</summary>
        Private Function Paper() As SizeF
            Dim mm As Single = CSng(1440 / 25.4)
            Select Case PaperKind
                Case Printing.PaperKind.A3 : Return New SizeF(297 * mm, 420 * mm)
                Case Printing.PaperKind.A4 : Return New SizeF(210 * mm, 297 * mm)
                Case Printing.PaperKind.A5 : Return New SizeF(148 * mm, 210 * mm)
                Case Printing.PaperKind.B5 : Return New SizeF(182 * mm, 257 * mm)
                Case Printing.PaperKind.Legal : Return New SizeF(12240, 20160)
                Case Printing.PaperKind.Executive : Return New SizeF(10440, 15120)
                Case Printing.PaperKind.Tabloid, Printing.PaperKind.Ledger : Return New SizeF(15840, 24480)
                Case Else : Return New SizeF(12240, 15840)
            End Select
        End Function
        Public ReadOnly Property Width As Unit
            Get
                Dim p As SizeF = Paper()
                Return New Unit(If(Landscape, p.Height, p.Width), UnitTypeEnum.Twips)
            End Get
        End Property
        Friend ReadOnly Property Height As Unit
            Get
                Dim p As SizeF = Paper()
                Return New Unit(If(Landscape, p.Width, p.Height), UnitTypeEnum.Twips)
            End Get
        End Property
    End Class

    ''' <summary>What a page looks like. Values left Nothing come from the document's PageLayout.</summary>
    Public Class PageLayout
        Public Property PageHeader As RenderObject
        Public Property PageFooter As RenderObject
        Public Property PageSettings As C1PageSettings
        Public Property Watermark As RenderObject
        Public Property Overlay As RenderObject
        Public Function Clone() As PageLayout
            Return DirectCast(MemberwiseClone(), PageLayout)
        End Function
    End Class
    Public Class PageLayouts
        Public ReadOnly Property [Default] As New PageLayout With {.PageSettings = New C1PageSettings}
        Public Property PrintFooterOnFirstPage As Boolean = True
        Public Property PrintHeaderOnFirstPage As Boolean = True
    End Class
    Public Class PageCollection
        Friend ReadOnly Items As New List(Of PreviewPage)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property MaxPageNo As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class
    Public Class DocumentInfo
        Public Property Author As String
        Public Property Creator As String
        Public Property Subject As String
        Public Property Title As String
    End Class

    Public Class LongOperationEventArgs
        Inherits EventArgs
        Friend Sub New(complete As Double)
            Me.Complete = complete
        End Sub
        ''' <summary>Fraction done, 0..1.</summary>
        Public ReadOnly Property Complete As Double
        Public Property Cancel As Boolean
    End Class
    Public Delegate Sub LongOperationEventHandler(sender As Object, e As LongOperationEventArgs)
End Namespace

' Only "Imports" of these exist (S1Printing.vb:3, frmPreview.vb:6).
Namespace C1.C1Report
    Public NotInheritable Class C1ReportNamespaceMarker
    End Class
End Namespace
Namespace C1.Win.C1Report
    Public NotInheritable Class C1WinReportNamespaceMarker
    End Class
End Namespace
