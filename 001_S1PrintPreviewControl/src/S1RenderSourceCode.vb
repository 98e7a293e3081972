' Lays out program source text as a print-preview table in which each row is one printed line.
' Each row has fixed columns for an optional line number, an outline marker and optional
' connecting lines, then a run of narrow indent columns, a merged text cell, and a last column for
' a wrap marker. Callers append styled fragments with AppendText, place numbers and markers with
' the Render methods, and end each line with NewLine, which stores the paragraph in its cell and
' prepares the next row. Layout fields such as column indices, indent width and text offset are
' set by PrepareTextTable and read by every later step. Flush hands the finished table to the
' canvas, and Generate flushes and then builds the document.
Imports System.ComponentModel
Imports C1.C1Preview

Public Class S1RenderSourceCode
    Implements IDisposable

#Region "Private Properties"

    'Add the following for alternating color
    Private _AlternateLineColor As Color
    ''' <summary>
    ''' Used as the alpha value passed to Color.FromArgb for even rows, so it must lie between 0 and
    ''' 255.
    ''' </summary>
    Private _AlternativeLineColorAlphaBlend As Integer
    Private _AvailablePageWidth As Double
    Private _Canvas As S1RenderCanvas
    ''' <summary>
    ''' Width of a measured sample string in the text style, reserved as slack in every fit test; it
    ''' is set only when PrepareConnectingLines measures a new font.
    ''' </summary>
    Private _charWidth As Double
    Private _ConnectingLinesColor As Color
    ''' <summary>
    ''' Style that the connecting-line shapes were last measured with; its font name and size are
    ''' compared to the text style to decide whether to measure again.
    ''' </summary>
    Private _ConnectingLinesStyle As C1.C1Preview.Style
    Private _ConnectingLinesThickness As Long
    Private _CurrentIndentLevel As Integer
    ''' <summary>
    ''' Shape drawn in the connecting-line column of the current row; AdvanceLineConnectionType
    ''' moves it on when a line wraps.
    ''' </summary>
    Private _CurrentLineConnectionType As BasPrintPreviewMain.LineConnectionType
    ''' <summary>
    ''' Row index of the current line in the current table; it is -1 until the first row exists and
    ''' is reset to 0 only when PreparetNextLine creates the table.
    ''' </summary>
    Private _currentLineNo As Integer
    Private _DrawConnectingLines As Boolean
    Private _IndentSize As Integer
    ''' <summary>
    ''' Width in twips of one indent column, measured from IndentSize "F" characters in the
    ''' line-number style.
    ''' </summary>
    Private _Indent As Double
    Private _IsClosedOutline As Boolean
    Private _LineContinuationMarkerImage As Image
    Private _LineNumber As Integer
    Private _LineNumberColumnWidth As Double
    Private _LineNumberDigits As Integer
    Private _LineNumberIncrement As Decimal
    Private _LineNumberStyle As C1.C1Preview.Style
    Private _OutlineMarkerImage As Image
    Private _OutputLineNumbers As Boolean
    Private _PageWidth As Double
    Private _PrintDoc As S1PrintDocument
    ''' <summary>
    ''' When set, indentation stays at level 0, no connecting lines are drawn and the outline column
    ''' is narrow.
    ''' </summary>
    Private _ProcessingMarkupLanguage As Boolean
    Private m_Divider As S1RenderDivider
    Private _ResetLineNumberOnNewSource As Boolean

    Private connectingLineIndex As Long = 0
    ''' <summary>
    ''' The four template polygons lineClose, lineContinuous, lineConnectingOpen and
    ''' lineConnectingOpenClosed are built by PrepareConnectingLines; cells receive clones, never
    ''' the templates themselves.
    ''' </summary>
    Private lineClose As RenderPolygon
    Private lineContinuous As RenderPolygon
    Private lineConnectingOpen As RenderPolygon
    Private lineConnectingOpenClosed As RenderPolygon
    ''' <summary>
    ''' Collects the fragments of the current line until NewLine places it in the text cell;
    ''' PreparetNextLine replaces it with a fresh paragraph.
    ''' </summary>
    Private m_CurrentTextParagraph As RenderParagraph
    Private m_CurrentTextTable As RenderTable
    ''' <summary>
    ''' Column count of the current table; the column at TableColCount - 1 holds the wrap marker.
    ''' </summary>
    Private TableColCount As Integer
    ''' <summary>
    ''' Last-column cell of the current row; it holds the continuation image and, in its Tag, the
    ''' connecting-line pattern string.
    ''' </summary>
    Private m_LineContinuationCell As TableCell
    Private m_renderLineNumberCell As TableCell
    Private m_renderTextCell As TableCell
    Private m_renderOutlineMarkerCell As TableCell
    Private m_TextStyle As C1.C1Preview.Style
    Private m_TextUnderlined As Boolean
    Private OutlineLineNumberColumnWidth As Integer
    Private ConnectingLineColumnWidth As Integer
    ''' <summary>
    ''' Total fixed width to the left of the indent columns (the line number, outline and connecting
    ''' columns plus 180 twips); GetIndentPosition starts from it.
    ''' </summary>
    Private renderTextWidth As Double
    Private m_LineNumberColIdx As Integer
    Private m_OutlineMarkerColIdx As Integer
    Private m_ConnectingLineColIdx As Integer
    ''' <summary>
    ''' First column after the fixed columns; a line's text cell starts at this index plus
    ''' CurrentIndentLevel.
    ''' </summary>
    Private m_ColIdxAfterLineNumber As Integer
    Private realIndent As Integer
    Private isDisposed As Boolean
#End Region

#Region " IDisposable Support "

    ''' <summary>
    ''' Only the first explicit disposal clears the divider reference; later calls find isDisposed
    ''' set and do nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.isDisposed Then
            If disposing Then
                Me.m_Divider = Nothing
            End If
        End If
        Me.isDisposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue 
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Public Constructors"

    ''' <summary>
    ''' The canvas receives each finished table, and the document supplies page settings, styles and
    ''' text measurement. Three child styles of the document style are created so that line numbers,
    ''' text and connecting lines can be styled separately while inheriting the document defaults.
    ''' Because the row counter starts at -1, NewPage inserts no break before the first line.
    ''' </summary>
    Public Sub New(ByVal Canvas As S1RenderCanvas, ByVal PrintDocument As S1PrintDocument)

        Me._Canvas = Canvas
        Me._PrintDoc = PrintDocument
        Me._ConnectingLinesStyle = Me._PrintDoc.Style.Children.Add
        Me._CurrentIndentLevel = 1
        Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.None
        Me._currentLineNo = -1
        Me._IndentSize = 1
        Me._LineNumber = 1
        Me._LineNumberDigits = 5
        Me._LineNumberIncrement = 1
        Me._LineNumberStyle = PrintDocument.Style.Children.Add
        Me._OutputLineNumbers = True

        m_Divider = New S1RenderDivider()
        _ResetLineNumberOnNewSource = False
        Me.m_TextStyle = Me._PrintDoc.Style.Children.Add

        Me.lineClose = Nothing
        Me.lineContinuous = Nothing
        Me.lineConnectingOpen = Nothing
        Me.lineConnectingOpenClosed = Nothing

        Me._PrintDoc.TagOpenParen = "["
        Me._PrintDoc.TagCloseParen = "]"

        ' Available width is the page width less both margins, all in twips. For example, 12240 -
        ' 1440 - 1440 gives 9360. PageWidth keeps the full page width.
        Dim w As Double = Me._PrintDoc.PageLayout.PageSettings.Width.ConvertUnit(UnitTypeEnum.Twip)
        w = w - Me._PrintDoc.PageLayout.PageSettings.LeftMargin.ConvertUnit(UnitTypeEnum.Twip)
        w = w - Me._PrintDoc.PageLayout.PageSettings.RightMargin.ConvertUnit(UnitTypeEnum.Twip)
        Me.AvailablePageWidth = w
        Me.PageWidth = Me._PrintDoc.PageLayout.PageSettings.Width.ConvertUnit(UnitTypeEnum.Twip)
    End Sub

#End Region

#Region "Public Properties"

    Public Property IndentSize() As Integer
        Get
            Return _IndentSize
        End Get
        Set(ByVal Value As Integer)
            ' Values above 5 are capped at 5, and there is no lower bound. The value sets how many
            ' "F" characters define one indent column, so it takes effect when the next table is
            ' prepared.
            If Value > 5 Then
                Value = 5
            End If
            _IndentSize = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the current row's line-number cell already holds a render object, meaning
    ''' RenderLineNumber ran for this line.
    ''' </summary>
    Public ReadOnly Property isLineNumberRendered() As Boolean
        Get
            If Me.m_renderLineNumberCell Is Nothing Then
                Return False
            Else
                If Not Me.m_renderLineNumberCell.RenderObject Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Get
    End Property

    Public Property TextStyle() As C1.C1Preview.Style

        Get
            Return Me.m_TextStyle
        End Get

        Set(ByVal value As C1.C1Preview.Style)
            Me.m_TextStyle = value
            ' Each assignment re-runs the connecting-line measurement. That measurement rebuilds
            ' the shapes only when the font name or size differs from the last measured style, and
            ' AppendText assigns this property on every call.
            Me.PrepareConnectingLines()
        End Set
    End Property

    Public Property AlternativeLineColor() As Color
        Get
            Return _AlternateLineColor
        End Get
        Set(ByVal Value As Color)
            Me._AlternateLineColor = Value
        End Set
    End Property

    Public Property AlternativeLineColorAlphaBlend() As Decimal
        Get
            Return _AlternativeLineColorAlphaBlend
        End Get

        Set(ByVal Value As Decimal)
            ' Convert.ToInt32 rounds halves to even, so 127.5 is stored as 128 and 126.5 as 126.
            Me._AlternativeLineColorAlphaBlend = Convert.ToInt32(Value)
        End Set
    End Property

    <Description("Returns page width after margins have been subtracted.")> _
    Public Property AvailablePageWidth() As Double
        Get
            Return _AvailablePageWidth
        End Get

        Set(ByVal Value As Double)
            Me._AvailablePageWidth = Value
        End Set
    End Property

    <Description("Returns or sets the color for connecting lines.")> _
    Public Property ConnectingLinesColor() As Color
        Get
            Return _ConnectingLinesColor
        End Get
        Set(ByVal Value As Color)
            Me._ConnectingLinesColor = Value
        End Set
    End Property

    <Description("Returns or sets the line thickness for connecting lines.")> _
    Public Property ConnectingLinesThickness() As Long
        Get
            Return _ConnectingLinesThickness
        End Get
        Set(ByVal Value As Long)
            Me._ConnectingLinesThickness = Value
        End Set
    End Property

    <Description("Get set current indent level")> _
    Public Property CurrentIndentLevel() As Integer
        Get
            Return _CurrentIndentLevel
        End Get
        Set(ByVal Value As Integer)
            ' Markup mode forces level 0 whatever is assigned. Otherwise negative levels clamp to
            ' 0. The level chooses the column where text starts and how many trunk columns
            ' RenderConnectingLines fills.
            If Me.ProcessingMarkupLanguage Then
                _CurrentIndentLevel = 0
            Else
                Me._CurrentIndentLevel = Value

                If Me._CurrentIndentLevel < 0 Then
                    Me._CurrentIndentLevel = 0
                End If
            End If
        End Set
    End Property

    <Description("Get set the type of connecting line for the current line")> _
    Public Property CurrentLineConnectionType() As BasPrintPreviewMain.LineConnectionType
        Get
            Return Me._CurrentLineConnectionType
        End Get

        Set(ByVal Value As BasPrintPreviewMain.LineConnectionType)
            Me._CurrentLineConnectionType = Value
        End Set
    End Property

    Public ReadOnly Property Divider() As S1RenderDivider
        Get
            Return Me.m_Divider
        End Get

    End Property

    <Description("Returns or sets is connecting lines are to be drawn.")> _
    Public Property DrawConnectingLines() As Boolean
        Get
            Return Me._DrawConnectingLines
        End Get
        Set(ByVal Value As Boolean)
            Me._DrawConnectingLines = Value
        End Set
    End Property

    <Description("Get/set indent size in twips")> _
    Private Property Indent() As Double
        Get
            Return Me._Indent
        End Get
        Set(ByVal Value As Double)
            Me._Indent = Value
        End Set
    End Property

    <Description("Returns or sets is the current line is a closed Outline.")> _
    Public Property isClosedOutline() As Boolean
        Get
            Return Me._IsClosedOutline
        End Get
        Set(ByVal Value As Boolean)
            Me._IsClosedOutline = Value
        End Set
    End Property

    <Description("Sets the image to be used for rendering the line continuation marker.")> _
    Public WriteOnly Property LineContinuationMarkerImage() As Image
        Set(ByVal Value As Image)
            ' RenderLineContinuationMarker renders this image in the last column of any row whose
            ' text overflows.
            Me._LineContinuationMarkerImage = Value
        End Set
    End Property

    Public Property LineNumber() As Integer
        Get
            Return Me._LineNumber
        End Get

        Set(ByVal Value As Integer)
            Me._LineNumber = Value
        End Set
    End Property

    Public Property LineNumberDigits() As Integer
        Get
            Return Me._LineNumberDigits
        End Get

        Set(ByVal Value As Integer)
            Me._LineNumberDigits = Value
        End Set
    End Property

    ''' <summary>
    ''' Divisor that RenderLineNumber tests each number against; only multiples of it are printed.
    ''' </summary>
    Public Property LineNumberIncrement() As Decimal

        Get
            Return Me._LineNumberIncrement
        End Get

        Set(ByVal Value As Decimal)
            Me._LineNumberIncrement = Value
        End Set
    End Property

    <Description("Returns or sets the text color used for line numbers"), Browsable(False)> _
    Public Property LineNumberStyle() As C1.C1Preview.Style

        Get
            Return Me._LineNumberStyle
        End Get

        Set(ByVal Value As C1.C1Preview.Style)
            Me._LineNumberStyle = Value
        End Set
    End Property

    <Description("Sets the image to be used for rendering the Outlines.")> _
    Public WriteOnly Property OutlineMarkerImage() As Image
        Set(ByVal Value As Image)
            ' Image that RenderOutlineMarker places in the outline column.
            Me._OutlineMarkerImage = Value
        End Set
    End Property

    Public Property OutputLineNumbers() As Boolean

        Get
            Return Me._OutputLineNumbers
        End Get

        Set(ByVal Value As Boolean)
            Me._OutputLineNumbers = Value
        End Set
    End Property

    <Description("Returns page width after margins have been subtracted.")> _
    Public Property PageWidth() As Double
        Get
            Return Me._PageWidth
        End Get
        Set(ByVal Value As Double)
            Me._PageWidth = Value
        End Set
    End Property

    <Description("Return and sets if the indenting is controlled using columns.")> _
    Public Property ProcessingMarkupLanguage() As Boolean
        Get
            Return Me._ProcessingMarkupLanguage
        End Get

        Set(ByVal Value As Boolean)
            Me._ProcessingMarkupLanguage = Value
        End Set
    End Property

    Public Property ResetLineNumber() As Boolean

        Get
            Return Me._ResetLineNumberOnNewSource
        End Get

        Set(ByVal Value As Boolean)
            Me._ResetLineNumberOnNewSource = Value
        End Set
    End Property

#End Region

#Region " Public Methods"

    <Description("Appends an empty string at the current editpoint.")> _
    Public Function AppendText() As RenderObject
        ' Appending an empty fragment still creates the table and the current line if none exist.
        Return AppendText("", Me.m_TextStyle)
    End Function

    <Description("Appends text to the current line.")> _
    Public Function AppendText(ByVal Value As String) As RenderObject
        Return AppendText(Value, Me.m_TextStyle)
    End Function

    <Description("Appends text to the current line.")> _
    Public Function AppendText(ByVal txtToRender As String, ByVal style As C1.C1Preview.Style) As RenderObject
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301530), "")

            Dim lineTextWidth As Double = 0
            Dim indentPosition As Double = 0
            Dim currentText As String
            Dim w As Integer
            Dim p As ParagraphText
            ' Assigning the style here triggers PrepareConnectingLines, so _charWidth and the
            ' shape templates follow the font of the text being appended.
            Me.TextStyle = style
            ' The first row and its paragraph must exist before the paragraph text is read below.
            If Me.m_CurrentTextTable Is Nothing Then
                Me.PreparetNextLine()
            End If
            If Me.lineConnectingOpen Is Nothing Then
                Me.PrepareConnectingLines()
            End If

            'Check to see if the text being appended
            'plus the rest of the line will fit.
            currentText = Me.m_CurrentTextParagraph.Text
            ' The existing paragraph text is measured together with the new fragment, because the
            ' line is judged as a whole, and one character width is kept free. For example, with
            ' an indent position of 1620, a line width of 7600, _charWidth 120 and 9360 available,
            ' 9340 fits, but one more 60-twip character overflows.
            indentPosition = Me.GetIndentPosition()
            lineTextWidth = Me.CalcText(currentText & txtToRender, style)
            If indentPosition + lineTextWidth + Me._charWidth * 1# > Me.AvailablePageWidth Then
                ' The overflowing row gets the wrap marker in its last column before the text
                ' moves on.
                Me.m_LineContinuationCell.RenderObject = Me.RenderLineContinuationMarker()
                w = txtToRender.Length
                ' Only long fragments are split: wider than a third of the remaining width and
                ' more than one character. With 9360 available and an indent position of 1620, the
                ' limit is 7740 / 3 = 2580, so a 3000-twip fragment is split while a 1500-twip
                ' fragment moves whole to the next line.
                If Me.CalcText(txtToRender, style) > (Me.AvailablePageWidth - indentPosition) / 3 And w > 1 Then
                    ' Tries prefixes from the full length downward, re-measuring each together
                    ' with the existing text, until the longest one that fits is found.
                    While w > 0
                        lineTextWidth = Me.CalcText(currentText & txtToRender.Substring(0, w), style)
                        If indentPosition + lineTextWidth + Me._charWidth < Me.AvailablePageWidth Then
                            p = New ParagraphText(txtToRender.Substring(0, w), style)
                            Me.m_CurrentTextParagraph.Content.Add(p)
                            Me.NewLine()
                            Me.AdvanceLineConnectionType()
                            ' The remainder is trimmed and appended recursively, so it may wrap
                            ' again. Each recursive call marks and advances its own row.
                            txtToRender = txtToRender.Substring(w).Trim()
                            Me.AppendText(txtToRender, style)

                            ' After recursion the current paragraph belongs to the last row
                            ' written.
                            Return Me.m_CurrentTextParagraph
                        End If

                        w -= 1
                    End While

                    ' When not even one character fits, the whole fragment moves to a new line,
                    ' prefixed with a line break.
                    If w = 0 Then
                        Me.NewLine()
                        Me.AdvanceLineConnectionType()
                        txtToRender = vbCrLf & txtToRender
                    End If
                Else
                    ' A short fragment is moved whole rather than split, so it is not broken
                    ' mid-token.
                    Me.NewLine()
                    Me.AdvanceLineConnectionType()
                    txtToRender = vbCrLf & txtToRender
                End If
            End If

            ' The fragment inherits from the given style through AmbientParent, and the back color
            ' is copied explicitly.
            p = New ParagraphText(txtToRender)
            p.Style.AmbientParent = style
            p.Style.BackColor = style.BackColor
            Me.m_CurrentTextParagraph.Content.Add(p)
        Catch ex As Exception
            ' Errors go to ShowError, and the method still returns the current paragraph.
            ShowError(ex, sMethodName)
        End Try

        'Return the paragraph obj to the object builder
        Return Me.m_CurrentTextParagraph
    End Function

    <Description("Returns the height a string in twips.")> _
    Public Function CalcHeight(ByVal Text As String, ByVal TextStyle As C1.C1Preview.Style) As Double

        Dim rt As C1.C1Preview.RenderText
        Dim bh As Double

        Dim sf As StringFormat = StringFormat.GenericTypographic
        rt = New C1.C1Preview.RenderText(Text, TextStyle)
        Me._PrintDoc.Body.Children.Add(rt)
        Dim s As C1.C1Preview.SizeD = rt.CalcSize(My.StringResolver.GetString(85301567), My.StringResolver.GetString(85301567))
        Me._PrintDoc.Body.Children.Remove(rt)
        bh = s.Height
        rt = Nothing
        Return bh
    End Function

    <Description("Returns the width of a string in twips.")> _
    Public Function CalcText(ByVal Text As String, ByVal TextStyle As C1.C1Preview.Style) As Double

        Dim rt As C1.C1Preview.RenderText
        Dim bw As Double

        Dim sf As StringFormat = StringFormat.GenericTypographic
        Try

            rt = New C1.C1Preview.RenderText(Text, TextStyle)
            Me._PrintDoc.Body.Children.Add(rt)
            Dim s As C1.C1Preview.SizeD = rt.CalcSize(My.StringResolver.GetString(85301567), My.StringResolver.GetString(85301567))
            Me._PrintDoc.Body.Children.Remove(rt)
            rt = Nothing
            bw = s.Width
        Catch ex As Exception
            MsgBox("Exception in calc" & Text & vbCrLf & ex.ToString())
        End Try
        Return bw
    End Function

    <Description("Get the last rendered paragraph object into the text part of the line.")> _
    Public Function LastRenderedObject() As RenderObject
        ' This is the paragraph of the current line, which PreparetNextLine replaces each time a
        ' row starts.
        Return Me.m_CurrentTextParagraph
    End Function

    ''' <summary>
    ''' Only sets the wrap flag. It measures the given text alone from the indent position, unlike
    ''' AppendText, which includes the text already on the line. PreparetNextLine clears the flag
    ''' for each new row.
    ''' </summary>
    Public Sub CheckForLineWrap(ByVal txtToRender As String)
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301531), "")
            Dim rWidth As Double = 0
            Dim tWidth As Double = 0
            If Me.m_CurrentTextTable Is Nothing Then
                Me.PreparetNextLine()
            End If

            'Check to see if the text being appended
            'plus the rest of the line will fit.
            tWidth = Me.GetIndentPosition()
            rWidth = Me.CalcText(txtToRender, Me.TextStyle)
            Me.m_TextUnderlined = (tWidth + rWidth + Me._charWidth * 1#) > Me.AvailablePageWidth

        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    Public Sub DrawDividerLine(ByVal color As Color, ByVal Thickness As Short)
        ' A thickness of zero or less becomes 1 twip. The rule is the top border of the current
        ' paragraph, and nothing is drawn before the first paragraph exists.
        If Thickness <= 0 Then
            Thickness = 1
        End If
        If Not Me.m_CurrentTextParagraph Is Nothing Then
            Me.m_CurrentTextParagraph.Style.Borders.Top = New LineDef(Thickness.ToString() & " twips", color)
        End If
    End Sub

    ''' <summary>
    ''' When line numbers are on, column 0 gets a 1.5-twip right border in the line-number text
    ''' color and centered text before the table goes to the canvas. Clearing the table makes the
    ''' next AppendText or RenderLineNumber start a new table at row 0, while NewLine instead
    ''' continues the row counter.
    ''' </summary>
    Public Sub Flush()
        Dim lineNumberCell As TableCell
        Dim tc As TableCol
        If Not Me.m_CurrentTextTable Is Nothing Then
            If Me._OutputLineNumbers = True Then
                lineNumberCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, 0)
                tc = Me.m_CurrentTextTable.Cols(0)
                tc.Style.Borders.Right = New LineDef(New Unit(1.5, UnitTypeEnum.Twip), Me._LineNumberStyle.TextColor)
                tc.Style.TextAlignHorz = AlignHorzEnum.Center
                tc = Nothing
                lineNumberCell = Nothing
            End If
            Me._Canvas.Children.Add(Me.m_CurrentTextTable)
            Me.m_CurrentTextTable = Nothing
        End If
    End Sub

    Public Sub Generate()
        ' Flushing first puts the table still being built into the generated document.
        Me.Flush()
        Me._PrintDoc.Generate()
    End Sub

    <Description("Merges row columns that contain the line text.")> _
    Public Sub MergeTextColumns()
        Dim sMethodName As String = ""
        BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301533), "")
        Try
            'Merge the rest of the columns in the line if necessary
            If (Me.TableColCount - 1 - (Me.CurrentIndentLevel + Me.m_ColIdxAfterLineNumber)) > 1 Then
                With Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ColIdxAfterLineNumber)
                    .SpanCols = (Me.TableColCount - 1 - (Me.CurrentIndentLevel + Me.m_ColIdxAfterLineNumber))
                End With
            End If
            Me.m_renderTextCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ColIdxAfterLineNumber)
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Flushes the current contents of the current line and prepares the next line.")> _
    Public Sub NewLine()
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301534), "")
            If Me.m_CurrentTextTable Is Nothing Then
                ' The table is created without resetting the row counter, so PreparetNextLine then
                ' advances to the next row index.
                Me.m_CurrentTextTable = Me.PrepareTextTable(False)
                Me.PreparetNextLine()
                Me.MergeTextColumns()
            Else
                'Merge the rest of the columns in the line if necessary
                Me.MergeTextColumns()
            End If

            Me.m_renderTextCell.RenderObject = Me.m_CurrentTextParagraph
            ' Gives the document the paragraph just placed for this line.
            Me._PrintDoc.roLineNumber = Me.m_renderTextCell.RenderObject

            If Not Me.ProcessingMarkupLanguage Then
                If Me.isClosedOutline Then
                    Me.RenderOutlineBox()
                End If
                Me.RenderConnectingLines()
            End If

            Me.PreparetNextLine()
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Flushes the current contents of the current line and prepares the next line.")> _
    Public Sub NewPage()
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301535), "")
            ' A break is added only once the row counter is above 0, which avoids a leading blank
            ' page. The break goes onto the canvas directly, so it follows any table already
            ' flushed and precedes the table still being built.
            If Me._currentLineNo > 0 Then
                Dim re As RenderEmpty = New RenderEmpty()
                re.BreakBefore = BreakEnum.Page
                Me._Canvas.Children.Add(re)
            End If
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Prepare next line.")> _
    Public Sub PreparetNextLine()
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301504), "")

            If Me.m_CurrentTextTable Is Nothing Then
                Me.m_CurrentTextTable = Me.PrepareTextTable(True)
            Else
                Me._currentLineNo = Me._currentLineNo + 1
            End If

            'Get the cells of the line for processing ahead
            Me.m_renderLineNumberCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, 0)
            Me.m_renderOutlineMarkerCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.m_OutlineMarkerColIdx)
            Me.m_LineContinuationCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.TableColCount - 1)
            Me.m_CurrentTextTable.Rows.Item(Me._currentLineNo).Style.TextAlignVert = AlignVertEnum.Top
            Me.m_CurrentTextParagraph = New RenderParagraph()

            'Check to see if we create a alternate colored line
            If Me.AlternativeLineColor = Color.Transparent Then
                Me.m_CurrentTextTable.Rows(Me._currentLineNo).Style.BackColor = Color.Transparent
            ElseIf Me._currentLineNo Mod 2 <> 0 Then
                Me.m_CurrentTextTable.Rows(Me._currentLineNo).Style.BackColor = Color.FromArgb(30, Color.White)
            Else
                Me.m_CurrentTextTable.Rows(Me._currentLineNo).Style.BackColor = Color.FromArgb(Convert.ToInt32(Me.AlternativeLineColorAlphaBlend), Me.AlternativeLineColor)
            End If

            ' Per-line flags are cleared so that wrap and outline state never carry over from the
            ' previous row.
            Me.m_TextUnderlined = False
            Me._IsClosedOutline = False
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Renders connecting lines for the current line.")> _
    Public Sub RenderConnectingLines()
        Dim sMethodName As String = ""
        Dim i As Integer
        Dim nextText As String
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301505), "")
            ' Builds a pattern string: "0", then one "1" per indent level, then a type-specific
            ' suffix. This gives "0111" for level 2 with Open, OpenClose or Continuous, and no
            ' suffix for None.
            nextText = "0"

            If Me.DrawConnectingLines = False Then
                Exit Sub
            End If

            For i = 0 To Me.CurrentIndentLevel - 1
                nextText &= "1"
            Next

            Select Case Me._CurrentLineConnectionType
                Case BasPrintPreviewMain.LineConnectionType.OpenClose
                    Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ConnectingLineColIdx).RenderObject = Me.RenderLineConnectionTypeLine(BasPrintPreviewMain.LineConnectionType.OpenClose)
                    nextText &= "1"
                Case BasPrintPreviewMain.LineConnectionType.Open
                    Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ConnectingLineColIdx).RenderObject = Me.RenderLineConnectionTypeLine(BasPrintPreviewMain.LineConnectionType.Open)
                    nextText &= "1"
                Case BasPrintPreviewMain.LineConnectionType.Continuous
                    Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ConnectingLineColIdx).RenderObject = Me.RenderLineConnectionTypeLine(BasPrintPreviewMain.LineConnectionType.Continuous)
                    nextText &= "1"
                Case BasPrintPreviewMain.LineConnectionType.Close
                    Me.m_CurrentTextTable.Cells(Me._currentLineNo, Me.CurrentIndentLevel + Me.m_ConnectingLineColIdx).RenderObject = Me.RenderLineConnectionTypeLine(BasPrintPreviewMain.LineConnectionType.Close)
                    nextText &= My.StringResolver.GetString(85301591)
                Case BasPrintPreviewMain.LineConnectionType.None
            End Select

            ' The connecting-line column and the level-1 columns after it get continuous trunks,
            ' and the connection-type shape goes in the column after them.
            For i = 0 To Me.CurrentIndentLevel - 1
                Me.m_CurrentTextTable.Cells(Me._currentLineNo, i + Me.m_ConnectingLineColIdx).RenderObject = Me.RenderLineConnectionTypeLine(BasPrintPreviewMain.LineConnectionType.Continuous)
            Next

            ' The pattern is padded with "0" to the column count and stored in the marker cell's
            ' Tag, one character per column.
            nextText = nextText.PadRight(Me.TableColCount, "0"c)
            Me.m_LineContinuationCell.Tag = nextText
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the text cell's content with the image, so MergeTextColumns must already have set
    ''' the text cell for this line. A missing or unreadable file makes Image.FromFile throw, which
    ''' goes to ShowError.
    ''' </summary>
    Public Sub RenderImageInTextArea(ByVal Filename As String)
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301508), "")
            Dim ra As RenderArea = New RenderArea
            Dim ri As RenderImage = New RenderImage()
            ri.Image = Image.FromFile(Filename)
            ri.Style.FlowAlignChildren = C1.C1Preview.FlowAlignEnum.Far
            ra.Children.Add(ri)
            Me.m_renderTextCell.RenderObject = ra
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Render line number.")> _
    Public Sub RenderLineNumber(ByVal NewLineNumber As Integer)
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301509), "")
            If Me.m_CurrentTextTable Is Nothing Then
                Me.PreparetNextLine()
            End If

            Me.LineNumber = NewLineNumber
            Me.m_renderLineNumberCell = Me.m_CurrentTextTable.Cells(Me._currentLineNo, 0)

            If Me.LineNumber Mod Me.LineNumberIncrement = 0 Then
                Me.m_renderLineNumberCell.RenderObject = New RenderText(Me.LineNumber.ToString("d"), Me._LineNumberStyle)
            Else
                Me.m_renderLineNumberCell.RenderObject = New RenderEmpty()
            End If
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Render Outline Box")> _
    Public Sub RenderOutlineBox()
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301511), "")
            Me.m_renderTextCell.CellStyle.Borders.All = New LineDef("1 twips", Color.Gainsboro)
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    <Description("Render Outline marker.")> _
    Public Sub RenderOutlineMarker()
        Dim sMethodName As String = ""
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301512), "")
            Dim ra As RenderArea = New RenderArea
            Dim ri As RenderImage = New RenderImage(Me._OutlineMarkerImage)
            With ri.Style
                .ImageAlign.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Left
                .ImageAlign.AlignVert = C1.C1Preview.ImageAlignVertEnum.Center
                .ImageAlign.BestFit = True
                .ImageAlign.KeepAspectRatio = True
            End With
            ra.Children.Add(ri)
            Me.m_renderOutlineMarkerCell.RenderObject = ra
            Me.isClosedOutline = True
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    Public Sub StartCurrentTextOnNewPage()
        ' Requires a current paragraph, which exists once PreparetNextLine has run.
        Me.m_CurrentTextParagraph.BreakBefore = BreakEnum.Page
    End Sub

#End Region

#Region " Private Methods"

    <Description("Create table to manage lines.")> _
    Private Function PrepareTextTable(Optional ByVal createcolumnHeader As Boolean = True) As RenderTable
        Dim sMethodName As String = ""
        Dim textTable As RenderTable = New RenderTable()
        Dim textColumnWidth As Integer
        Dim i As Integer
        Dim lastColumnWidth As Integer
        Dim indentColumns As Integer
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", "Public, PrepareTextTable", "")
            'Get number of columns to create.
            Me.m_LineNumberColIdx = -1
            Me.m_OutlineMarkerColIdx = -1
            Me.m_ConnectingLineColIdx = -1
            Me.m_ColIdxAfterLineNumber = -1
            Me.realIndent = -1
            Me.renderTextWidth = 0
            If Not Me._ProcessingMarkupLanguage Then
                Me.OutlineLineNumberColumnWidth = 180
                ' In normal mode the outline column is 180 twips and the connecting column is a
                ' measured string plus 30 twips of padding. Markup mode uses 30 twips and no
                ' connecting width.
                Me.ConnectingLineColumnWidth = CInt(Me.CalcText(My.StringResolver.GetString(85301520), Me._LineNumberStyle) + 30)
            Else
                Me.OutlineLineNumberColumnWidth = 30
                Me.ConnectingLineColumnWidth = 0
            End If

            'Check if we need to output line numbers?
            If Me._OutputLineNumbers Then
                Me.m_LineNumberColIdx = 0
                Me._LineNumberColumnWidth = Me.CalcText(My.StringResolver.GetString(85301521), Me._LineNumberStyle) + 30
                With textTable.Cols.Item(Me.m_LineNumberColIdx)
                    .Width = New Unit(Me._LineNumberColumnWidth, UnitTypeEnum.Twip)
                    .SizingMode = TableSizingModeEnum.Fixed
                End With
                Me.renderTextWidth += Me._LineNumberColumnWidth
            End If

            ' The outline column always follows the line-number column, or sits at 0 when line
            ' numbers are off, since m_LineNumberColIdx stays -1.
            Me.m_OutlineMarkerColIdx = Me.m_LineNumberColIdx + 1
            With textTable.Cols.Item(Me.m_OutlineMarkerColIdx)
                .Width = New Unit(Me.OutlineLineNumberColumnWidth, UnitTypeEnum.Twip)
                .SizingMode = TableSizingModeEnum.Fixed
            End With
            Me.renderTextWidth += Me.OutlineLineNumberColumnWidth
            Me.m_ColIdxAfterLineNumber = Me.m_OutlineMarkerColIdx + 1

            If Not Me.ProcessingMarkupLanguage AndAlso Me._DrawConnectingLines Then
                Me.m_ConnectingLineColIdx = Me.m_OutlineMarkerColIdx + 1
                Me.m_ColIdxAfterLineNumber = Me.m_ConnectingLineColIdx + 1
                With textTable.Cols.Item(Me.m_ConnectingLineColIdx)
                    .Width = New Unit(Me.ConnectingLineColumnWidth, UnitTypeEnum.Twip)
                    .SizingMode = TableSizingModeEnum.Fixed
                End With
                Me.renderTextWidth += Me.ConnectingLineColumnWidth
            End If

            ' Extra 180 twips are counted in the fixed width, and another 180 are reserved for the
            ' marker column. For example, 9360 available with fixed columns of 600 + 180 + 300 +
            ' 180 = 1260 leaves 9360 - 1260 - 180 = 7920 for text.
            Me.renderTextWidth += 180
            textColumnWidth = CInt(Me.AvailablePageWidth - Me.renderTextWidth - 180)
            Me.Indent = Me.CalcText("".PadLeft(Me._IndentSize, "F"c), Me._LineNumberStyle)
            If Not Me.ProcessingMarkupLanguage Then
                ' Integer division gives the indent column count. With an Indent of 130, 7920 \
                ' 130 = 60 columns and lastColumnWidth = 7920 - 7800 = 120. Markup mode always
                ' uses 2.
                indentColumns = CInt(textColumnWidth \ CLng(Me.Indent))
            Else
                indentColumns = 2
            End If
            lastColumnWidth = CInt(textColumnWidth - Me.Indent * indentColumns)
            Me.isClosedOutline = False
            If createcolumnHeader Then
                Me._currentLineNo = 0
            End If

            With textTable
                .Style.Spacing.Top = 0
                .Style.Spacing.Bottom = 0
                .Style.Padding.Top = 0
                .Style.Padding.Bottom = 0
                .Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Top
                .RowSizingMode = C1.C1Preview.TableSizingModeEnum.Auto
                ' Indent-width columns run from the first free column through index indentColumns.
                ' After the loop, i is one past that, and that column becomes the last text
                ' column.
                For i = Me.m_ColIdxAfterLineNumber To indentColumns
                    .Cols(i).Width = New Unit(Me.Indent, UnitTypeEnum.Twip)
                    .Cols(i).SizingMode = TableSizingModeEnum.Fixed
                Next
                .Cols(i).Width = New Unit(lastColumnWidth, UnitTypeEnum.Twip)
                .Cols(i).SizingMode = TableSizingModeEnum.Fixed
                ' The final 180-twip column is the wrap-marker column found at TableColCount - 1.
                .Cols(i + 1).Width = New Unit(180, UnitTypeEnum.Twip)
                .Cols(i + 1).SizingMode = TableSizingModeEnum.Fixed
            End With
            Me.TableColCount = textTable.Cols.Count
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
        Return textTable
    End Function

    Private Function GetIndentPosition() As Double
        ' Left edge of a line's text in twips. For example, a fixed width of 1260, level 2 and an
        ' Indent of 130 give 1260 + 3 × 130 = 1650.
        Return Me.renderTextWidth + (Me.CurrentIndentLevel + 1) * Me.Indent
    End Function

    ''' <summary>
    ''' Applies the configured thickness, taken in millimetres, and color to the chosen template,
    ''' then returns a clone, so each cell gets its own polygon.
    ''' </summary>
    Private Function RenderLineConnectionTypeLine(ByVal LineType As BasPrintPreviewMain.LineConnectionType) As RenderPolygon
        Dim l As RenderPolygon

        Dim sMethodName As String = ""
        BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", "Private,RenderLineConnectionTypeLine", "")
        l = Nothing
        Try
            Select Case LineType
                Case BasPrintPreviewMain.LineConnectionType.Close
                    l = Me.lineClose
                Case BasPrintPreviewMain.LineConnectionType.Continuous
                    l = Me.lineContinuous
                Case BasPrintPreviewMain.LineConnectionType.OpenClose
                    l = Me.lineConnectingOpenClosed
                Case BasPrintPreviewMain.LineConnectionType.Open
                    l = Me.lineConnectingOpen
            End Select
            With l.Style
                .ShapeLine = New C1.C1Preview.LineDef(New Unit(Me.ConnectingLinesThickness, UnitTypeEnum.Mm), Me._ConnectingLinesColor)
            End With
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try

        Return CType(l.Clone(), RenderPolygon)
    End Function

    ''' <summary>
    ''' The marker image is centered at the top of its cell and scaled to fit while keeping its
    ''' proportions.
    ''' </summary>
    Private Function RenderLineContinuationMarker() As RenderObject
        Dim sMethodName As String = ""
        Dim r As RenderImage = New RenderImage(Me._LineContinuationMarkerImage)
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", "Private,RenderLineContinuationMarker", "")
            r.Style.ImageAlign.AlignHorz = C1.C1Preview.ImageAlignHorzEnum.Center
            r.Style.ImageAlign.AlignVert = C1.C1Preview.ImageAlignVertEnum.Top
            r.Style.ImageAlign.BestFit = True
            r.Style.ImageAlign.KeepAspectRatio = True
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try

        Return r
    End Function

    ''' <summary>
    ''' Measures one rendered text line in a scratch document and builds the four connecting-line
    ''' shapes to match its height. Nothing happens in markup mode or when the font name and size
    ''' equal those last measured.
    ''' </summary>
    Private Sub PrepareConnectingLines()
        Dim sMethodName As String = ""
        Dim doc As S1PrintDocument
        Dim lineHeight As Double
        Dim fragment As RenderRectangleFragment
        Dim rect As RenderRectangle
        Dim table As RenderTable
        Dim lineWidth As Double
        Dim offset As Double
        Try
            BasPrintPreviewMain.TraceLog.Write("S1RenderSourceCode", My.StringResolver.GetString(85301524), "")
            If Me._ConnectingLinesStyle.Font.Name <> Me.m_TextStyle.Font.Name Or Me._ConnectingLinesStyle.Font.Size <> Me.m_TextStyle.Font.Size Then
                If Not Me.ProcessingMarkupLanguage Then
                    doc = New S1PrintDocument()
                    ' PrepareTextTable reassigns the shared layout fields and clears
                    ' isClosedOutline. Calling it mid-line, as AppendText can, therefore resets
                    ' the outline flag of the current row.
                    table = Me.PrepareTextTable(False)
                    lineWidth = 0
                    lineHeight = 0
                    offset = 0
                    rect = New RenderRectangle()
                    rect.X = 0
                    rect.Y = 0
                    rect.Width = My.StringResolver.GetString(85301525)
                    rect.Height = My.StringResolver.GetString(85301526)
                    rect.Style.ShapeLine = New LineDef("1 twips", Color.Red)
                    ' A rectangle in column 2 and sample text in column 3 share one row, so the
                    ' rectangle takes that row's rendered height.
                    table.Cells(0, 2).RenderObject = rect
                    table.Cells(0, 3).RenderObject = New RenderText(My.StringResolver.GetString(85301528), Me.m_TextStyle)
                    ' The measured style is recorded, so later calls with the same font name and
                    ' size skip this work.
                    Me._ConnectingLinesStyle = Me.m_TextStyle
                    doc.StartDoc()
                    doc.RenderBlock(table)
                    doc.EndDoc()

                    'Measure the rendered line to size the connecting lines
                    fragment = CType(rect.Fragments(0), RenderRectangleFragment)
                    lineHeight = fragment.Bounds.Height
                    lineWidth = fragment.Bounds.Width
                    ' The offset is 20% of the line height. For example, a height of 240 and a
                    ' width of 300 give an offset of 48, placing the vertical trunk at x = 300 -
                    ' 96 = 204.
                    offset = lineHeight * 0.2
                    Me._charWidth = Me.CalcText(My.StringResolver.GetString(85301529), Me.m_TextStyle)

                    ' The Open shape runs from the right edge at mid-height, slants down to the
                    ' trunk at 70% height, then drops to the bottom. With the numbers above, the
                    ' points are (300,120), (252,120), (204,168), (204,240).
                    Me.lineConnectingOpen = New RenderPolygon()
                    Me.lineConnectingOpen.Line.Points = New UnitPoint() { _
                        New UnitPoint(New Unit(lineWidth, doc.ResolvedUnit), New Unit(lineHeight * 0.5, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset, doc.ResolvedUnit), New Unit(lineHeight * 0.5, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight * 0.7, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight, doc.ResolvedUnit))}
                    Me.lineConnectingOpen.Style.BackColor = Color.Transparent
                    ' The red 1-twip line on each template is replaced on every use by
                    ' RenderLineConnectionTypeLine with the configured thickness and color.
                    Me.lineConnectingOpen.Style.ShapeLine = New LineDef("1 twips", Color.Red)
                    Me.lineConnectingOpen.Line.Closed = False

                    ' The Continuous shape is a vertical trunk spanning the full row height.
                    Me.lineContinuous = New RenderPolygon()
                    Me.lineContinuous.Line.Points = New UnitPoint() { _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(0, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight, doc.ResolvedUnit))}
                    Me.lineContinuous.Style.BackColor = Color.Transparent
                    Me.lineContinuous.Style.ShapeLine = New LineDef("1 twips", Color.Red)
                    Me.lineContinuous.Line.Closed = False

                    ' The OpenClose shape follows the trunk down, bulges right to x = width -
                    ' offset at mid-height, and returns to the trunk before reaching the bottom.
                    Me.lineConnectingOpenClosed = New RenderPolygon()
                    Me.lineConnectingOpenClosed.Line.Points = New UnitPoint() { _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(0, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight * 0.3, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset, doc.ResolvedUnit), New Unit(lineHeight * 0.5, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight * 0.7, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight, doc.ResolvedUnit))}
                    Me.lineConnectingOpenClosed.Style.BackColor = Color.Transparent
                    Me.lineConnectingOpenClosed.Style.ShapeLine = New LineDef("1 twips", Color.Red)
                    Me.lineConnectingOpenClosed.Line.Closed = False

                    ' The Close shape runs down from the top, bends right at 30% height, and ends
                    ' at the right edge at mid-height, so no trunk continues below it.
                    Me.lineClose = New RenderPolygon()
                    Me.lineClose.Line.Points = New UnitPoint() { _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(0, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset * 2, doc.ResolvedUnit), New Unit(lineHeight * 0.3, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth - offset, doc.ResolvedUnit), New Unit(lineHeight * 0.5, doc.ResolvedUnit)), _
                        New UnitPoint(New Unit(lineWidth, doc.ResolvedUnit), New Unit(lineHeight * 0.5, doc.ResolvedUnit))}
                    Me.lineClose.Style.BackColor = Color.Transparent
                    Me.lineClose.Style.ShapeLine = New LineDef("1 twips", Color.Red)
                    Me.lineClose.Line.Closed = False

                    doc.Dispose()
                    doc = Nothing
                End If
            End If
        Catch ex As Exception
            ShowError(ex, sMethodName)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the connection type for the next row of a wrapped line. Open and OpenClose become
    ''' Continuous so the block's trunk keeps going, Close becomes None, and Continuous and None
    ''' stay as they are.
    ''' </summary>
    Private Sub AdvanceLineConnectionType()
        Select Case Me._CurrentLineConnectionType
            Case BasPrintPreviewMain.LineConnectionType.None
                Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.None
            Case BasPrintPreviewMain.LineConnectionType.Open
                Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.Continuous
            Case BasPrintPreviewMain.LineConnectionType.Close
                Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.None
            Case BasPrintPreviewMain.LineConnectionType.OpenClose
                Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.Continuous
            Case BasPrintPreviewMain.LineConnectionType.Continuous
                Me._CurrentLineConnectionType = BasPrintPreviewMain.LineConnectionType.Continuous
        End Select
    End Sub

#End Region

End Class
