' Builds the table of contents for the printed listing by walking the solution tree twice. Entries
' live in a sorted list keyed by a path string taken from the solution, project, project item or
' code element. Add, AddParent and CheckTOCParents fill the list, and each entry may hold the
' render object its TOC line links to. Render loads the solution tree and calls OutputTocNode
' first with FirstPass True, which records in each node's NodeTag.SelectForTOC whether it gets a
' line. It then calls OutputTocNode with FirstPass False, which adds TOC items and outline nodes
' for the marked nodes. Because of Option Compare Text, the = string comparisons here ignore case.
Option Compare Text
Imports EnvDTE
Imports C1.C1Preview
Imports System.Text
'*******************************************************************
'* Purpose:  The classes in this module provide the Table of 
'*           Contents capability.
'* Languages:  VB.NET for VS.NET
'*******************************************************************
Public Class tocEntry
    ''' <summary>
    ''' One TOC line. Path is its key in clsTOC's list, RenderedObject is the object its line links
    ''' to, and Render holds the first pass's decision on whether it appears.
    ''' </summary>
    Public Name As String
    Public Kind As vsCMElement
    Public KindName As String
    Public Path As String
    Public PageNumber As Integer
    Public RenderedObject As RenderObject
    Public Render As Boolean
End Class

Public Class clsTOC
    Const PAGES_COLUMN_WIDTH As Double = 720.0
    ' Stores the name of this component for use in error reporting. 
    Private COMPONENT_NAME As String = _
       "clsOutputTableOfContents"

    ''' <summary>
    ''' Maps a key string to its tocEntry. The key is the entry's Path: the solution's full name or
    ''' Macros, a project's unique name, or a name built from a project item or code element. Item
    ''' returns Nothing for an absent key, and the callers below test for that instead of catching
    ''' an error.
    ''' </summary>
    Private m_tocEntries As SortedList = New SortedList
    Private m_AmbientParentStyle As C1.C1Preview.Style
    Private m_rtLines As RenderTable
    ''' <summary>
    ''' Only Render assigns this, so Add with RenderMarker True and PageCount need Render to have
    ''' run first.
    ''' </summary>
    Private m_PrintDocument As C1.C1Preview.C1PrintDocument
    ''' <summary>
    ''' Created by Render; the second pass of OutputTocNode adds one item to it for each selected
    ''' node.
    ''' </summary>
    Private m_TOC As RenderToc

    ''' <summary>
    ''' Counts in SomethingPrinted the nodes of this subtree, ndx included, that are marked
    ''' SelectForTOC and whose KindName is not Folder. OutputTocNode uses the count to drop a folder
    ''' line when nothing under it was selected. PhysicalFolder nodes still count. Example: a folder
    ''' holding two selected classes and one unselected module raises the count by 2.
    ''' </summary>
    Private Sub CheckChildren(ByVal ndx As TreeNode, ByRef SomethingPrinted As Integer)

        Dim MEMBER_NAME As String = ""

        Dim myNdx As TreeNode
        Dim MyNodeTag As NodeTag

        Try
            g_objTrace.SetContext(COMPONENT_NAME, _
                                  "CheckChildren")

            MyNodeTag = CType(ndx.Tag, NodeTag)
            If MyNodeTag.SelectForTOC And _
           Not (MyNodeTag.KindName = "Folder") Then
                SomethingPrinted += 1
            End If

            For Each myNdx In ndx.Nodes
                CheckChildren(myNdx, SomethingPrinted)
            Next

        Catch ex As Exception
            ShowError(ex, MEMBER_NAME)
        End Try
    End Sub

    ''' <summary>
    ''' Walks from ndx up to the tree root, giving ro to each ancestor's entry that has no render
    ''' object yet. This links solution, project and item lines to the first rendered item beneath
    ''' them. An existing link is never overwritten, and a project item with no entry gets a new one
    ''' stored through Add without a marker.
    ''' </summary>
    Private Sub CheckTOCParents(ByVal ndx As TreeNode, _
                                ByVal ro As RenderObject)

        Dim MyTocEntry As tocEntry
        Dim MyNodeTag As NodeTag

        Dim strTestingState As String = ""
        Dim strRootNamespace As String = ""
        Dim strTOCEntryName As String = ""
        Dim MySolution As EnvDTE.Solution
        Dim MyProject As EnvDTE.Project
        Dim MyProjectItem As EnvDTE.ProjectItem

        MyTocEntry = Nothing
        MyNodeTag = CType(ndx.Tag, NodeTag)
        ' In the Macros IDE the solution uses the fixed key Macros; otherwise its full name is the
        ' key. AddParent uses the same keys.
        If TypeOf MyNodeTag.Item Is EnvDTE.Solution Then
            strTestingState = "Processing a Solution node"
            MySolution = CType(MyNodeTag.Item, EnvDTE.Solution)
            If IsMacrosIDE() Then
                MyTocEntry = m_tocEntries.Item("Macros")
            Else
                MyTocEntry = m_tocEntries.Item(MySolution.FullName)
            End If
            If Not MyTocEntry Is Nothing Then
                If MyTocEntry.RenderedObject Is Nothing Then
                    MyTocEntry.RenderedObject = ro
                    If IsMacrosIDE() Then
                        m_tocEntries.Item("Macros") = MyTocEntry
                    Else
                        m_tocEntries.Item(MySolution.FullName) = MyTocEntry
                    End If
                End If
            End If
        ElseIf TypeOf MyNodeTag.Item Is EnvDTE.Project Then
            strTestingState = "Processing a Project node"
            MyProject = CType(MyNodeTag.Item, EnvDTE.Project)
            MyTocEntry = m_tocEntries.Item(MyProject.UniqueName)
            If Not MyTocEntry Is Nothing Then
                If MyTocEntry.RenderedObject Is Nothing Then
                    MyTocEntry.RenderedObject = ro
                    m_tocEntries.Item(MyProject.UniqueName) = MyTocEntry
                End If
            End If
        ElseIf TypeOf MyNodeTag.Item Is EnvDTE.ProjectItem And Not _
               ndx.ImageIndex = 9 Then
            strTestingState = "Processing a ProjectItem node"
            Try
                MyProjectItem = CType(MyNodeTag.Item, EnvDTE.ProjectItem)
                MyProject = MyProjectItem.ContainingProject
                MySolution = MyProject.DTE.Solution
                Try
                    strRootNamespace = MyProject.Properties.Item( _
                                            "RootNamespace").Value.ToString
                Catch ex As Exception
                    strRootNamespace = ""
                End Try

                ' Items of this Kind are keyed by the project's unique name plus the item name.
                ' Other items are keyed by their first file path, with each dot turned into a tab
                ' and then each backslash into a dot. Example: C:\Src\Form1.vb becomes
                ' C:.Src.Form1, a tab, then vb, which keeps the extension apart from the folder
                ' separators.
                If MyProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                    strTOCEntryName = MyProjectItem.ContainingProject.UniqueName & "." & _
                                            MyProjectItem.Name
                Else
                    strTOCEntryName = Replace(Replace(MyProjectItem.FileNames(0), ".", vbTab), _
                                              "\", ".")
                End If
                MyTocEntry = m_tocEntries.Item(strTOCEntryName)

                ' A missing item entry is created under the same key and linked to ro at once.
                ' Kind is left Nothing and KindName comes from DecodeProjectItemKind.
                If MyTocEntry Is Nothing Then
                    MyTocEntry = New tocEntry
                    With MyTocEntry
                        .Kind = Nothing
                        .KindName = DecodeProjectItemKind(MyProjectItem.Kind)
                        .Name = MyProjectItem.Name
                        If MyProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                            .Path = MyProjectItem.ContainingProject.UniqueName & "." & _
                                            MyProjectItem.Name
                        Else
                            .Path = Replace(Replace(MyProjectItem.FileNames(0), ".", vbTab), _
                                            "\", ".")
                        End If
                        .RenderedObject = ro
                    End With
                    Add(MyTocEntry.Path, MyTocEntry, False)
                Else
                    If MyTocEntry.RenderedObject Is Nothing Then
                        MyTocEntry.RenderedObject = ro
                        m_tocEntries.Item(strTOCEntryName) = MyTocEntry
                    End If
                End If
            Catch ex As Exception
            End Try

        End If

        ' The recursion stops at the root, whose Parent is Nothing. Errors in the item branch are
        ' swallowed, so the walk still climbs to the root.
        If Not ndx Is Nothing Then
            If Not IsNothing(ndx.Parent) Then
                CheckTOCParents(ndx.Parent, ro)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Visits ndx and then each child in order, in one of two passes. With FirstPass True it sets
    ''' SelectForTOC from whether the node's entry will render; with False it writes a TOC line and
    ''' an outline node for each marked node. Each branch builds the key for its node kind and looks
    ''' it up. The Namespace, Module or Class branch reads g_CurrentProject, which an ancestor
    ''' Project or ProjectItem node set earlier in the same walk. IndentLevel is shared by
    ''' reference: each child visit adds 1 before recursing, and each call that finishes subtracts
    ''' 1.
    ''' </summary>
    Private Sub OutputTocNode(ByVal nodeOutline As OutlineNode, _
                              ByRef trwSolution As TreeView, _
                              ByVal ndx As TreeNode, _
                              ByVal Checked As Boolean, _
                              ByRef IndentLevel As Integer, _
                              ByVal FirstPass As Boolean)
        Dim MEMBER_NAME As String = ""

        Dim myNdx As TreeNode
        Dim strTOCEntry As New StringBuilder
        Dim intCount As Integer = 1
        Dim strRootNamespace As String = ""
        Dim strTOCEntryName As String = ""
        Dim MyNodeTag As NodeTag
        Dim MyCodeElement As EnvDTE.CodeElement = Nothing
        Dim MyTocEntry As tocEntry = Nothing

        Dim strProjectName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, _
                                  "OutputTocNode")
            g_CurrentProjectItem = Nothing

            MyNodeTag = CType(ndx.Tag, NodeTag)
            ' The first pass marks the node before anything else; the checks after the branches
            ' may clear the mark again.
            If FirstPass Then
                MyNodeTag.SelectForTOC = True
                ndx.Tag = MyNodeTag
            End If

            If TypeOf MyNodeTag.Item Is EnvDTE.Solution Then
                MEMBER_NAME = "Processing a Solution node"
                g_CurrentSolution = CType(MyNodeTag.Item, EnvDTE.Solution)
                If IsMacrosIDE() Then
                    MyTocEntry = m_tocEntries.Item("Macros")
                Else
                    MyTocEntry = m_tocEntries.Item(g_CurrentSolution.FullName)
                End If
                If Not MyTocEntry Is Nothing Then
                    MyTocEntry.Render = True
                End If
            ElseIf TypeOf MyNodeTag.Item Is EnvDTE.Project Then
                MEMBER_NAME = "Processing a Project node"
                g_CurrentProject = CType(MyNodeTag.Item, EnvDTE.Project)
                g_CurrentSolution = g_CurrentProject.DTE.Solution
                Try
                    MyTocEntry = m_tocEntries.Item(g_CurrentProject.UniqueName)
                Catch ex As Exception
                End Try
                If Not MyTocEntry Is Nothing Then
                    MyTocEntry.Render = True
                End If
            ElseIf TypeOf MyNodeTag.Item Is EnvDTE.ProjectItem And Not _
                   ndx.ImageIndex = 9 Then
                MEMBER_NAME = "Processing a ProjectItem node"

                Try
                    g_CurrentProjectItem = CType(MyNodeTag.Item, EnvDTE.ProjectItem)
                    g_CurrentProject = g_CurrentProjectItem.ContainingProject
                    g_CurrentSolution = g_CurrentProject.DTE.Solution

                    strProjectName = ""
                    If IsMacrosIDE() Then
                        strProjectName = Before(g_CurrentProject.Name, _
                                                g_CurrentProject.UniqueName)
                    Else
                        strProjectName = Before(g_CurrentProject.FullName, _
                                                g_CurrentProject.UniqueName)
                    End If

                    Try
                        strRootNamespace = g_CurrentProject.Properties.Item( _
                                           "RootNamespace").Value.ToString
                    Catch ex As Exception
                        strRootNamespace = ""
                    End Try
                    If g_CurrentProjectItem.Kind = "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" Then
                        strTOCEntryName = _
                            g_CurrentProjectItem.ContainingProject.UniqueName & "." & _
                            g_CurrentProjectItem.Name
                    Else
                        strTOCEntryName = _
                            Replace(Replace(g_CurrentProjectItem.FileNames(0), ".", vbTab), _
                                "\", ".")
                    End If
                    MyTocEntry = m_tocEntries.Item(strTOCEntryName)
                    If Not MyTocEntry Is Nothing Then
                        ' A project item renders only when an earlier step gave its entry a render
                        ' object. CheckTOCParents then passes that object up to the item's
                        ' ancestors.
                        MyTocEntry.Render = Not _
                                (MyTocEntry.RenderedObject Is Nothing)
                        If MyTocEntry.Render Then
                            CheckTOCParents(ndx, MyTocEntry.RenderedObject)
                        End If
                    End If
                Catch MyException As Exception
                    MsgBox("VS.NETcodePrint. Internal error. " & _
                            "TOC entry not found for '" & _
                            g_CurrentProjectItem.Name & "'", vbExclamation)
                End Try
            ElseIf TypeOf MyNodeTag.Item Is EnvDTE.CodeFunction Or _
                TypeOf MyNodeTag.Item Is EnvDTE.CodeEnum Or _
                TypeOf MyNodeTag.Item Is EnvDTE.CodeInterface Or _
                TypeOf MyNodeTag.Item Is EnvDTE.CodeProperty Then
                MEMBER_NAME = "Processing a CodeElement code"
                MyCodeElement = CType(MyNodeTag.Item, EnvDTE.CodeElement)
                g_CurrentProject = MyCodeElement.ProjectItem.ContainingProject
                Try
                    strRootNamespace = g_CurrentProject.Properties.Item( _
                                       "RootNamespace").Value.ToString
                Catch ex As Exception
                    strRootNamespace = ""
                End Try
                If strRootNamespace.Equals("") Then
                    strTOCEntryName = MyCodeElement.FullName
                Else
                    strTOCEntryName = After(MyCodeElement.FullName, _
                             strRootNamespace & ".")
                End If
                ' A code element's key is the project name, then the item name with its dots
                ' turned into tabs, then the element's full name. The full name is first passed
                ' through After when the project has a root namespace. Example: project App with
                ' item Form1.vb gives App.Form1, a tab, vb, a dot, then the element name.
                strTOCEntryName = g_CurrentProject.Name & "." & _
                                 MyCodeElement.ProjectItem.Name.Replace(".", vbTab) & _
                                 "." & strTOCEntryName
                ' A function's key also carries its parameter list, with each parameter written as
                ' name AS type and joined by a comma and space. Parameters a Integer and b String
                ' give (a AS Integer, b AS String); a function with none gives ().
                If TypeOf MyCodeElement Is EnvDTE.CodeFunction Then
                    Dim strParams As String = ""
                    With CType(MyCodeElement, CodeFunction)
                        For Each param As EnvDTE.CodeParameter In .Parameters
                            If strParams = "" Then
                                strParams = param.Name & _
                                            " AS " & param.Type.AsString
                            Else
                                strParams = strParams & _
                                            ", " & param.Name & " AS " & _
                                            param.Type.AsString
                            End If
                        Next
                    End With
                    strTOCEntryName = strTOCEntryName & "(" & strParams & ")"
                    MyTocEntry = m_tocEntries.Item(strTOCEntryName)
                    If Not MyTocEntry Is Nothing Then
                        MyTocEntry.Render = True
                    End If
                ElseIf TypeOf MyCodeElement Is EnvDTE.CodeProperty Then
                    ' Property and interface entries are looked up, but Render is not set here. In
                    ' the first pass they keep their mark only if Render was already True on the
                    ' entry.
                    MyTocEntry = m_tocEntries.Item(strTOCEntryName)
                ElseIf TypeOf MyCodeElement Is EnvDTE.CodeInterface Then
                    MyTocEntry = m_tocEntries.Item(strTOCEntryName)
                End If
            Else
                ' Any other node is cast to CodeElement and keyed as functions are, but without a
                ' parameter list.
                If Not ndx.ImageIndex = 9 Then
                    MEMBER_NAME = "Processing a Namespace, Module or Class node"
                    MyCodeElement = CType(MyNodeTag.Item, EnvDTE.CodeElement)
                    g_CurrentProjectItem = MyCodeElement.ProjectItem
                    MyCodeElement = CType(MyNodeTag.Item, EnvDTE.CodeElement)
                    Try
                        Dim prjProperty As EnvDTE.Property = _
                                     g_CurrentProject.Properties.Item( _
                                               "RootNamespace")
                        strRootNamespace = prjProperty.Value.ToString
                    Catch ex As Exception
                        strRootNamespace = ""
                    End Try
                    If strRootNamespace.Equals("") Then
                        strTOCEntryName = MyCodeElement.FullName
                    Else
                        strTOCEntryName = After(MyCodeElement.FullName, _
                                 strRootNamespace & ".")
                    End If
                    strTOCEntryName = g_CurrentProject.Name & "." & _
                       MyCodeElement.ProjectItem.Name.Replace(".", vbTab) & _
                       "." & strTOCEntryName
                    MyTocEntry = m_tocEntries.Item(strTOCEntryName)
                    If Not MyTocEntry Is Nothing Then
                        MyTocEntry.Render = True
                    End If
                End If
            End If

            ' Nodes with no entry, or whose entry will not render, lose their mark. A node that
            ' renders marks its immediate parent again, so a parent that was cleared on its own
            ' visit is re-selected once one of its children renders.
            If FirstPass Then
                If MyTocEntry Is Nothing Then
                    MyNodeTag.SelectForTOC = False
                    ndx.Tag = MyNodeTag
                ElseIf Not MyTocEntry.Render Then
                    MyNodeTag.SelectForTOC = False
                    ndx.Tag = MyNodeTag
                Else
                    If Not ndx.Parent Is Nothing Then
                        Dim node As TreeNode = ndx.Parent
                        MyNodeTag = CType(node.Tag, NodeTag)
                        MyNodeTag.SelectForTOC = True
                        node.Tag = MyNodeTag
                    End If
                End If
                ' The first pass visits every child whatever this node's own mark, so marks deeper
                ' in the tree are still set.
                For Each myNdx In ndx.Nodes
                    IndentLevel += 1
                    OutputTocNode(nodeOutline, trwSolution, myNdx, Checked, _
                                  IndentLevel, FirstPass)
                Next
            Else
                ' The second pass outputs only marked nodes; an unmarked node's whole subtree is
                ' skipped.
                If MyNodeTag.SelectForTOC Then
                    With m_PrintDocument
                        strTOCEntry.Append(MyNodeTag.Name)
                        If MyNodeTag.KindName = "Folder" Or _
                           MyNodeTag.KindName = "PhysicalFolder" Then
                            ' Example: Name Utils with KindName Folder gives the line text Utils
                            ' {Folder} followed by a space.
                            strTOCEntry.Append(" {")
                            strTOCEntry.Append(MyNodeTag.KindName)
                            strTOCEntry.Append("} ")

                            Dim totalPrinted As Integer = 0
                            ' A folder gets a line only when something below it is selected, it
                            ' has a first child, and its entry has a render object. Its children
                            ' then hang under the new outline node.
                            CheckChildren(ndx, totalPrinted)
                            If totalPrinted > 0 Then
                                If Not ndx.FirstNode Is Nothing Then
                                    If Not MyTocEntry Is Nothing Then
                                        If Not MyTocEntry.RenderedObject Is Nothing Then
                                            m_TOC.AddItem(strTOCEntry.ToString, _
                                                          MyTocEntry.RenderedObject, _
                                                          IndentLevel)
                                            intCount = nodeOutline.Children.Add( _
                                                MyTocEntry.Name, MyTocEntry.RenderedObject)
                                            nodeOutline = nodeOutline.Children(intCount)
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf TypeOf MyNodeTag.Item Is EnvDTE.Solution Then
                            ' Render passes Nothing as the outline node, so the root's children
                            ' get a parent outline only through this branch, which adds the
                            ' solution at the top of the document outlines. The extra IndentLevel
                            ' step puts its children two levels deeper: level 0 goes to 1 here,
                            ' and each child visit adds 1 more, giving 2.
                            strTOCEntry.Append(" {")
                            strTOCEntry.Append(MyNodeTag.KindName)
                            strTOCEntry.Append("} ")
                            If Not MyTocEntry Is Nothing Then
                                m_TOC.AddItem(strTOCEntry.ToString, _
                                              MyTocEntry.RenderedObject, _
                                              IndentLevel)
                                intCount = .Outlines.Add( _
                                             MyTocEntry.Name, _
                                             MyTocEntry.RenderedObject)
                                nodeOutline = .Outlines(intCount)
                                IndentLevel += 1
                            End If
                        Else
                            strTOCEntry.Append(" {")
                            ' A KindName that starts with vsCMElement is shown after passing it
                            ' through After with that prefix.
                            If MyNodeTag.KindName.StartsWith("vsCMElement") Then
                                strTOCEntry.Append(After(MyNodeTag.KindName, "vsCMElement"))
                            Else
                                strTOCEntry.Append(MyNodeTag.KindName)
                            End If
                            strTOCEntry.Append("} ")
                            m_TOC.AddItem(strTOCEntry.ToString, _
                                          MyTocEntry.RenderedObject, _
                                          IndentLevel)
                            ' nodeOutline is passed ByVal, so this reassignment affects only this
                            ' node's children, not its siblings.
                            intCount = nodeOutline.Children.Add( _
                                                      MyTocEntry.Name, _
                                                      MyTocEntry.RenderedObject)
                            nodeOutline = nodeOutline.Children(intCount)
                        End If

                    End With

                    For Each myNdx In ndx.Nodes
                        IndentLevel += 1
                        OutputTocNode(nodeOutline, trwSolution, myNdx, Checked, IndentLevel, _
                                      FirstPass)
                    Next
                End If
            End If
            ' Undoes the increment made by the caller's loop. The root call ends at -1, and Render
            ' resets the level to 0 before each pass.
            IndentLevel -= 1
        Catch ex As Exception
            ShowError(ex, MEMBER_NAME)
        End Try
    End Sub

    Public Sub Clear()
        m_tocEntries.Clear()
    End Sub

    Public Function Contains(ByVal Key As String) As Boolean
        Return m_tocEntries.ContainsKey(Key)
    End Function

    ''' <summary>
    ''' Makes sure the project and solution above PItem each have an entry with no render object
    ''' yet, so CheckTOCParents can link them later. The keys match those used in the walks: the
    ''' project's unique name, and Macros or the solution's full name. Existing entries are left
    ''' unchanged.
    ''' </summary>
    Public Sub AddParent(ByVal PItem As EnvDTE.ProjectItem)
        Dim MyProject As EnvDTE.Project = PItem.ContainingProject
        Dim MySolution As EnvDTE.Solution = MyProject.DTE.Solution

        Dim Entry As tocEntry = Nothing
        If Not Contains(MyProject.UniqueName) Then
            Entry = New tocEntry
            With Entry
                .Kind = Nothing
                .KindName = "Project"
                .Name = MyProject.Name
                .Path = MyProject.UniqueName
                .RenderedObject = Nothing
            End With
            Add(Entry.Path, Entry, False)
        End If
        Dim strSolutionName As String = ""
        If IsMacrosIDE() Then
            strSolutionName = "Macros"
        Else
            strSolutionName = MySolution.FullName
        End If
        If Not Contains(strSolutionName) Then
            Entry = New tocEntry
            With Entry
                .Kind = Nothing
                .KindName = "Solution"
                .Name = strSolutionName
                .Path = strSolutionName
                .RenderedObject = Nothing
            End With
            Add(Entry.Path, Entry, False)
        End If
    End Sub
    ''' <summary>
    ''' Stores Entry under Entry.Path rather than Key, and does nothing if that path is already
    ''' present, so the first entry for a path is kept. With RenderMarker True, an empty render
    ''' object is appended at the current end of the document body and becomes the entry's link
    ''' target.
    ''' </summary>
    Public Sub Add(ByVal Key As String, ByVal Entry As tocEntry, ByVal RenderMarker As Boolean)
        If Not Contains(Entry.Path) Then
            If RenderMarker Then
                Dim Obj As New RenderEmpty
                m_PrintDocument.Body.Children.Add(Obj)
                Entry.RenderedObject = Obj
            End If
            m_tocEntries.Add(Entry.Path, Entry)
        End If
    End Sub
    ''' <summary>
    ''' Returns Nothing for an unknown key.
    ''' </summary>
    Public Function Item(ByVal Key As String) As tocEntry
        Return CType(m_tocEntries.Item(Key), tocEntry)
    End Function

    Public Sub Remove(ByVal Key As String)
        m_tocEntries.Remove(Key)
    End Sub


    ''' <summary>
    ''' The highest page number of the document passed to Render; it is valid only after Render has
    ''' run.
    ''' </summary>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return m_PrintDocument.Pages.MaxPageNo
        End Get
    End Property

    ''' <summary>
    ''' Builds the TOC page. It sets the header and footer, loads the solution into a new tree
    ''' through frmSolutionLoader, adds the RenderToc to OutputCanvas, and runs both OutputTocNode
    ''' passes from the root node. Both passes start at level 0 with no outline node. The first pass
    ''' must finish before the second, because the second acts only on the SelectForTOC marks the
    ''' first leaves.
    ''' </summary>
    Friend Sub Render(ByVal objPrintDocument As S1PrintPreviewControl.S1PrintDocument, _
                      ByRef OutputCanvas As S1PrintPreviewControl.S1RenderCanvas, _
                      ByVal frmPreview As frmPreview)
        Dim MEMBER_NAME As String = ""
        Dim intLevel As Integer

        Dim outlnNodeOutline As OutlineNode
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "CreateTOC")

            Dim MyKind As String = ""
            Dim objLoader As New frmSolutionLoader()

            OutputCanvas.SetPageHeaderFooter("|Table of Contents|", GetFooterText(), _
                                             g_objOptions.Style(enSTYLES.PAGE_HEADER, False), _
                                             0, False, True)
            m_PrintDocument = objPrintDocument

            ' The loader's tree supplies the nodes; LoadSolution must fill it before Nodes(0) is
            ' read.
            Dim trwSolution As TreeView = objLoader.trwSolution
            objLoader.LoadSolution(g_objDTE.Solution, trwSolution, True, frmPreview)
            Dim ndx As TreeNode = trwSolution.Nodes(0)
            trwSolution.Visible = True

            m_PrintDocument.DefaultUnit = UnitTypeEnum.Inch
            m_PrintDocument.ResolvedUnit = UnitTypeEnum.Inch


            Dim m_AmbientParentStyle As Style = _
                g_objOptions.Style(enSTYLES.TABLE_OF_CONTENTS, False)
            m_TOC = New C1.C1Preview.RenderToc()
            ' Parent and AmbientParent both point at the configured TOC style, so the TOC text
            ' inherits it.
            m_TOC.Style.Parent = m_AmbientParentStyle
            m_TOC.Style.AmbientParent = m_AmbientParentStyle
            ' Each indent level is offset by an eighth of an inch.
            m_TOC.LevelSpacing = "0.125in"

            OutputCanvas.Children.Add(m_TOC)

            intLevel = 0
            outlnNodeOutline = Nothing
            OutputTocNode(outlnNodeOutline, trwSolution, ndx, ndx.Checked, _
                      intLevel, True)
            intLevel = 0
            OutputTocNode(outlnNodeOutline, trwSolution, ndx, ndx.Checked, _
                      intLevel, False)
            ' The tree belongs to the loader, so the loader is disposed only after both passes
            ' have finished with it.
            objLoader.Dispose()

        Catch ex As Exception
            ShowError(ex, MEMBER_NAME)
        End Try

    End Sub

End Class
