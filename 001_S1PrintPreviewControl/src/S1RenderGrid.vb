Option Explicit On
Option Strict On
Public Class S1RenderGrid
    Inherits C1.C1Preview.RenderTable
    Private _headerStyle As C1.C1Preview.Style
    Private m_TextStyle As C1.C1Preview.Style
    Private m_columnSeparator As Char
    Private m_currentColumnIndex As Integer
    Private m_currentRowIndex As Integer

    Private m_objOutputCanvas As S1RenderCanvas
    Private m_rowSeparator As Char

    ''' <summary>
    ''' Writes at the current cell without advancing the column, so repeated calls replace the same
    ''' cell.
    ''' </summary>
    Public Function CellText(ByVal Text As String) As C1.C1Preview.RenderObject
        Dim o As New C1.C1Preview.RenderText(Text)

        Me.Cells(Me.m_currentRowIndex, Me.m_currentColumnIndex).RenderObject = o
        Return o
    End Function
    ''' <summary>
    ''' Targets the given column on the current row and does not change CurrentColumnIndex.
    ''' </summary>
    Public Function CellText(ByVal col As Integer, ByVal Text As String) As C1.C1Preview.RenderObject
        Dim o As New C1.C1Preview.RenderText(Text)

        Me.Cells(Me.m_currentRowIndex, col).RenderObject = o
        Return o
    End Function
    ''' <summary>
    ''' Both styles are created as children of the document's root style, so they inherit document
    ''' defaults until changed. The rows are split on line feeds and the columns on "|".
    ''' </summary>
    Public Sub New(ByVal objOutputCanvas As S1RenderCanvas)
        m_objOutputCanvas = objOutputCanvas
        m_rowSeparator = ControlChars.Lf
        m_columnSeparator = CChar("|")
        'By default,start at the very first cell.
        Me.m_currentColumnIndex = 0
        Me.m_currentRowIndex = 0
        'Creates a style for the Header Row used by ColumnHeadings 
        'method.
        Me._headerStyle = m_objOutputCanvas.PrintDocument.Style.Children.Add()

        'Creates a style for row text used by the various text output
        'statements.
        Me.m_TextStyle = m_objOutputCanvas.PrintDocument.Style.Children.Add()

    End Sub
    Public Function AppendCellText(ByVal ParamArray Texts() As String) As C1.C1Preview.RenderObject
        Dim sTempText As String = ""
        Dim RenderObject As C1.C1Preview.RenderText = Nothing
        Dim TextToAppend As String
        Dim aText As String()
        Dim FirstCell As Integer

        'Step 1: append the accumulated text together. 

        For Each TextToAppend In Texts
            ' An empty string only counts as "no text yet". Leading empty arguments are therefore
            ' dropped: ("", "x") yields the single cell "x".
            If sTempText = "" Then
                sTempText = TextToAppend
            Else
                sTempText &= Me.m_columnSeparator & TextToAppend
            End If
        Next TextToAppend

        'Step 2: split the accumulated text into different cells.

        aText = sTempText.Split(Me.m_columnSeparator)

        'Step 3: put the text into different cells.
        For FirstCell = 0 To aText.Length - 1
            RenderObject = New C1.C1Preview.RenderText(aText(FirstCell), Me.TextStyle)
            'Step 3A: align the cell text.
            If (Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left) Then
                RenderObject.Style.Padding.Left = CType("0.01", C1.C1Preview.Unit)
            Else
                If (Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right) Then
                    RenderObject.Style.Padding.Right = CType("0.01", C1.C1Preview.Unit)
                End If
            End If

            'Step 3B: put the text into the current cell..
            Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex).RenderObject = RenderObject

            'Disables the ability to break the row across pages.

            Me.Rows(Me.CurrentRowIndex).SplitBehavior = C1.C1Preview.SplitBehaviorEnum.Never

            ' Only the column moves. The caller starts a new row through InsertRow or
            ' CurrentRowIndex.
            Me.CurrentColumnIndex += 1
        Next FirstCell

        ' Split always returns at least one element, so this is never Nothing. Even a call with no
        ' arguments writes one empty cell.
        Return RenderObject 'Returns the RenderText object for 
        'further style changes.

    End Function
    ''' <summary>
    ''' Unlike AppendCellText, this leaves the row's split behaviour as it is.
    ''' </summary>
    Public Sub AppendCellObject(ByVal ro As C1.C1Preview.RenderObject)
        'Use AppendCellObject when passing C1Report graphic objects
        'to the cell. (Graphic objects cannot be sent to cells using
        'AppendCellText.)
        Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex).RenderObject = ro

        'Advance to the next cell.
        Me.CurrentColumnIndex += 1
    End Sub

    ''' <summary>
    ''' This and the following Cell methods act on the current row only, at the column given.
    ''' </summary>
    Public Sub CellBackColor(ByVal Column As Integer, ByVal clr As System.Drawing.Color)
        Me.Cells(Me.m_currentRowIndex,
                 Column).CellStyle.BackColor = clr
    End Sub

    Public Sub CellSpan(ByVal Column As Integer,
                     ByVal SpanCount As Integer)

        Me.Cells(Me.m_currentRowIndex,
          Column).SpanCols = SpanCount

    End Sub
    Public Sub CellTextAlignHorz(ByVal Column As Integer,
                                 ByVal Alignment As C1.C1Preview.AlignHorzEnum)

        Me.Cells(Me.m_currentRowIndex,
                 Column).CellStyle.TextAlignHorz = Alignment

    End Sub

    Public Sub CellWordWrap(ByVal Column As Integer,
                           ByVal WordWrap As Boolean)

        Me.Cells(Me.m_currentRowIndex,
          Column).CellStyle.WordWrap = WordWrap

    End Sub

    Public Sub ColumnFormats(ByVal ParamArray args() As String)
        Dim currentArg As String = ""
        Dim aArg As String

        For Each aArg In args
            If currentArg = "" Then
                currentArg = aArg
            Else
                currentArg &= Me.m_columnSeparator & aArg
            End If
        Next aArg

        'Step 2: Evaluate the accumulated argument.
        ColumnFormats(currentArg)
    End Sub
    Public Sub ColumnFormats(ByVal ColumnFormat As String)
        Dim aFormat As String
        Dim aFormats() As String
        Dim aCol As C1.C1Preview.Style
        Dim FLetter As Char
        Dim FLetters As String
        Dim iColumn As Integer
        Dim CurrentColumnFormat As String

        ' Each entry mixes format letters with a width. For example, ">12" gives right alignment
        ' and a width of 12em, and "^8em" gives centre alignment and 8em.
        aFormats = ColumnFormat.Split(Me.m_columnSeparator)
        CurrentColumnFormat = ""
        ' Every call inserts a fresh row at index 0 and pushes existing rows down, so the header
        ' row is always row 0.
        Me.Rows.Insert(0, 1)
        ' Parent and AmbientParent are both set so that the header row takes both regular and
        ' ambient properties from the header style. A HeaderStyle assigned later does not reach
        ' this row group.
        Me.RowGroups(0, 1).Style.Parent = Me._headerStyle
        Me.RowGroups(0, 1).Style.AmbientParent = Me._headerStyle
        For iColumn = 0 To aFormats.Length - 1
            aFormat = aFormats(iColumn)

            'By this point, everything is in place to begin processing
            'individual column styles.
            'Step 1. Redefine variables for more readable code.

            aCol = Me.Cols(iColumn).Style
            CurrentColumnFormat = ""
            FLetters = aFormat
            aCol.TextAlignVert = C1.C1Preview.AlignVertEnum.Top


            'Step 2. For each formatting letter, set the
            'corresponding style applicator.

            For Each FLetter In FLetters
                Select Case FLetter
                    Case "<"c
                        'Horizontal Left Alignment
                        aCol.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
                    Case "^"c
                        'Horizontal Center Alignment
                        aCol.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
                    Case ">"c
                        'Horizontal Right Alignment
                        aCol.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right
                    Case "="c
                        'Horizontal Justification
                        aCol.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Justify
                    Case "+"c
                        'Vertical Center Alignment
                        aCol.TextAlignVert = C1.C1Preview.AlignVertEnum.Center
                    Case "_"c
                        'Vertical Bottom Alignment
                        aCol.TextAlignVert = C1.C1Preview.AlignVertEnum.Bottom
                    Case ":"c
                        'Vertical Text
                        aCol.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Center
                        ' The column is centred so that the rotated text sits in the middle of the
                        ' column.
                        aCol.TextAngle = 90
                    Case "~"c
                        'No Word Wrap
                        aCol.WordWrap = False
                    Case "!"c
                        'Do Not Autosize
                    Case Else
                        ' Any character that is not a format letter becomes part of the width
                        ' text.
                        CurrentColumnFormat &= FLetter
                End Select
            Next FLetter
            'Step 3 : Change the Col width to the user supplied value.
            If Not CurrentColumnFormat.EndsWith("em") Then
                CurrentColumnFormat &= "em"
            End If
            Me.Cols(iColumn).Width = CType(CurrentColumnFormat, C1.C1Preview.Unit)
        Next iColumn
    End Sub

    Public Sub ColumnHeadings(ByVal ParamArray args() As String)
        Dim currentArg As String = ""
        Dim aArg As String
        For Each aArg In args
            If currentArg = "" Then
                currentArg = aArg
            Else
                currentArg &= m_columnSeparator & aArg
            End If
        Next aArg

        'Step 2: Evaluate the accumulated argument.
        ColumnHeadings(currentArg)
    End Sub

    Public Sub ColumnHeadings(ByVal ColumnColumnHeadings As String)
        Dim aHeader As String
        Dim aColumnHeadings() As String
        Dim iHead As Integer
        Dim CenterNotSpecified As Boolean
        Dim Header As C1.C1Preview.RenderText

        'Step 0: Disable column heading centering by default.

        CenterNotSpecified = False
        'Step 1: Start with an empty heading.
        aHeader = ""


        'Set the row sizing mode for the header row to allow row height expansion

        Me.RowSizingMode = C1.C1Preview.TableSizingModeEnum.Auto

        'Step 2: Split the headings from the argument

        aColumnHeadings = ColumnColumnHeadings.Split(Me.m_columnSeparator)

        'Step 3: Loop through array of headings looking for <> symbol.
        For iHead = 0 To aColumnHeadings.Length - 1
            aHeader = CStr(aColumnHeadings(iHead))


            CenterNotSpecified = False
            ' Only headings that start with "<>" are rotated. All other headings stay horizontal
            ' and bottom-aligned.
            If Not aHeader.StartsWith("<>") Then GoTo NotSpecified

            'Step 4: Assume the symbol was found in the heading: remove it.

            aHeader = Mid(aHeader, 3)

            'Step 5: Set the CenterNotSpecified variable so the
            'heading is rotated below.

            CenterNotSpecified = True

            'Step 6: Jump out of the instantiating code
NotSpecified:

            'Step 7: Create a text object and add the text to the 
            'cell.
            'Pass the heading to a RenderText object, with the 
            'Me.HeaderStyle 
            'specifying the look of the column heading.

            Header = New C1.C1Preview.RenderText(aHeader, Me.HeaderStyle)

            ' Bottom alignment keeps unrotated headings of different heights on a common baseline
            ' above the data.
            Me.Cells(0, iHead).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Bottom
            'Step 8: Align the column headings in the most appropriate 
            'way.

            If CenterNotSpecified = False Then GoTo DoNotCenter

            'Step 9: Rotate the column heading

            Header.Style.TextAngle = 90

            Me.Cells(0, iHead).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left
            Me.Cells(0, iHead).Style.TextAlignVert = C1.C1Preview.AlignVertEnum.Center

            GoTo FinishLoop

            'Step 10: Do not rotate the column heading
DoNotCenter:

            'Step 11: Add padding to the left side of the column if it is 
            'left aligned (keeps the column heading from abutting
            'the previous column.

            If Me.Cells(0, iHead).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left Then
                Header.Style.Padding.Left = CType("0.01", C1.C1Preview.Unit)
            Else
                'Step 11A: Add padding to the right side of the column if
                'it is right aligned (this keeps the column heading from
                'abutting the next column.

                If (Me.Cells(0, iHead).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right) Then _
                    Header.Style.Padding.Right = CType("0.01", C1.C1Preview.Unit)
            End If

FinishLoop:

            '//////////////////////////////////////////////////////////
            '////////////Put the text (and header) into each column////
            '//////////////////////////////////////////////////////////

            Me.Cells(0, iHead).RenderObject = Header
        Next iHead

        ' Data rows start after the header row, so per-row calls after this target row 1.
        Me.m_currentRowIndex = 1

    End Sub

    Public Sub FillCells(ByVal ParamArray args() As String)
        Dim currentArg As String = ""
        Dim aArg As String
        For Each aArg In args
            If currentArg = "" Then
                currentArg = aArg
            Else
                currentArg &= Me.m_columnSeparator & aArg
            End If
        Next aArg

        'Step 2: Evaluate the accumulated argument
        FillCells(currentArg)

    End Sub

    Public Sub FillCells(ByVal Data As String)
        Dim iColumn As Integer
        Dim sDataRow As String()
        Dim aCell As String()
        Dim RowIndex As Integer
        Dim RowLimit As Integer
        Dim Row As C1.C1Preview.RenderText

        'Step 1: Take the data in the Data argument and split the rows.

        sDataRow = Data.Split(Me.m_rowSeparator)

        RowIndex = Me.Rows.Count

        ' Rows are appended after every existing row, starting at Rows.Count.
        For RowLimit = RowIndex To RowIndex + sDataRow.Length - 1

            'Step 2: Now, take the data and break it up by columns.
            aCell = Data.Split(Me.m_columnSeparator)
            'Step 3: let's get ready to put in the data, column by column.

            For iColumn = Me.CurrentColumnIndex To aCell.Length - 1
                'Step 3A: Put the text into its cell.

                Row = New C1.C1Preview.RenderText(aCell(iColumn), Me.TextStyle)

                If (Me.Cells(RowLimit, iColumn).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Left) Then
                    Row.Style.Padding.Left = CType("0.01", C1.C1Preview.Unit)
                Else
                    If (Me.Cells(RowLimit, iColumn).Style.TextAlignHorz = C1.C1Preview.AlignHorzEnum.Right) Then
                        Row.Style.Padding.Right = CType("0.01", C1.C1Preview.Unit)
                    End If
                End If

                'Step 3B: put the text into the RenderObject.
                Me.Cells(RowLimit, iColumn).RenderObject = Row
            Next iColumn
            ' After the For loop, iColumn is one past the last column filled (aCell.Length). If
            ' nothing was filled, it keeps the starting value.
            Me.CurrentColumnIndex = iColumn
            Me.CurrentRowIndex = RowLimit
        Next RowLimit
    End Sub

    Public Sub InsertRow()
        Dim InsertionRow As Integer

        ' The new row goes in before the last row. With 5 rows, it is inserted at index 4 and the
        ' table grows to 6 rows.
        InsertionRow = Me.Rows.Count - 1
        Me.Rows.Insert(InsertionRow, 1)
        Me.Rows(InsertionRow).SplitBehavior = C1.C1Preview.SplitBehaviorEnum.Never
        ' CurrentRowIndex ends one past the last row (6 in the example), not on the row just
        ' inserted.
        Me.CurrentRowIndex = (Me.Rows.Count)
        Me.CurrentColumnIndex = 0

    End Sub

    Public Sub MoveToNextCell()
        ' The index may reach Cols.Count, one past the last column. With 4 columns it stops at 4.
        If (Me.CurrentColumnIndex < Me.Cols.Count) Then
            Me.CurrentColumnIndex += 1
        End If
    End Sub
#Region " C1Preview-friendly Property Syntax (added September 2008)"

    'Wrap the Cols collection (a TableVectorCollection object) 
    'by setting it equal to Column
    Default Public ReadOnly Property Column(ByVal index As Integer) As C1.C1Preview.TableCol
        Get
            Return Me.Cols(index)
        End Get
    End Property

    ''' <summary>
    ''' This counts columns, not cells.
    ''' </summary>
    Public ReadOnly Property CellCount() As Integer
        Get
            Return Me.Cols.Count
        End Get
    End Property

    ''' <summary>
    ''' All splitting of cell, heading and format text uses this character, and changing it affects
    ''' only calls made afterwards.
    ''' </summary>
    Public Property ColumnSeparator() As Char
        Get
            Return m_columnSeparator
        End Get
        Set(ByVal value As Char)
            m_columnSeparator = value
        End Set
    End Property

    'Create a method that returns the current cell.
    'There are a few redundancies with the new method, CellValue, 
    'but the toolkit was created with Report Demo Mode analogues in mind.
    Public ReadOnly Property CurrentCell() As C1.C1Preview.TableCell
        Get

            Return Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex)
        End Get
    End Property


    Public ReadOnly Property CurrentCellStyle() As C1.C1Preview.Style
        Get
            ' Append methods step past the cell they fill, so the cell just filled sits one column
            ' back. At column 0 this asks for column -1.
            Return Me.Cells(Me.CurrentRowIndex, Me.CurrentColumnIndex - 1).Style
        End Get
    End Property

    Public Property CurrentColumnIndex() As Integer
        Get
            Return m_currentColumnIndex
        End Get
        Set(ByVal value As Integer)
            m_currentColumnIndex = value
        End Set
    End Property

    'Create a method that returns the current row.
    'There are a few redundancies with the new method, row, but
    'the toolkit was created with Report Demo Mode analogues in 
    'mind.
    Public ReadOnly Property CurrentRow() As C1.C1Preview.TableRow
        Get
            Return Me.Rows(CurrentRowIndex)
        End Get
    End Property
    Public Property CurrentRowIndex() As Integer
        Get
            Return m_currentRowIndex
        End Get
        Set(ByVal value As Integer)
            m_currentRowIndex = value
        End Set
    End Property
    ''' <summary>
    ''' ColumnFormats and ColumnHeadings read this when they run, so assign it before calling them.
    ''' </summary>
    Public Property HeaderStyle() As C1.C1Preview.Style
        Get
            Return _headerStyle
        End Get
        Set(ByVal value As C1.C1Preview.Style)
            _headerStyle = value
        End Set
    End Property

    Public Property RowSeparator() As Char
        Get
            Return m_rowSeparator
        End Get
        Set(ByVal value As Char)
            m_rowSeparator = value
        End Set
    End Property
    Public Property TextStyle() As C1.C1Preview.Style
        Get
            Return m_TextStyle
        End Get
        Set(ByVal value As C1.C1Preview.Style)
            m_TextStyle = value
        End Set
    End Property

#End Region 'C1Preview-friendly syntax (added September 2008)
End Class
