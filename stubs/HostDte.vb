' Plain stand-in of the Visual Studio automation model (EnvDTE/EnvDTE80 DTE2, Solution, Project, ProjectItem,
' Document, windows, selections, editor settings; VSLangProj references), serving a real .sln and its classic
' project files from disk; not the real thing.
Namespace VSHost

    ''' <summary>A list with the 1-based index-or-name lookup of the automation collections.</summary>
    Public Class Coll(Of T)
        Implements IEnumerable
        Public ReadOnly List As New List(Of T)

        Protected Function Find(index As Object, name As Func(Of T, String)) As T
            If TypeOf index Is String Then
                For Each x In List
                    If String.Equals(name(x), CStr(index), StringComparison.OrdinalIgnoreCase) Then Return x
                Next
                Throw New ArgumentException("No item named " & CStr(index))
            End If
            Return List(CInt(index) - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Dte
        Implements EnvDTE80.DTE2
        Public Const SolutionExplorerWindow As String = "{3AE79031-E1BC-11D0-8F78-00A0C9110057}"
        ''' <summary>The add-ins the start connected.</summary>
        Public ReadOnly AddIns As New List(Of AddIn)
        Public ReadOnly Bars As New CommandBarSet
        Private ReadOnly m_Solution As Solution
        Private ReadOnly m_Commands As New CommandSet
        Private ReadOnly m_Pages As New Dictionary(Of String, Props)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Windows As New WindowSet
        Private m_Active As Doc
        ''' <summary>The Solution Explorer selection: Solution, Project and Item objects.</summary>
        Public Selected As Object() = {}

        Public Sub New(solutionPath As String)
            m_Solution = New Solution(Me, IO.Path.GetFullPath(solutionPath))
            m_Windows.Explorer = New Win With {.Object = New Explorer(Me)}
            For Each page In {"Basic", "CSharp", "HTML", "XML", "CSS"}
                ' These defaults are fixed, and a value written to them stays in this object only,
                ' whereas Visual Studio reads and saves the user's own editor options.
                m_Pages("TextEditor/" & page) = New Props
                m_Pages("TextEditor/" & page).Add("TabSize", 4)
                m_Pages("TextEditor/" & page).Add("IndentSize", 4)
                m_Pages("TextEditor/" & page).Add("IndentStyle", EnvDTE.vsIndentStyle.vsIndentStyleSmart)
                m_Pages("TextEditor/" & page).Add("ShowLineNumbers", False)
            Next
            Dim fonts As New Props
            fonts.Add("FontFamily", "Courier New")
            fonts.Add("FontSize", CShort(10))
            fonts.Add("FontsAndColorsItems", New ColorItems)
            m_Pages("FontsAndColors/TextEditor") = fonts
        End Sub

        ' ---- what the start sets, as the real host's command line and user do ----

        ''' <summary>Opens the file (full path, path relative to the solution, or item name) as the active document with lines First..Last selected.</summary>
        Public Sub OpenDocument(file As String, first As Integer, last As Integer)
            Dim item = TryCast(m_Solution.Find(file), Item)
            If item Is Nothing Then Throw New ArgumentException(file & " is not a file of the solution")
            m_Active = item.OpenDoc()
            m_Active.Selection = New Selection(item.Buf, first, last)
        End Sub

        ''' <summary>Selects Solution Explorer items by name (solution, project, item, or item path relative to the solution).</summary>
        Public Sub SelectItems(names As IEnumerable(Of String))
            Dim list As New List(Of Object)
            For Each n In names
                Dim o = m_Solution.Find(n.Trim())
                If o Is Nothing Then Throw New ArgumentException(n & " is not in the solution")
                list.Add(o)
            Next
            Selected = list.ToArray()
        End Sub

        ''' <summary>Runs a named command as the host does when its control is clicked.</summary>
        Public Sub ExecuteCommand(name As String)
            DirectCast(m_Commands.Item(name), Cmd).Exec()
        End Sub

        Friend Sub Closed(d As Doc)
            If m_Active Is d Then m_Active = Nothing
        End Sub

        ' ---- DTE2 ----

        Public ReadOnly Property Solution As EnvDTE.Solution Implements EnvDTE.DTE.Solution
            Get
                Return m_Solution
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As EnvDTE.Document Implements EnvDTE80.DTE2.ActiveDocument
            Get
                Return m_Active
            End Get
        End Property

        ''' <summary>The projects of the Solution Explorer selection, else the active document's project.</summary>
        Public ReadOnly Property ActiveSolutionProjects As Object Implements EnvDTE80.DTE2.ActiveSolutionProjects
            Get
                Dim list As New List(Of Object)
                For Each o In Selected
                    Dim p = If(TypeOf o Is Item, DirectCast(o, Item).ContainingProject, TryCast(o, Project))
                    If p IsNot Nothing AndAlso Not list.Contains(p) Then list.Add(p)
                Next
                If list.Count = 0 AndAlso m_Active IsNot Nothing Then list.Add(m_Active.ProjectItem.ContainingProject)
                Return list.ToArray()
            End Get
        End Property

        Public ReadOnly Property CommandBars As Object Implements EnvDTE80.DTE2.CommandBars
            Get
                Return Bars
            End Get
        End Property

        Public ReadOnly Property Commands As EnvDTE.Commands Implements EnvDTE80.DTE2.Commands
            Get
                Return m_Commands
            End Get
        End Property

        ''' <summary>Editor settings: TextEditor/Basic, CSharp, HTML, XML, CSS and FontsAndColors/TextEditor; others throw (not installed).</summary>
        Public ReadOnly Property Properties(Category As String, Page As String) As EnvDTE.Properties Implements EnvDTE80.DTE2.Properties
            Get
                Dim p As Props = Nothing
                If Not m_Pages.TryGetValue(Category & "/" & Page, p) Then Throw New ArgumentException("No options page " & Category & "/" & Page)
                Return p
            End Get
        End Property

        Public ReadOnly Property SelectedItems As EnvDTE.SelectedItems Implements EnvDTE80.DTE2.SelectedItems
            Get
                Dim s As New SelItems
                For Each o In Selected
                    s.List.Add(New SelItem With {.Project = TryCast(o, Project), .ProjectItem = TryCast(o, Item), .Collection = s})
                Next
                Return s
            End Get
        End Property

        ''' <summary>
        ''' Fixed to 9.0 whatever runs the code; Visual Studio reports its own version.
        ''' </summary>
        Public ReadOnly Property Version As String = "9.0" Implements EnvDTE80.DTE2.Version

        Public ReadOnly Property Windows As EnvDTE.WindowCollection Implements EnvDTE80.DTE2.Windows
            Get
                Return m_Windows
            End Get
        End Property
    End Class

    Public Class AddIn
        Implements EnvDTE.AddIn
        ''' <summary>The add-in's object, which receives Exec.</summary>
        Public ReadOnly [Object] As Object

        Public Sub New(progID As String, addInObject As Object)
            Me.ProgID = progID
            [Object] = addInObject
        End Sub

        Public ReadOnly Property ProgID As String Implements EnvDTE.AddIn.ProgID
    End Class

    ' ---- solution, projects, items ----

    Public Class Solution
        Implements EnvDTE80.Solution2
        Public ReadOnly Dte As Dte
        Public ReadOnly Property Name As String
        Private ReadOnly m_Projects As New Projects

        ''' <summary>Reads the .sln's Project lines; each project file is read from disk. Paths are handed out '\'-separated, as the host does.</summary>
        Public Sub New(dte As Dte, path As String)
            Me.Dte = dte
            FullName = path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            Name = IO.Path.GetFileNameWithoutExtension(path)
            Dim re As New Text.RegularExpressions.Regex("^Project\(""\{([^}]+)\}""\)\s*=\s*""([^""]*)""\s*,\s*""([^""]*)""")
            For Each line In IO.File.ReadAllLines(path)
                Dim m = re.Match(line)
                If Not m.Success Then Continue For
                Dim unique = m.Groups(3).Value.Replace("\"c, IO.Path.DirectorySeparatorChar)
                m_Projects.List.Add(New Project(Me, m.Groups(1).Value, m.Groups(2).Value, IO.Path.Combine(IO.Path.GetDirectoryName(path), unique), unique))
            Next
        End Sub

        ''' <summary>Solution, project or item by name, by path relative to the solution or by full path; Nothing if none.</summary>
        Public Function Find(name As String) As Object
            If String.Equals(name, Me.Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(name, IO.Path.GetFileName(FullName), StringComparison.OrdinalIgnoreCase) Then Return Me
            Dim rel = name.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Dim full1 = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(FullName), rel)), full2 = IO.Path.GetFullPath(rel)
            For Each p As Project In m_Projects.List
                If String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            For Each p As Project In m_Projects.List
                Dim found = p.Items.Find(Function(i) String.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase) OrElse
                                                     String.Equals(i.Path.TrimEnd(IO.Path.DirectorySeparatorChar), full1, StringComparison.OrdinalIgnoreCase) OrElse
                                                     String.Equals(i.Path.TrimEnd(IO.Path.DirectorySeparatorChar), full2, StringComparison.OrdinalIgnoreCase))
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Public ReadOnly Property FullName As String Implements EnvDTE.Solution.FullName

        Public ReadOnly Property Projects As EnvDTE.Projects Implements EnvDTE.Solution.Projects
            Get
                Return m_Projects
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements EnvDTE.Solution.Count
            Get
                Return m_Projects.List.Count
            End Get
        End Property

        Public ReadOnly Property IsOpen As Boolean = True Implements EnvDTE.Solution.IsOpen

        Public Function FindProjectItem(FileName As String) As EnvDTE.ProjectItem Implements EnvDTE.Solution.FindProjectItem
            Return TryCast(Find(FileName), Item)
        End Function
    End Class

    Public Class Projects
        Inherits Coll(Of EnvDTE.Project)
        Implements EnvDTE.Projects

        Public ReadOnly Property Count As Integer Implements EnvDTE.Projects.Count
            Get
                Return List.Count
            End Get
        End Property

        Public Function Item(index As Object) As EnvDTE.Project Implements EnvDTE.Projects.Item
            ' A string is matched against Name here, whereas Visual Studio's Projects.Item looks a
            ' project up by its UniqueName.
            Return Find(index, Function(p) p.Name)
        End Function
    End Class

    Public Class Project
        Implements EnvDTE.Project
        Public Const KindSolutionFolder As String = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}"
        Public ReadOnly Solution As Solution
        Public ReadOnly Items As New Items
        Private ReadOnly m_Props As New Props
        Private ReadOnly m_Object As New VsProject

        ''' <summary>Reads a classic project file: unconditioned properties, items with folders and DependentUpon nesting, references.</summary>
        Public Sub New(solution As Solution, typeGuid As String, name As String, path As String, uniqueName As String)
            Me.Solution = solution
            Me.Name = name
            Kind = "{" & typeGuid.ToUpperInvariant() & "}"
            If Kind = "{2150E333-8FDC-42A3-9474-1A3956D46DE8}" Then Kind = KindSolutionFolder : Return
            FullName = path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            Me.UniqueName = uniqueName.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            If Not IO.File.Exists(path) Then Return
            Dim dir = IO.Path.GetDirectoryName(path) & IO.Path.DirectorySeparatorChar
            Dim root = XDocument.Load(path).Root
            For Each g In root.Elements(root.Name.Namespace + "PropertyGroup").Where(Function(x) x.Attribute("Condition") Is Nothing)
                For Each p In g.Elements()
                    ' Only the first value of each name is kept, as raw text, whereas Visual
                    ' Studio evaluates the project file, lets a later definition override an
                    ' earlier one and gives some properties typed values.
                    If Not m_Props.Has(p.Name.LocalName) Then m_Props.Add(p.Name.LocalName, p.Value)
                Next
            Next
            m_Props.Add("FullPath", dir)
            m_Props.Add("FileName", IO.Path.GetFileName(path))
            m_Props.Add("LocalPath", dir)
            Dim byPath As New Dictionary(Of String, Item)(StringComparer.OrdinalIgnoreCase)
            Dim dependents As New List(Of KeyValuePair(Of Item, String))
            For Each el In root.Descendants()
                Dim include = CStr(el.Attribute("Include"))
                If include Is Nothing Then Continue For
                Dim rel = include.Replace("\"c, IO.Path.DirectorySeparatorChar).TrimEnd(IO.Path.DirectorySeparatorChar)
                Select Case el.Name.LocalName
                    Case "Compile", "Content", "None", "EmbeddedResource", "Folder"
                        Dim it = ItemAt(rel, dir, byPath, el.Name.LocalName = "Folder")
                        Dim parent = el.Elements(root.Name.Namespace + "DependentUpon").FirstOrDefault()
                        If parent IsNot Nothing Then dependents.Add(New KeyValuePair(Of Item, String)(it, IO.Path.Combine(IO.Path.GetDirectoryName(rel), parent.Value)))
                    Case "Reference", "ProjectReference", "COMReference"
                        m_Object.Refs.List.Add(New Ref(el, dir))
                End Select
            Next
            For Each d In dependents
                Dim parent As Item = Nothing
                If Not byPath.TryGetValue(d.Value, parent) Then Continue For
                d.Key.Collection.List.Remove(d.Key)
                parent.Children.List.Add(d.Key)
                d.Key.Collection = parent.Children
            Next
            Items.Sort()
        End Sub

        ''' <summary>The item of a path relative to the project, made with its folders on first use.</summary>
        Private Function ItemAt(rel As String, dir As String, byPath As Dictionary(Of String, Item), isFolder As Boolean) As Item
            Dim it As Item = Nothing
            If byPath.TryGetValue(rel, it) Then Return it
            Dim parentDir = IO.Path.GetDirectoryName(rel)
            Dim coll = If(parentDir = "", Items, ItemAt(parentDir, dir, byPath, True).Children)
            it = New Item(Me, IO.Path.Combine(dir, rel) & If(isFolder, IO.Path.DirectorySeparatorChar, ""), isFolder) With {.Collection = coll}
            coll.List.Add(it)
            byPath(rel) = it
            Return it
        End Function

        Public Property Name As String Implements EnvDTE.Project.Name
        Public ReadOnly Property FullName As String = "" Implements EnvDTE.Project.FullName
        Public ReadOnly Property UniqueName As String = "" Implements EnvDTE.Project.UniqueName
        Public ReadOnly Property Kind As String Implements EnvDTE.Project.Kind

        Public ReadOnly Property ProjectItems As EnvDTE.ProjectItems Implements EnvDTE.Project.ProjectItems
            Get
                Return Items
            End Get
        End Property

        Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE.Project.Properties
            Get
                Return m_Props
            End Get
        End Property

        Public ReadOnly Property [Object] As Object Implements EnvDTE.Project.Object
            Get
                Return m_Object
            End Get
        End Property

        Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Project.DTE
            Get
                Return Solution.Dte
            End Get
        End Property

        Friend ReadOnly Property RootNamespace As String
            Get
                Return If(m_Props.Has("RootNamespace"), CStr(m_Props.Item("RootNamespace").Value), "")
            End Get
        End Property
    End Class

    Public Class Items
        Inherits Coll(Of Item)
        Implements EnvDTE.ProjectItems

        ''' <summary>Folders first, then by name, as Solution Explorer shows them.</summary>
        Friend Sub Sort()
            List.Sort(Function(a, b) If(a.IsFolder <> b.IsFolder, If(a.IsFolder, -1, 1), String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase)))
            For Each i In List
                i.Children.Sort()
            Next
        End Sub

        Friend Overloads Function Find(match As Func(Of Item, Boolean)) As Item
            For Each i In List
                If match(i) Then Return i
                Dim found = i.Children.Find(match)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

    Public Class Item
        Implements EnvDTE.ProjectItem
        Public Const KindFile As String = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}"
        Public Const KindFolder As String = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}"
        Public ReadOnly Project As Project
        Public ReadOnly Path As String
        Public ReadOnly IsFolder As Boolean
        ''' <summary>Dependent files, or a folder's items.</summary>
        Public ReadOnly Children As New Items
        Private m_Buf As TextBuf
        Private m_Model As CodeModel
        Private m_Doc As Doc

        Public Sub New(project As Project, path As String, isFolder As Boolean)
            Me.Project = project
            Me.Path = path
            Me.IsFolder = isFolder
            Name = IO.Path.GetFileName(path.TrimEnd(IO.Path.DirectorySeparatorChar))
        End Sub

        ''' <summary>The file's text, read once.</summary>
        Public ReadOnly Property Buf As TextBuf
            Get
                If m_Buf Is Nothing Then m_Buf = New TextBuf(Path)
                Return m_Buf
            End Get
        End Property

        Friend Sub Closed()
            Project.Solution.Dte.Closed(m_Doc)
            m_Doc = Nothing
        End Sub

        ''' <summary>
        ''' Setting Name only changes this value; no file is renamed, unlike Visual Studio.
        ''' </summary>
        Public Property Name As String Implements EnvDTE.ProjectItem.Name

        Public ReadOnly Property FileCount As Short = 1 Implements EnvDTE.ProjectItem.FileCount

        Public ReadOnly Property FileNames(index As Short) As String Implements EnvDTE.ProjectItem.FileNames
            Get
                Return Path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            End Get
        End Property

        Public ReadOnly Property Kind As String Implements EnvDTE.ProjectItem.Kind
            Get
                Return If(IsFolder, KindFolder, KindFile)
            End Get
        End Property

        Public ReadOnly Property ProjectItems As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.ProjectItems
            Get
                Return Children
            End Get
        End Property

        ''' <summary>
        ''' Always Nothing in this stub, and solution folders here list no items, whereas in Visual
        ''' Studio the items of a solution folder give their projects through SubProject.
        ''' </summary>
        Public ReadOnly Property SubProject As EnvDTE.Project Implements EnvDTE.ProjectItem.SubProject

        Public ReadOnly Property ContainingProject As EnvDTE.Project Implements EnvDTE.ProjectItem.ContainingProject
            Get
                Return Project
            End Get
        End Property

        ''' <summary>The code model of a .vb or .cs file; Nothing for other items.</summary>
        Public ReadOnly Property FileCodeModel As EnvDTE.FileCodeModel Implements EnvDTE.ProjectItem.FileCodeModel
            Get
                Dim ext = IO.Path.GetExtension(Path).ToLowerInvariant()
                If m_Model Is Nothing AndAlso Not IsFolder AndAlso (ext = ".vb" OrElse ext = ".cs") Then m_Model = New CodeModel(Me, Buf, If(ext = ".vb", Project.RootNamespace, ""))
                Return m_Model
            End Get
        End Property

        ''' <summary>Nothing until the item is opened.</summary>
        Public ReadOnly Property Document As EnvDTE.Document Implements EnvDTE.ProjectItem.Document
            Get
                Return m_Doc
            End Get
        End Property

        Public Property Collection As Items

        Private ReadOnly Property ProjectItem_Collection As EnvDTE.ProjectItems Implements EnvDTE.ProjectItem.Collection
            Get
                Return Collection
            End Get
        End Property

        Public Function Open(Optional ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As EnvDTE.Window Implements EnvDTE.ProjectItem.Open
            If IsFolder Then Throw New InvalidOperationException(Name & " is a folder")
            If m_Doc Is Nothing Then m_Doc = New Doc(Me)
            Return New Win With {.Document = m_Doc}
        End Function

        Friend Function OpenDoc() As Doc
            Open()
            Return m_Doc
        End Function
    End Class

    Public Class Props
        Inherits Coll(Of Prop)
        Implements EnvDTE.Properties

        Public Sub Add(name As String, value As Object)
            List.Add(New Prop With {.Name = name, .Value = value})
        End Sub

        Public Function Has(name As String) As Boolean
            Return List.Exists(Function(p) String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Throws for an unknown name.</summary>
        Public Function Item(index As Object) As EnvDTE.Property Implements EnvDTE.Properties.Item
            Return Find(index, Function(p) p.Name)
        End Function
    End Class

    ''' <summary>A setting or project property; keeps what is written to it.</summary>
    Public Class Prop
        Implements EnvDTE.Property
        Public Property Name As String Implements EnvDTE.Property.Name
        ''' <summary>
        ''' A write is kept in memory only and never reaches the project file, unlike Visual Studio.
        ''' </summary>
        Public Property Value As Object Implements EnvDTE.Property.Value

        Public ReadOnly Property [Object] As Object Implements EnvDTE.Property.Object
            Get
                Return Value
            End Get
        End Property
    End Class

    ' ---- references ----

    Public Class VsProject
        Implements VSLangProj.VSProject
        Public ReadOnly Refs As New Refs

        Public ReadOnly Property References As VSLangProj.References Implements VSLangProj.VSProject.References
            Get
                Return Refs
            End Get
        End Property
    End Class

    Public Class Refs
        Inherits Coll(Of Ref)
        Implements VSLangProj.References
    End Class

    ''' <summary>A reference of the project file; a framework assembly is looked up beside the running mscorlib.</summary>
    Public Class Ref
        Implements VSLangProj.Reference
        Public Sub New(el As XElement, projectDir As String)
            Dim ns = el.Name.Namespace
            Dim include = CStr(el.Attribute("Include"))
            Select Case el.Name.LocalName
                Case "COMReference"
                    Type = VSLangProj.prjReferenceType.prjReferenceTypeActiveX
                    Name = include
                    MajorVersion = CInt(Val(CStr(el.Element(ns + "VersionMajor"))))
                    MinorVersion = CInt(Val(CStr(el.Element(ns + "VersionMinor"))))
                Case "ProjectReference"
                    Name = If(CStr(el.Element(ns + "Name")), IO.Path.GetFileNameWithoutExtension(include))
                    Path = IO.Path.GetFullPath(IO.Path.Combine(projectDir, include.Replace("\"c, IO.Path.DirectorySeparatorChar)))
                Case Else
                    Dim an As New Reflection.AssemblyName(include)
                    Name = an.Name
                    Dim hint = CStr(el.Element(ns + "HintPath"))
                    Path = If(hint Is Nothing, IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Object).Assembly.Location), Name & ".dll"),
                              IO.Path.GetFullPath(IO.Path.Combine(projectDir, hint.Replace("\"c, IO.Path.DirectorySeparatorChar))))
                    If IO.File.Exists(Path) Then an = Reflection.AssemblyName.GetAssemblyName(Path) Else If hint Is Nothing Then Path = ""
                    If an.Version IsNot Nothing Then
                        MajorVersion = an.Version.Major : MinorVersion = an.Version.Minor : BuildNumber = an.Version.Build : RevisionNumber = an.Version.Revision
                    End If
            End Select
        End Sub

        Public ReadOnly Property Type As VSLangProj.prjReferenceType Implements VSLangProj.Reference.Type
        Public ReadOnly Property Name As String Implements VSLangProj.Reference.Name
        Public ReadOnly Property Path As String = "" Implements VSLangProj.Reference.Path

        Public ReadOnly Property MajorVersion As Integer Implements VSLangProj.Reference.MajorVersion
        Public ReadOnly Property MinorVersion As Integer Implements VSLangProj.Reference.MinorVersion
        Public ReadOnly Property BuildNumber As Integer Implements VSLangProj.Reference.BuildNumber
        Public ReadOnly Property RevisionNumber As Integer Implements VSLangProj.Reference.RevisionNumber
    End Class

    ' ---- documents and windows ----

    Public Class Doc
        Implements EnvDTE.Document
        Public ReadOnly Item As Item
        ''' <summary>Set by the start for the active document; an opened document has its caret on line 1.</summary>
        Public Selection As Selection

        Public Sub New(item As Item)
            Me.Item = item
            Selection = New Selection(item.Buf, 1, 0)
        End Sub

        Public ReadOnly Property FullName As String Implements EnvDTE.Document.FullName
            Get
                Return Item.Path.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            End Get
        End Property

        Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.Document.ProjectItem
            Get
                Return Item
            End Get
        End Property

        Private ReadOnly Property Document_Selection As Object Implements EnvDTE.Document.Selection
            Get
                Return Selection
            End Get
        End Property

        ''' <summary>"TextDocument" and "" give the text document; other kinds Nothing.</summary>
        Public Function [Object](Optional ModelKind As String = "") As Object Implements EnvDTE.Document.Object
            Return If(ModelKind = "" OrElse ModelKind = "TextDocument", New TextDoc(Item.Buf), Nothing)
        End Function

        ''' <summary>
        ''' Always True here, unlike Visual Studio, where it becomes False once the document's text
        ''' changes.
        ''' </summary>
        Public ReadOnly Property Saved As Boolean = True Implements EnvDTE.Document.Saved
    End Class

    ''' <summary>A document window, or the Solution Explorer (Object = its UIHierarchy).</summary>
    Public Class Win
        Implements EnvDTE.Window
        Public Property [Object] As Object Implements EnvDTE.Window.Object
        Public Property Document As EnvDTE.Document Implements EnvDTE.Window.Document
        Public Property Visible As Boolean = True Implements EnvDTE.Window.Visible

        ''' <summary>
        ''' SaveChanges is ignored and nothing is written to disk; the item keeps its buffer, so
        ''' reopening it shows the same text.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As EnvDTE.vsSaveChanges = EnvDTE.vsSaveChanges.vsSaveChangesNo) Implements EnvDTE.Window.Close
            If Document IsNot Nothing Then DirectCast(Document, Doc).Item.Closed()
        End Sub
    End Class

    Public Class WindowSet
        Implements EnvDTE.WindowCollection
        Public Explorer As Win

        ''' <summary>Only the Solution Explorer is served.</summary>
        Public Function Item(index As Object) As EnvDTE.Window Implements EnvDTE.WindowCollection.Item
            If String.Equals(CStr(index), Dte.SolutionExplorerWindow, StringComparison.OrdinalIgnoreCase) Then Return Explorer
            Throw New ArgumentException("No window " & CStr(index))
        End Function
    End Class

    Public Class Explorer
        Implements EnvDTE.UIHierarchy
        Private ReadOnly m_Dte As Dte

        Public Sub New(dte As Dte)
            m_Dte = dte
        End Sub

        Public ReadOnly Property SelectedItems As Object Implements EnvDTE.UIHierarchy.SelectedItems
            Get
                Return m_Dte.Selected.Select(Function(o) New HierItem(o)).ToArray()
            End Get
        End Property

        Public ReadOnly Property UIHierarchyItems As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchy.UIHierarchyItems
            Get
                Throw New NotSupportedException("Not served by the stand-in")
            End Get
        End Property

        Public Function GetItem(Names As String) As EnvDTE.UIHierarchyItem Implements EnvDTE.UIHierarchy.GetItem
            Throw New NotSupportedException("Not served by the stand-in")
        End Function
    End Class

    Public Class HierItem
        Implements EnvDTE.UIHierarchyItem
        Private ReadOnly m_Object As Object

        Public Sub New(o As Object)
            m_Object = o
        End Sub

        Public ReadOnly Property Name As String Implements EnvDTE.UIHierarchyItem.Name
            Get
                Return CStr(CallByName(m_Object, "Name", CallType.Get))
            End Get
        End Property

        Public ReadOnly Property [Object] As Object Implements EnvDTE.UIHierarchyItem.Object
            Get
                Return m_Object
            End Get
        End Property

        Public ReadOnly Property UIHierarchyItems As EnvDTE.UIHierarchyItems Implements EnvDTE.UIHierarchyItem.UIHierarchyItems
            Get
                Throw New NotSupportedException("Not served by the stand-in")
            End Get
        End Property
    End Class

    Public Class SelItems
        Inherits Coll(Of SelItem)
        Implements EnvDTE.SelectedItems

        Public ReadOnly Property Count As Integer Implements EnvDTE.SelectedItems.Count
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property MultiSelect As Boolean Implements EnvDTE.SelectedItems.MultiSelect
            Get
                Return List.Count > 1
            End Get
        End Property

        Public Function Item(index As Object) As EnvDTE.SelectedItem Implements EnvDTE.SelectedItems.Item
            Return List(CInt(index) - 1)
        End Function
    End Class

    Public Class SelItem
        Implements EnvDTE.SelectedItem
        Public Property Project As EnvDTE.Project Implements EnvDTE.SelectedItem.Project
        Public Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.SelectedItem.ProjectItem
        Public Property Collection As EnvDTE.SelectedItems Implements EnvDTE.SelectedItem.Collection
    End Class

    ' ---- editor colours ----

    ''' <summary>The editor's default display items (Visual Studio 2008 colours).</summary>
    Public Class ColorItems
        Inherits Coll(Of ColorItem)
        Implements EnvDTE.FontsAndColorsItems

        Public Sub New()
            For Each d In {"Plain Text|0,0,0", "Comment|0,128,0", "Keyword|0,0,255", "String|163,21,21", "Identifier|0,0,0", "Number|0,0,0",
                           "Operator|0,0,0", "Preprocessor Keyword|0,0,255", "XML Doc Comment|0,128,0", "XML Doc Tag|128,128,128",
                           "HTML Element Name|163,21,21", "HTML Attribute Name|255,0,0", "HTML Attribute Value|0,0,255", "HTML Comment|0,128,0",
                           "HTML Tag Delimiter|0,0,255", "CSS Selector|128,0,0", "CSS Property Name|255,0,0", "CSS Property Value|0,0,255",
                           "CSS Comment|0,128,0", "XML Name|163,21,21", "XML Attribute|255,0,0", "XML Delimiter|0,0,255", "XML Comment|0,128,0"}
                Dim p = d.Split("|"c)
                Dim c = p(1).Split(","c)
                List.Add(New ColorItem With {.Name = p(0), .Foreground = CUInt(c(0)) Or CUInt(c(1)) << 8 Or CUInt(c(2)) << 16})
            Next
        End Sub
    End Class

    ''' <summary>Foreground is an OLE colour (&amp;H00BBGGRR).</summary>
    Public Class ColorItem
        Implements EnvDTE.ColorableItems
        Public Property Name As String Implements EnvDTE.ColorableItems.Name
        Public Property Foreground As UInteger Implements EnvDTE.ColorableItems.Foreground
        Public Property Bold As Boolean Implements EnvDTE.ColorableItems.Bold
    End Class
End Namespace
