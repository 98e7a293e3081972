' Collects the names for the printed procedure index and renders them as a C1 RenderIndex. Add
' groups each name under its upper-cased first character and keeps, for each name, every render
' object where it occurs. Render then walks both sorted tiers, turning each name into an index
' entry and each render object into a linked occurrence. All Add calls must come before Render,
' which reads the list as it stands.
Option Compare Text

Imports System.Collections
Imports System.Drawing
Imports S1PrintPreviewControl

Public Class clsIndex

    Private COMPONENT_NAME As String = "clsIndexHandler"
    Private Const BaseFont As String = "Trebuchet MS"

    Private m_IndexList As New SortedList()


    Public Function Contains(ByVal Key As String) As Boolean
        Return (m_IndexList.ContainsKey(Key))

    End Function
    Public Function Count() As Integer
        Return (m_IndexList.Count)
    End Function

    Public Function Item(ByVal Key As String)
        Return (m_IndexList.Item(Key))
    End Function


    Public Sub Add(ByVal NameToIndex As String, ByVal roIndex As C1.C1Preview.RenderObject)
        ' When the option says never to print the index, nothing is recorded, so Render produces
        ' an empty index.
        If (g_objOptions.General.PrintProcedureIndex = enPrintProcedureIndex.pxa_NEVER) Then
            ' Honor No Index option
        Else
            ' NameToIndex must be non-empty, or taking character 0 throws.
            Dim Key As String = NameToIndex(0)

            Key = Key.ToUpper()
            ' Example: calcTotal gives key C and is kept, and _init is kept under _. A lone _ is
            ' dropped, as is any name whose first character fails the Like test. Like follows
            ' Option Compare Text here.
            If Key Like "[A-z]" Or (NameToIndex.Length > 1 And Key = "_") Then
                If (Not m_IndexList.Contains(Key)) Then
                    Dim NewSortedList As New SortedList

                    m_IndexList.Add(Key, NewSortedList)
                End If

                Dim List As SortedList = CType(m_IndexList.Item(Key), SortedList)
                Dim InListArray As ArrayList
                ' A repeated name reuses its list: two Add calls for calcTotal with two render
                ' objects yield one entry with two occurrences.
                If (Not List.Contains(NameToIndex)) Then
                    InListArray = New ArrayList
                    List.Add(NameToIndex, InListArray)
                Else
                    InListArray = CType(List.Item(NameToIndex), ArrayList)
                End If

                InListArray.Add(roIndex)
            End If
        End If
    End Sub

    Public Sub Clear()
        m_IndexList.Clear()
    End Sub

    Public Sub Remove(ByVal Key As String)
        m_IndexList.Remove(Key)
    End Sub


    Private Sub SetPageHeaderFooter(ByVal canvas As S1RenderCanvas, _
                             ByVal HeaderText As String, _
                             ByVal FooterText As String, _
                             ByVal Columns As Integer, _
                             ByVal Landscape As Boolean, _
                             ByVal NewPage As Boolean)

        canvas.SetPageHeaderFooter(HeaderText, _
                FooterText, _
                g_objOptions.Style(enSTYLES.PAGE_HEADER, False), _
                Columns, _
                Landscape, _
                NewPage _
                )

    End Sub


    ''' <summary>
    ''' Starts a new page with an Index header and a three-column portrait layout, then builds the
    ''' index from the two-tier list.
    ''' </summary>
    Friend Sub Render(ByRef objRenderCanvas As S1RenderCanvas, frmPreview As frmPreview)
        Dim S As String
        Dim DictionaryEntry1 As DictionaryEntry
        Dim List As SortedList
        Dim DictionaryEntry2 As DictionaryEntry
        Dim ArrayValue As ArrayList
        Dim Context As String = ""
        Dim IndexEntry As C1.C1Preview.IndexEntry = Nothing

        Dim Index As Object
        Dim i As Integer
        Dim objIndex As New C1.C1Preview.RenderIndex
        Dim roIndex As C1.C1Preview.RenderObject
        Dim IndexLocn As C1.C1Preview.C1LinkTargetDocumentLocation
        Dim Occurrence As C1.C1Preview.IndexEntryOccurrence

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "Render", "")

            SetPageHeaderFooter(objRenderCanvas, "|Index|", _
                                GetFooterText(), _
                                3, False, True _
                                )

            g_SomeOutputGenerated = True
            g_CurrentPrintingMode = enPrinting.PRINTING_PROCEDURE_INDEX

            DoEvents()

            With objIndex

                .HeadingStyle.FontName = BaseFont
                .HeadingStyle.FontSize = 12
                .HeadingStyle.FontBold = True
                If g_objOptions.Printer.ColorMode Then
                    .HeadingStyle.TextColor = Color.DarkBlue
                Else
                    .HeadingStyle.TextColor = Color.Black
                End If
                .HeadingStyle.Padding.Top = "2mm"

                .EntryStyles(0).FontName = BaseFont
                .EntryStyles(0).FontSize = 8
                .EntryStyles(0).TextColor = Color.Black


                .RunIn = True
                .PageNumbersAtRight = True
                .FillChar = " "c
            End With


            ' The index is attached to the canvas first and filled afterwards; entries added below
            ' still belong to this same object.
            objRenderCanvas.Children.Add(objIndex)


            For Each Index In m_IndexList
                DictionaryEntry1 = CType(Index, DictionaryEntry)
                ' Each tier-one key is a one-character string, so CChar keeps it whole.
                S = CChar(DictionaryEntry1.Key)

                List = CType(m_IndexList.Item(S), SortedList)
                For Each Index2 As Object In List
                    DictionaryEntry2 = CType(Index2, DictionaryEntry)
                    ArrayValue = CType(DictionaryEntry2.Value, ArrayList)
                    ' Entries are added in SortedList key order, so letters and the names under
                    ' them come out sorted.
                    IndexEntry = New C1.C1Preview.IndexEntry(DictionaryEntry2.Key.ToString)
                    objIndex.Entries.Add(IndexEntry)

                    For i = 0 To ArrayValue.Count - 1
                        roIndex = CType(ArrayValue.Item(i), C1.C1Preview.RenderObject)
                        ' Each occurrence is linked to the stored render object's document
                        ' location.
                        IndexLocn = New C1.C1Preview.C1LinkTargetDocumentLocation(roIndex)
                        Occurrence = New C1.C1Preview.IndexEntryOccurrence(IndexLocn)
                        IndexEntry.Occurrences.Add(Occurrence)

                        ' Cancelling stops adding occurrences only for the current name; the loops
                        ' over names and letters still continue.
                        If g_fCancelPrinting Then
                            Exit For
                        End If
                        DoEvents()
                    Next

                    DoEvents()
                Next

                DoEvents()
            Next

        Catch ex As Exception
            ShowError(ex, Context)
        End Try
    End Sub

    ' Composite index data structure   
    '
    ' Tier One Key (Char)
    '	  |
    '	  +-- Key (String)
    '	  |	  |
    '	  |	  +-- Location
    '	  |	  |
    '	  |	  +-- Location
    '	  |
    '	  +-- Key (String)
    '		  |
    '		  +-- Location
    '		  |
    '		  +-- Location

    Public Property IndexList() As SortedList
        Get
            ' Returns a new SortedList holding the same tier-one entries. The inner lists are
            ' shared references, so changing them changes this index.
            Dim DictionaryEntryTierOne As DictionaryEntry
            Dim sortBySortedListCopy As New SortedList()

            For Each DictionaryEntryTierOne In m_IndexList
                sortBySortedListCopy.Add(DictionaryEntryTierOne.Key, DictionaryEntryTierOne.Value)
            Next

            Return (sortBySortedListCopy)
        End Get
        Set(ByVal Value As SortedList)
            ' Replaces the whole structure with the caller's list without copying; the list must
            ' keep the same two-tier shape, or the casts in Add and Render fail.
            m_IndexList = Value
        End Set
    End Property

End Class
