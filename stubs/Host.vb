' Plain stand-in of the Visual Studio host's interfaces (Extensibility, EnvDTE, EnvDTE80, VSLangProj, CommandBars); the classes that serve them are in namespace VSHost (HostDte.vb, HostCodeModel.vb, HostCommandBars.vb).
' The host API surface that VSNETcodePrint2008 compiles against, declared as it is used.
' Deviation from the real PIAs, by design:
'  * the DTE.Windows collection type is NOT named "Windows". A type EnvDTE.Windows breaks
'    "Windows.Forms.*" in frmCustomSelection and clsCodeProcessor.OutputSourceCode.
'  * Code* interfaces inherit CodeElement/CodeType, as in the real objects, which implement both.
'  * vsIndentStyle.vsIndentStyleBlock is not in the real EnvDTE. The code uses it, and it must be 1.

Namespace Global.Extensibility
    Public Enum ext_ConnectMode
        ext_cm_AfterStartup = 0     ' used: builds menu/toolbar
        ext_cm_Startup = 1          ' used: builds menu/toolbar
        ext_cm_External = 2
        ext_cm_CommandLine = 3
        ext_cm_Solution = 4
        ext_cm_UISetup = 5
    End Enum
    Public Enum ext_DisconnectMode
        ext_dm_HostShutdown = 0
        ext_dm_UserClosed = 1
        ext_dm_UISetupComplete = 2
        ext_dm_SolutionClosed = 3
    End Enum
    Public Interface IDTExtensibility2   ' implemented by Connect
        Sub OnConnection(ByVal Application As Object, ByVal ConnectMode As ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array)
        Sub OnDisconnection(ByVal RemoveMode As ext_DisconnectMode, ByRef custom As System.Array)
        Sub OnAddInsUpdate(ByRef custom As System.Array)
        Sub OnStartupComplete(ByRef custom As System.Array)
        Sub OnBeginShutdown(ByRef custom As System.Array)
    End Interface
End Namespace

Namespace Global.EnvDTE
    Public Enum vsCMElement   ' names AND values as in EnvDTE; ToString() names are used as keys
        vsCMElementOther = 0
        vsCMElementClass = 1
        vsCMElementFunction = 2
        vsCMElementVariable = 3
        vsCMElementProperty = 4
        vsCMElementNamespace = 5
        vsCMElementParameter = 6
        vsCMElementAttribute = 7
        vsCMElementInterface = 8
        vsCMElementDelegate = 9
        vsCMElementEnum = 10
        vsCMElementStruct = 11
        vsCMElementUnion = 12
        vsCMElementLocalDeclStmt = 13
        vsCMElementFunctionInvokeStmt = 14
        vsCMElementPropertySetStmt = 15
        vsCMElementAssignmentStmt = 16
        vsCMElementInheritsStmt = 17
        vsCMElementImplementsStmt = 18
        vsCMElementOptionStmt = 19
        vsCMElementVBAttributeStmt = 20
        vsCMElementVBAttributeGroup = 21
        vsCMElementEventsDeclaration = 22
        vsCMElementUDTDecl = 23
        vsCMElementDeclareDecl = 24
        vsCMElementDefineStmt = 25
        vsCMElementTypeDef = 26
        vsCMElementIncludeStmt = 27
        vsCMElementUsingStmt = 28
        vsCMElementMacro = 29
        vsCMElementMap = 30
        vsCMElementIDLImport = 31
        vsCMElementIDLImportLib = 32
        vsCMElementIDLCoClass = 33
        vsCMElementIDLLibrary = 34
        vsCMElementImportStmt = 35
        vsCMElementMapEntry = 36
        vsCMElementVCBase = 37
        vsCMElementEvent = 38
        vsCMElementModule = 39
    End Enum
    Public Enum vsCMPart
        vsCMPartName = 1
        vsCMPartAttributes = 2
        vsCMPartHeader = 4
        vsCMPartHeaderWithAttributes = 6   ' used
        vsCMPartWhole = 8                  ' used
        vsCMPartWholeWithAttributes = 10   ' used
        vsCMPartBody = 16                  ' used
        vsCMPartNavigate = 32
        vsCMPartAttributesWithDelimiter = 68
        vsCMPartBodyWithDelimiter = 80
    End Enum
    Public Enum vsIndentStyle   ' must equal Main.enIndentStyle NONE/BLOCK/SMART = 0/1/2
        vsIndentStyleNone = 0
        vsIndentStyleDefault = 1
        vsIndentStyleBlock = 1      ' NOT in real EnvDTE; used by frmOptions.IndentStyleChanged etc.
        vsIndentStyleSmart = 2
    End Enum
    Public Enum vsSaveChanges
        vsSaveChangesYes = 1
        vsSaveChangesNo = 2
        vsSaveChangesPrompt = 3
    End Enum
    <System.Flags()> Public Enum vsCommandStatus
        vsCommandStatusUnsupported = 0
        vsCommandStatusSupported = 1
        vsCommandStatusEnabled = 2
        vsCommandStatusLatched = 4
        vsCommandStatusNinched = 8
        vsCommandStatusInvisible = 16
    End Enum
    Public Enum vsCommandExecOption
        vsCommandExecOptionDoDefault = 0
        vsCommandExecOptionPromptUser = 1
        vsCommandExecOptionDoNotPromptUser = 2
        vsCommandExecOptionShowHelp = 3
    End Enum
    Public Enum vsCommandStatusTextWanted
        vsCommandStatusTextWantedNone = 0
        vsCommandStatusTextWantedName = 1
        vsCommandStatusTextWantedStatus = 2
    End Enum
    Public MustInherit Class Constants
        Public Const vsProjectItemKindMisc As String = "{66A2671F-8FB5-11D2-AA7E-00C04F688DDE}"
        Public Const vsProjectItemKindPhysicalFile As String = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}"
        Public Const vsWindowKindOutput As String = "{34E76E81-EE4A-11D0-AE2E-00A0C90FFFC3}"
        Public Const vsViewKindPrimary As String = "{00000000-0000-0000-0000-000000000000}"
    End Class

    Public Interface IDTCommandTarget   ' implemented by Connect
        Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As vsCommandStatusTextWanted, ByRef StatusOption As vsCommandStatus, ByRef CommandText As Object)
        Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef Handled As Boolean)
    End Interface

    ''' <summary>
    ''' The EnvDTE DTE interface itself declares ActiveDocument, Commands, Windows and the rest; in
    ''' this stub those exist only on DTE2, so code typed as DTE reaches nothing but Solution.
    ''' </summary>
    Public Interface DTE                 ' reached only as Project.DTE
        ReadOnly Property Solution As Solution
    End Interface
    Public Interface AddIn
        ReadOnly Property ProgID As String
    End Interface
    Public Interface Command
        Function AddControl(ByVal Owner As Object, Optional ByVal Position As Integer = 1) As Object
    End Interface
    Public Interface Commands
        Function Item(ByVal index As Object, Optional ByVal ID As Integer = -1) As Command
        Function AddNamedCommand(ByVal AddInInstance As AddIn, ByVal Name As String, ByVal ButtonText As String, ByVal Tooltip As String, ByVal MSOButton As Boolean, Optional ByVal Bitmap As Integer = 0, Optional ByRef ContextUIGUIDs As Object() = Nothing, Optional ByVal vsCommandDisabledFlagsValue As Integer = 16) As Command
    End Interface
    Public Interface Solution
        ReadOnly Property FullName As String
        ReadOnly Property Projects As Projects
        ReadOnly Property Count As Integer          ' read through Solution2
        ReadOnly Property IsOpen As Boolean         ' read through Solution2
        Function FindProjectItem(ByVal FileName As String) As ProjectItem   ' dead code only
    End Interface
    Public Interface Projects
        Inherits System.Collections.IEnumerable     ' yields Project
        ReadOnly Property Count As Integer
        Function Item(ByVal index As Object) As Project   ' 1-based Integer index
    End Interface
    Public Interface Project
        Property Name As String                     ' only read
        ReadOnly Property FullName As String
        ReadOnly Property UniqueName As String
        ReadOnly Property Kind As String
        ReadOnly Property ProjectItems As ProjectItems
        ReadOnly Property Properties As Properties
        ReadOnly Property [Object] As Object        ' cast to VSLangProj.VSProject
        ReadOnly Property DTE As DTE
    End Interface
    Public Interface ProjectItems
        Inherits System.Collections.IEnumerable     ' yields ProjectItem; only enumerated
    End Interface
    Public Interface ProjectItem
        Property Name As String                     ' only read
        ReadOnly Property FileCount As Short
        ReadOnly Property FileNames(ByVal index As Short) As String   ' called with 0 (and 0..FileCount-1)
        ReadOnly Property Kind As String
        ReadOnly Property ProjectItems As ProjectItems
        ReadOnly Property SubProject As Project
        ReadOnly Property ContainingProject As Project
        ReadOnly Property FileCodeModel As FileCodeModel
        ReadOnly Property Document As Document
        ReadOnly Property Collection As ProjectItems
        Function Open(Optional ByVal ViewKind As String = "{00000000-0000-0000-0000-000000000000}") As Window
    End Interface
    Public Interface Properties
        Inherits System.Collections.IEnumerable     ' yields Property
        Function Item(ByVal index As Object) As [Property]
    End Interface
    Public Interface [Property]
        ReadOnly Property Name As String
        Property Value As Object                    ' get and set
        ReadOnly Property [Object] As Object        ' FontsAndColorsItems
    End Interface
    Public Interface Document
        ReadOnly Property FullName As String
        ReadOnly Property ProjectItem As ProjectItem
        ReadOnly Property Selection As Object       ' cast to TextSelection
        Function [Object](Optional ByVal ModelKind As String = "") As Object   ' "TextDocument" / ""
        ReadOnly Property Saved As Boolean
    End Interface
    Public Interface TextDocument
        ReadOnly Property StartPoint As TextPoint
        ReadOnly Property EndPoint As TextPoint
    End Interface
    Public Interface TextPoint
        ReadOnly Property Line As Integer
        Function CreateEditPoint() As EditPoint
    End Interface
    Public Interface VirtualPoint
        Inherits TextPoint
    End Interface
    Public Interface EditPoint
        Inherits TextPoint
        Function GetLines(ByVal Start As Integer, ByVal ExclusiveEnd As Integer) As String
        Sub StartOfDocument()
        Sub EndOfDocument()
        Sub MoveToPoint(ByVal Point As TextPoint, Optional ByVal Extend As Boolean = False)
        Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer, Optional ByVal Extend As Boolean = False)
    End Interface
    Public Interface TextSelection
        ReadOnly Property ActivePoint As VirtualPoint
        ReadOnly Property TopPoint As VirtualPoint
        Property Text As String                     ' only read
    End Interface
    Public Interface FileCodeModel
        ReadOnly Property Language As String
        ReadOnly Property CodeElements As CodeElements
        Function CodeElementFromPoint(ByVal Point As TextPoint, ByVal Scope As vsCMElement) As CodeElement
    End Interface
    Public Interface CodeElements
        Inherits System.Collections.IEnumerable     ' yields CodeElement (CodeParameter for .Parameters)
        ReadOnly Property Count As Integer
        Function Item(ByVal index As Object) As CodeElement   ' called with 1
    End Interface
    Public Interface CodeElement
        Property Name As String                     ' only read
        ReadOnly Property FullName As String
        ReadOnly Property Kind As vsCMElement
        ReadOnly Property IsCodeType As Boolean
        ReadOnly Property Language As String
        ReadOnly Property StartPoint As TextPoint
        ReadOnly Property EndPoint As TextPoint
        ReadOnly Property ProjectItem As ProjectItem
        Function GetStartPoint(Optional ByVal Part As vsCMPart = vsCMPart.vsCMPartWholeWithAttributes) As TextPoint
        Function GetEndPoint(Optional ByVal Part As vsCMPart = vsCMPart.vsCMPartWholeWithAttributes) As TextPoint
    End Interface
    Public Interface CodeNamespace
        Inherits CodeElement
        ReadOnly Property Members As CodeElements
    End Interface
    Public Interface CodeType
        Inherits CodeElement
        ReadOnly Property Members As CodeElements
    End Interface
    Public Interface CodeClass                    ' also VB Module (Kind = vsCMElementModule)
        Inherits CodeType
    End Interface
    Public Interface CodeStruct
        Inherits CodeType
    End Interface
    Public Interface CodeInterface
        Inherits CodeType
    End Interface
    Public Interface CodeEnum                     ' TypeOf only
        Inherits CodeType
    End Interface
    Public Interface CodeDelegate
        Inherits CodeType
    End Interface
    Public Interface CodeFunction
        Inherits CodeElement
        ReadOnly Property Parameters As CodeElements
    End Interface
    Public Interface CodeProperty
        Inherits CodeElement
    End Interface
    Public Interface CodeParameter
        Inherits CodeElement
        Property Type As CodeTypeRef                ' only read
    End Interface
    Public Interface CodeTypeRef
        ReadOnly Property AsString As String
    End Interface
    Public Interface Window
        ReadOnly Property [Object] As Object        ' UIHierarchy (Solution Explorer) / OutputWindow
        ReadOnly Property Document As Document
        Property Visible As Boolean                 ' set; dead code only
        Sub Close(Optional ByVal SaveChanges As vsSaveChanges = vsSaveChanges.vsSaveChangesNo)
    End Interface
    ''' <summary>
    ''' The real collection also exposes Count and enumeration; this stub offers only Item, so the
    ''' windows cannot be looped over or counted through it.
    ''' </summary>
    Public Interface WindowCollection             ' type of DTE2.Windows; never named in the code
        Function Item(ByVal index As Object) As Window
    End Interface
    Public Interface SelectedItems
        Inherits System.Collections.IEnumerable     ' yields SelectedItem
        ReadOnly Property Count As Integer          ' dead code only
        ReadOnly Property MultiSelect As Boolean    ' dead code only
        Function Item(ByVal index As Object) As SelectedItem   ' dead code only
    End Interface
    Public Interface SelectedItem
        ReadOnly Property Project As Project        ' dead code only
        ReadOnly Property ProjectItem As ProjectItem
        ReadOnly Property Collection As SelectedItems   ' dead code only
    End Interface
    Public Interface UIHierarchy
        ReadOnly Property SelectedItems As Object   ' Array of UIHierarchyItem
        ReadOnly Property UIHierarchyItems As UIHierarchyItems   ' dead code only
        Function GetItem(ByVal Names As String) As UIHierarchyItem   ' dead code only
    End Interface
    Public Interface UIHierarchyItem
        ReadOnly Property Name As String            ' dead code only
        ReadOnly Property [Object] As Object        ' Solution / Project / ProjectItem
        ReadOnly Property UIHierarchyItems As UIHierarchyItems   ' dead code only
    End Interface
    Public Interface UIHierarchyItems             ' dead code only
        Inherits System.Collections.IEnumerable
    End Interface
    Public Interface OutputWindow                 ' dead code only (clsCodeProcessor.GetOutputWindowPane)
        ReadOnly Property OutputWindowPanes As OutputWindowPanes
    End Interface
    Public Interface OutputWindowPanes            ' dead code only
        Function Item(ByVal index As Object) As OutputWindowPane
        Function Add(ByVal Name As String) As OutputWindowPane
    End Interface
    Public Interface OutputWindowPane             ' dead code only
        Sub Clear()
        Sub OutputString(ByVal Text As String)
        Sub Activate()
    End Interface
    ''' <summary>
    ''' The EnvDTE SolutionEvents interface declares events such as Opened and AfterClosing; here it
    ''' declares none, so a Handles clause on any of them would not compile against this stub.
    ''' </summary>
    Public Interface SolutionEvents               ' WithEvents field type only, no events wired
    End Interface
    ''' <summary>
    ''' The EnvDTE ProjectItemsEvents interface declares ItemAdded, ItemRemoved and ItemRenamed;
    ''' this stub declares no events, so no handler can be bound to it.
    ''' </summary>
    Public Interface ProjectItemsEvents           ' WithEvents field type only, no events wired
    End Interface
    ''' <summary>
    ''' The EnvDTE collection also has Count and an indexed Item; this stub can only be enumerated,
    ''' so a colour item must be found by looping and comparing Name.
    ''' </summary>
    Public Interface FontsAndColorsItems
        Inherits System.Collections.IEnumerable     ' yields ColorableItems
    End Interface
    Public Interface ColorableItems
        ReadOnly Property Name As String
        Property Foreground As UInteger             ' only read
        Property Bold As Boolean                    ' only read
    End Interface
End Namespace

Namespace Global.EnvDTE80
    Public Interface DTE2
        Inherits Global.EnvDTE.DTE                  ' Solution
        ReadOnly Property ActiveDocument As Global.EnvDTE.Document
        ReadOnly Property ActiveSolutionProjects As Object      ' Array of Project
        ReadOnly Property CommandBars As Object                 ' a CommandBars; indexed late-bound ("MenuBar")
        ReadOnly Property Commands As Global.EnvDTE.Commands
        ReadOnly Property Properties(ByVal Category As String, ByVal Page As String) As Global.EnvDTE.Properties
        ReadOnly Property SelectedItems As Global.EnvDTE.SelectedItems
        ReadOnly Property Version As String
        ReadOnly Property Windows As Global.EnvDTE.WindowCollection
    End Interface
    ''' <summary>
    ''' EnvDTE80.Solution2 adds members such as AddSolutionFolder to Solution; this stub adds none,
    ''' so only the inherited Solution members are reachable through it.
    ''' </summary>
    Public Interface Solution2                    ' the DTE2.Solution object must implement it
        Inherits Global.EnvDTE.Solution
    End Interface
End Namespace

Namespace Global.VSLangProj
    Public Enum prjReferenceType
        prjReferenceTypeAssembly = 0
        prjReferenceTypeActiveX = 1
    End Enum
    ''' <summary>
    ''' The VSLangProj VSProject interface also exposes Imports, Project, DTE and more; this stub
    ''' keeps only References.
    ''' </summary>
    Public Interface VSProject
        ReadOnly Property References As References
    End Interface
    ''' <summary>
    ''' The VSLangProj interface exposes ProjectItem, ContainingProject and DTE; this stub declares
    ''' no members at all, so a variable of this type can be declared but not used.
    ''' </summary>
    Public Interface VSProjectItem                ' declared local only (clsCodeProcessor.getCurrentProject)
    End Interface
    Public Interface References
        Inherits System.Collections.IEnumerable     ' yields Reference
    End Interface
    Public Interface Reference
        ReadOnly Property Type As prjReferenceType
        ReadOnly Property Name As String
        ReadOnly Property MajorVersion As Integer
        ReadOnly Property MinorVersion As Integer
        ReadOnly Property BuildNumber As Integer
        ReadOnly Property RevisionNumber As Integer
        ReadOnly Property Path As String
    End Interface
End Namespace

Namespace Global.Microsoft.VisualStudio.CommandBars
    Public Enum MsoBarPosition   ' values persisted in Options.xml (Options/Toolbar/Position)
        msoBarLeft = 0
        msoBarTop = 1
        msoBarRight = 2
        msoBarBottom = 3
        msoBarFloating = 4
        msoBarPopup = 5
        msoBarMenuBar = 6
    End Enum
    ''' <summary>
    ''' Only six of the Office MsoControlType members appear here; the real enum has many more, such
    ''' as msoControlLabel, which this stub cannot express.
    ''' </summary>
    Public Enum MsoControlType
        msoControlCustom = 0
        msoControlButton = 1
        msoControlEdit = 2
        msoControlDropdown = 3
        msoControlComboBox = 4   ' used
        msoControlPopup = 10     ' used
    End Enum
    Public Enum MsoButtonStyle
        msoButtonAutomatic = 0
        msoButtonIcon = 1
        msoButtonCaption = 2
        msoButtonIconAndCaption = 3   ' used
    End Enum
    Public Enum MsoComboStyle
        msoComboNormal = 0       ' used
        msoComboLabel = 1
    End Enum
    Public Interface CommandBars
        Inherits System.Collections.IEnumerable     ' yields CommandBar
        ' Without this default member, cmdBarObj("MenuBar") (Connect.EnableMenu) still compiles
        ' (late-bound). The runtime class must then have a Default Item anyway.
        Default ReadOnly Property Item(ByVal Index As Object) As CommandBar
        Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal MenuBar As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBar
    End Interface
    ''' <summary>
    ''' The Office CommandBar interface also exposes Index, Type, Width, Height and more; this stub
    ''' keeps only the members listed, so any other member reached late-bound fails at run time.
    ''' </summary>
    Public Interface CommandBar
        Property Name As String
        Sub Delete()
        Property Position As MsoBarPosition
        Property RowIndex As Integer
        Property Left As Integer
        Property Top As Integer
        ReadOnly Property Controls As CommandBarControls
        Property Visible As Boolean
        Property Enabled As Boolean
    End Interface
    Public Interface CommandBarControls
        Inherits System.Collections.IEnumerable     ' yields CommandBarControl
        ReadOnly Property Count As Integer
        Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing, Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
    End Interface
    ''' <summary>
    ''' The Office CommandBarControl interface also carries Tag, TooltipText, Index, Execute and
    ''' more; through this stub only the listed members can be set or read early-bound.
    ''' </summary>
    Public Interface CommandBarControl
        Property Caption As String
        Property Visible As Boolean
        Property Enabled As Boolean
        Property BeginGroup As Boolean              ' set through Button/Popup
        Property Parameter As String                ' set through Button/Popup
        Sub Delete(Optional ByVal Temporary As Object = Nothing)
    End Interface
    Public Interface CommandBarButton
        Inherits CommandBarControl
        Property Style As MsoButtonStyle
        Property FaceId As Integer
    End Interface
    ''' <summary>
    ''' The Office popup's CommandBar property and its Controls both give the popup's submenu; here
    ''' the two are declared separately, so the serving class must keep them pointing at the same
    ''' set of controls.
    ''' </summary>
    Public Interface CommandBarPopup
        Inherits CommandBarControl
        ReadOnly Property CommandBar As CommandBar
        ReadOnly Property Controls As CommandBarControls
    End Interface
    Public Interface CommandBarComboBox
        Inherits CommandBarControl
        Event Change(ByVal Ctrl As CommandBarComboBox)   ' handled: Connect.oPrintWhat_Change
        Property Style As MsoComboStyle
        Sub AddItem(ByVal Text As String, Optional ByVal Index As Object = Nothing)
        Property TooltipText As String
        Property DropDownWidth As Integer
        Property Width As Integer
        Property ListIndex As Integer
        Property Text As String                     ' only read
    End Interface
End Namespace
