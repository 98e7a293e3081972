' Builds printable content on the C1Preview document model. S1RenderCanvas is a RenderArea tied to
' one S1PrintDocument. It appends text objects to itself, measures strings, adds horizontal rules
' to the document body and installs page header and footer layout changes. To measure a string, it
' briefly attaches a RenderText to the document body, asks for its size and detaches it, so a
' document must be supplied before measuring. S1RenderDivider only stores a divider kind, line
' color and thickness.
Imports C1.C1Preview
Imports System.Drawing.Printing
Imports C1.Win.C1Report

Public Class S1RenderCanvas
    Inherits RenderArea
    Implements IDisposable

    Private mvarStyle As Style
    ''' <summary>
    ''' The document this canvas measures against, adds rules to and takes its page layout from; set
    ''' in the constructor and replaceable through PrintDocument.
    ''' </summary>
    Private mvarPrintDocument As S1PrintDocument
    Private mParagraph As RenderParagraph
    Private disposedValue As Boolean

    Public Sub New(ByVal objPrintDocument As S1PrintDocument)
        mvarPrintDocument = objPrintDocument
        ' CurrentStyle starts as a new child of the document's root style, so it inherits that
        ' style until replaced; TextHeight and TextWidth measure with it.
        mvarStyle = mvarPrintDocument.Style.Children.Add()
    End Sub

    <System.ComponentModel.Description("Returns the height a string in twips.")> _
    Public Function CalcHeight(ByVal Text As String, ByVal TextStyle As Style) As Double
        Dim oFormat As StringFormat = StringFormat.GenericTypographic
        Dim txtRender As New RenderText(Text, TextStyle)
        Dim sz As SizeD

        ' The text is added to the body before CalcSize and removed right after, so it is measured
        ' inside the document and the body is unchanged on return.
        mvarPrintDocument.Body.Children.Add(txtRender)

        ' Both size arguments come from the same resolved string, and the reported height is
        ' returned unconverted.
        sz = txtRender.CalcSize(My.StringResolver.GetString(85301567), My.StringResolver.GetString(85301567))

        mvarPrintDocument.Body.Children.Remove(txtRender)

        Return sz.Height
    End Function

    <System.ComponentModel.Description("Returns the width of a string in twips.")> _
    Public Function CalcText(ByVal Text As String, ByVal TextStyle As Style) As Double
        Dim oFormat As StringFormat = StringFormat.GenericTypographic

        Try
            Dim txtRender As New RenderText(Text, TextStyle)
            Dim sz As SizeD
            mvarPrintDocument.Body.Children.Add(txtRender)
            ' Same attach, measure, detach sequence as CalcHeight, but inside a Try so a failure
            ' reports the text instead of throwing.
            sz = txtRender.CalcSize(My.StringResolver.GetString(85301567), My.StringResolver.GetString(85301567))
            mvarPrintDocument.Body.Children.Remove(txtRender)
            txtRender = Nothing

            ' Assigning the function name sets the result; on an exception a message box shows the
            ' text and error, and the function returns the Double default of 0.
            CalcText = sz.Width()
        Catch ex As Exception
            MsgBox(My.StringResolver.GetString(85301536) & Text & My.StringResolver.GetString(85301622) & ex.ToString)
        End Try
    End Function

    Public Function CreatePageFooter(ByVal FooterText As String, ByVal style As Style) As RenderTable
        Dim fld As RenderTable
        Dim s() As String
        fld = New RenderTable(1, 3)
        ' Chr(124) is the pipe, so "A|B|C" yields three parts for left, center and right cells;
        ' "A|B" gives two parts and an empty string one, and either returns the bare 1x3 table
        ' with no text, style or border.
        s = FooterText.Split(Chr(124))


        Select Case s.Length
            Case 3
            Case Else : Return fld
        End Select
        fld.Cells(0, 0).Text = s(0)
        fld.Cells(0, 1).Text = s(1)
        fld.Cells(0, 2).Text = s(2)
        fld.Cells(0, 0).Style.TextAlignHorz = AlignHorzEnum.Left
        fld.Cells(0, 1).Style.TextAlignHorz = AlignHorzEnum.Center
        fld.Cells(0, 2).Style.TextAlignHorz = AlignHorzEnum.Right
        ' Both Parent and AmbientParent point at the caller's style, so the table takes its font
        ' and other settings from it.
        fld.Style.Parent = style
        fld.Style.AmbientParent = style
        ' The top rule and spacing are added only when the trimmed footer text differs from a
        ' resolved comparison string.
        If FooterText.Trim <> My.StringResolver.GetString(85301537) Then
            fld.Style.Borders.Top = New LineDef(My.StringResolver.GetString(85301538), Color.DarkGray)
            fld.Style.Spacing.Top = My.StringResolver.GetString(85301539)
        End If

        Return fld
    End Function
    Public Function CreatePageHeader(ByVal HeaderText As String, ByVal style As Style) As RenderTable
        Dim fld As RenderTable
        Dim s() As String
        fld = New RenderTable(1, 3)
        fld = New RenderTable(1, 2)
        s = HeaderText.Split(Chr(124))

        ' Same three-part rule as the footer; with any other part count the table returns
        ' unstyled.
        Select Case s.Length
            Case 3
            Case Else : Return fld
        End Select
        fld.Cells(0, 0).Text = s(0)
        fld.Cells(0, 1).Text = s(1)
        fld.Cells(0, 2).Text = s(2)
        fld.Cells(0, 0).Style.TextAlignHorz = AlignHorzEnum.Left
        fld.Cells(0, 1).Style.TextAlignHorz = AlignHorzEnum.Center
        fld.Cells(0, 2).Style.TextAlignHorz = AlignHorzEnum.Right
        fld.Style.Parent = style
        fld.Style.AmbientParent = style
        ' Unlike the footer, the header's bottom rule and spacing are added whenever the text has
        ' three parts.
        fld.Style.Borders.Bottom = New LineDef(My.StringResolver.GetString(85301538), Color.DarkGray)
        fld.Style.Spacing.Bottom = My.StringResolver.GetString(85301539)

        Return fld
    End Function
    <System.ComponentModel.Description("Renders text at the end of current line.")> _
    Public Function Paragraph(ByVal value As String, ByVal style As Style, ByVal paddingLeft As Unit) As RenderObject
        Dim ro As RenderText

        ' Here the style goes to the RenderText constructor; the padding is then set on the
        ' object's own style.
        ro = New RenderText(value, style)
        With ro
            .Style.Padding.Left = paddingLeft
        End With
        Me.Children.Add(ro)

        Return ro
    End Function
    <System.ComponentModel.Description("Renders text at the end of current line.")> _
    Public Function Paragraph(ByVal value As String, ByVal paddingLeft As Unit) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        With ro
            .Text = value
            .Style.Padding.Left = paddingLeft
        End With
        Me.Children.Add(ro)

        Return ro
    End Function
    <System.ComponentModel.Description("Renders text at the end of current line.")> _
    Public Function Paragraph(ByVal value As String) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        ro.Text = value
        Me.Children.Add(ro)

        Return ro
    End Function
    Public Function Paragraph(ByVal value As String, ByVal PaddingLeft As Unit, ByVal PaddingTop As Unit, ByVal PaddingBottom As Unit) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        With ro
            .Text = value
            .Style.Padding.Left = PaddingLeft
            .Style.Padding.Top = PaddingTop
            .Style.Padding.Bottom = PaddingBottom
        End With
        Me.Children.Add(ro)

        Return ro
    End Function
    Public Function Paragraph(ByVal value As String, ByVal style As Style, ByVal PaddingLeft As Unit, ByVal PaddingTop As Unit, ByVal PaddingBottom As Unit) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        With ro
            .Text = value
            ' Linking the style as both Parent and AmbientParent lets the padding below be set
            ' locally without affecting the shared style.
            .Style.Parent = style
            .Style.AmbientParent = style
            .Style.Padding.Left = PaddingLeft
            .Style.Padding.Top = PaddingTop
            .Style.Padding.Bottom = PaddingBottom
        End With

        Me.Children.Add(ro)

        Return ro
    End Function
    Public Function Paragraph(ByVal text As String, ByVal style As Style) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        With ro
            .Text = text
            .Style.Parent = style
            .Style.AmbientParent = style
        End With
        Me.Children.Add(ro)

        Return ro
    End Function
    Public Function Paragraph(ByVal text As String, ByVal style As Style, ByVal paddingTop As Unit, ByVal paddingBottom As Unit) As RenderObject
        Dim ro As RenderText

        ro = New RenderText
        With ro
            .Text = text
            .Style.Parent = style
            .Style.AmbientParent = style
            .Style.Padding.Top = paddingTop
            .Style.Padding.Bottom = paddingBottom
        End With
        Me.Children.Add(ro)

        Return ro
    End Function
    ''' <summary>
    ''' Builds a layout change that takes effect where this canvas begins, carrying the given
    ''' header, footer, column count and orientation.
    ''' </summary>
    Public Sub SetPageHeaderFooter(ByVal HeaderText As String, ByVal FooterText As String, ByVal style As Style, ByVal Columns As Integer, ByVal ForceLandscape As Boolean, ByVal StartNewPage As Boolean)
        Dim lay As C1.C1Preview.PageLayout
        Dim cl As Object
        Dim col As Integer

        ' The layout is cloned so the changes below apply to this layout change rather than to the
        ' document's own PageLayout.
        lay = mvarPrintDocument.PageLayout.Clone()
        If StartNewPage Then
            ' A property named by a resolved string is set to True on the new-page change
            ' late-bound through CallByName; the no-break branch sets nothing.
            cl = New LayoutChangeNewPage(lay)
            CallByName(cl, My.StringResolver.GetString(85301540), CallType.Let, True)
        Else
            cl = New LayoutChangeNoBreak(lay)
        End If
        With lay
            .PageHeader = CreatePageHeader(HeaderText, style)
            .PageFooter = CreatePageFooter(FooterText, style)
            ' The document's roLineNumber is pointed at the header table just built.
            mvarPrintDocument.roLineNumber = .PageHeader
        End With

        ' A late-bound method is invoked once per column, so Columns = 3 calls it three times and
        ' zero or less calls it never.
        For col = 1 To Columns
            CallByName(CallByName(CallByName(cl, My.StringResolver.GetString(85301541), CallType.Get), My.StringResolver.GetString(85301542), CallType.Get), My.StringResolver.GetString(85301543), CallType.Method)
        Next
        If ForceLandscape Then
            ' Same late-bound property chain as the column loop, ending in a property set to True.
            CallByName(CallByName(CallByName(cl, My.StringResolver.GetString(85301541), CallType.Get), My.StringResolver.GetString(85301544), CallType.Get), My.StringResolver.GetString(85301545), CallType.Let, True)
        End If

        ' Assigning LayoutChangeBefore makes the layout apply when rendering reaches this canvas.
        MyBase.LayoutChangeBefore = cl
    End Sub


    Public Property CurrentStyle() As Style
        Get
            Return mvarStyle
        End Get
        Set(ByVal Value As Style)
            mvarStyle = Value
        End Set
    End Property
    Public Property PrintDocument() As S1PrintDocument
        Get
            Return mvarPrintDocument
        End Get
        Set(ByVal Value As S1PrintDocument)
            mvarPrintDocument = Value
        End Set
    End Property

    <System.ComponentModel.Description("Returns the height of a string, in twips.")> _
    Default Public ReadOnly Property TextHeight(ByVal Text As String) As Double
        Get
            TextHeight = CalcHeight(Text, mvarStyle)
        End Get
    End Property
    <System.ComponentModel.Description("Returns the height a string in twips.")> _
    Public ReadOnly Property TextWidth(ByVal Text As String) As Double
        Get
            TextWidth = CalcText(Text, mvarStyle)
        End Get
    End Property

    Public Sub RenderLine(ByVal color As Color, ByVal Thickness As Unit, ByVal PaddingTop As Unit, ByVal PaddingBottom As Unit)
        ' The rule is an empty table whose only visible part is its bottom border, with spacing
        ' above and below.
        Dim rdTable As New RenderTable
        With rdTable
            .Style.Spacing.Top = PaddingTop
            .Style.Spacing.Bottom = PaddingBottom
            ' The thickness Unit is turned into a string and back to build the border's Unit.
            .Style.Borders.Bottom = New LineDef(New Unit(CStr(Thickness)), color)
        End With
        ' Added to the document body, not to this canvas's Children, so it follows whatever the
        ' body already holds.
        Me.PrintDocument.Body.Children.Add(rdTable)
    End Sub
    '-------------------------------------------------------------------------------
    Public Sub StartParagraph(ByVal Style As Style)
        ' Only stores the new RenderParagraph in the field; nothing in this class adds it to the
        ' canvas.
        mParagraph = New RenderParagraph(Style)
    End Sub
    '-------------------------------------------------------------------------------
#Region " IDisposable Support "
    ' このコードは RenderCanvas クラスに正しく実装されたディスポーザブル パターンを提供するために Visual Basic によって追加されます。

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Sets the flag so later calls see the object as disposed; no resources are released in
        ' either branch.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Holds divider settings only; nothing in this class draws or applies them.
''' </summary>
Public Class S1RenderDivider
    Implements IDisposable

    ''' <summary>
    ''' MIN (0) and MAX (4) sit at either end, with the three real kinds numbered 1 to 3 between
    ''' them.
    ''' </summary>
    Enum DIVIDER_Kind
        MIN
        DIVIDER_NONE
        DIVIDER_LINE
        DIVIDER_NEW_PAGE
        MAX
    End Enum

    Private mvarKind As DIVIDER_Kind
    Private mvarColor As System.Drawing.Color
    ''' <summary>
    ''' Stored as a plain Single, with no unit attached or converted here.
    ''' </summary>
    Private mvarThickness As Single
    Private disposedValue As Boolean

    Public Property Kind() As DIVIDER_Kind
        Get
            Return mvarKind
        End Get
        Set(ByVal Value As DIVIDER_Kind)
            mvarKind = Value
        End Set
    End Property
    Public Property LineColor() As System.Drawing.Color
        Get
            LineColor = mvarColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mvarColor = Value
        End Set
    End Property
    Public Property LineThickness() As Single
        Get
            LineThickness = mvarThickness
        End Get
        Set(ByVal Value As Single)
            mvarThickness = Value
        End Set
    End Property
#Region " IDisposable Support "

    ''' <summary>
    ''' Same pattern as the canvas: only the flag changes, so repeated calls have no further effect.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
