' Connects the add-in to the Visual Studio automation model and builds its user interface.
' OnConnection loads message texts, tag preferences and options in that order, then probes which
' language editors exist and checks the stored registration codes. On startup connections it
' builds a toolbar and a menu whose entries are named commands owned by the add-in. Visual Studio
' sends each of those commands to Exec, which hands it to HandleMenuClick. That method decodes the
' command name into an output action and a scope, stores the scope in
' g_objOptions.General.PrintWhat and calls g_objCodeProcessor. Shared globals such as
' g_objOptions, g_objToolbar and g_frmOptions tie CreateToolbar, RemoveToolbar and the options
' save on disconnection together, and Option Compare Text makes string = and Select Case
' comparisons here case-insensitive.
Option Compare Text

Imports VSLangProj
Imports Microsoft.VisualStudio.CommandBars
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

''' <summary>
''' Acts as the add-in's connection object. IDTExtensibility2 drives load and unload, and
''' IDTCommandTarget sends the named commands created by AddMenuEntry back to Exec and QueryStatus.
''' </summary>
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    Implements EnvDTE.IDTCommandTarget
    Implements IDisposable

    ''' <summary>
    ''' Copied into g_ProductDisplayName by OnConnection; the shown code does not use it as a
    ''' command name.
    ''' </summary>
    Const MY_COMMAND_NAME As String = "VS.NETcodePrint"
    Private m_CodeWindowCommandBarControl As CommandBarControl
    ''' <summary>
    ''' Passed as the first argument to every g_objTrace.SetContext call, so trace lines name this
    ''' class.
    ''' </summary>
    Const COMPONENT_NAME As String = "clsConnect"
    ''' <summary>
    ''' Table filled by CreateMenu: 51 rows by 5 columns, because VB array bounds are inclusive. The
    ''' columns are level, caption, command name, divider flag and face id. The current table fills
    ''' at most 46 rows (33 in the macros IDE); more than 51 rows would throw inside CreateMenu's
    ''' Try and make it return False.
    ''' </summary>
    Private m_Menu(50, 4) As String
    ''' <summary>
    ''' WithEvents, so the RegisteredKey and RegisteredProductCode handlers below fire; Chabi
    ''' assigns it only for the length of one check.
    ''' </summary>
    Private WithEvents CheckRegistration As clsChabiWala

    ''' <summary>
    ''' Written by the RegisteredKey handler and cleared by getProductCode before each check.
    ''' </summary>
    Private m_RegisteredCode As String
    Private m_RegisteredVersion As String
    Private m_RegisteredUser As String
    Private m_ApplicationTampered As Boolean

    ''' <summary>
    ''' Filled by the RegisteredProductCode event while Chabi runs, then read back by getProductCode
    ''' as its result.
    ''' </summary>
    Private m_ProductCode As en_PRODUCT_CODES

    ''' <summary>
    ''' The DTE and AddIn objects handed to OnConnection; OnConnection also copies the same objects
    ''' into several globals that other code reads.
    ''' </summary>
    Private m_ApplicationObject As EnvDTE80.DTE2
    Private m_AddInInstance As EnvDTE.AddIn
    ''' <summary>
    ''' The ShowToolbar menu button, captured by CreateMenu. Its FaceId shows the toolbar state: 990
    ''' when visible, 0 when hidden. It stays Nothing until CreateMenu has run.
    ''' </summary>
    Private m_cbbShowToolbar As CommandBarButton
    ''' <summary>
    ''' The add-in's top-level menu popup; RemoveAddinMenu deletes it, together with every entry
    ''' beneath it.
    ''' </summary>
    Private m_MyMenuCommandBarControl As CommandBarControl
    ''' <summary>
    ''' Parent of all level-2 menu entries; the level-1 row sets it, so that row must come first in
    ''' the menu table.
    ''' </summary>
    Private oLevel1CommandBarPopup As CommandBarPopup = Nothing
    ''' <summary>
    ''' WithEvents, and CreateToolbar assigns it again each time it runs, so Change events always
    ''' come from the combo on the current toolbar.
    ''' </summary>
    Private WithEvents oPrintWhat As CommandBarComboBox

    '********************************************************************
    'Purpose : Create the toolbar
    '********************************************************************

    Private Function CreateToolbar() As Boolean
        Dim ctlPrint As CommandBarButton
        Dim ctlOptions As CommandBarButton
        Dim ctlPreview As CommandBarButton
        Dim ctlCustomSelection As CommandBarControl
        Dim ctlRegister As CommandBarButton
        Dim ctlHelp As CommandBarButton
        Dim Message As String = ""
        Dim objCombo As CommandBarComboBox
        Dim cbToolBar As Microsoft.VisualStudio.CommandBars.CommandBar
        Dim cbbars As Microsoft.VisualStudio.CommandBars.CommandBars
        Dim cmdOptions As EnvDTE.Command
        Dim cmdPrint As EnvDTE.Command
        Dim cmdPreview As EnvDTE.Command
        Dim cmdExport As EnvDTE.Command
        Dim cmdCustomSelection As EnvDTE.Command
        Dim cmdHelp As EnvDTE.Command
        Dim cmdRegister As EnvDTE.Command
        Try

            ' Every helper below calls SetContext again, so after a call returns, the trace
            ' context belongs to that helper rather than to this method.
            g_objTrace.SetContext(COMPONENT_NAME, "CreateToolbar", "")

            ' Deleting any toolbar with the same name first means repeated calls (at startup and
            ' on each ShowToolbar toggle) never stack duplicate toolbars; only the first match is
            ' removed.
            cbbars = g_objDTE.CommandBars

            'Delete any existing toolbar
            For Each cbToolBar In cbbars
                If (cbToolBar.Name = "VSNetcodePrintToolbar") Then
                    cbToolBar.Delete()
                    Exit For
                End If
            Next

            'Create the Toolbar
            Message = "Create the Toolbar"
            ' The fourth argument to CommandBars.Add is Temporary = True, so the IDE does not keep
            ' the toolbar between sessions and it is rebuilt on every connection.
            cbbars = CType(g_Application.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
            g_objToolbar = cbbars.Add("VSNetcodePrintToolbar", MsoBarPosition.msoBarTop, System.Type.Missing, True)

            'Position toolbar
            g_objTrace.LogTrace("Position Toolbar")
            ' Restores the placement that RemoveToolbar saved. A toolbar docked top or bottom gets
            ' its row and horizontal offset, one docked left or right gets its row and vertical
            ' offset, and a floating one gets both offsets.
            With g_objToolbar
                .Position = g_objOptions.Toolbar.Position
                Select Case g_objOptions.Toolbar.Position
                    Case MsoBarPosition.msoBarTop, MsoBarPosition.msoBarBottom
                        .RowIndex = g_objOptions.Toolbar.Index
                        .Left = g_objOptions.Toolbar.Left
                    Case MsoBarPosition.msoBarLeft, MsoBarPosition.msoBarRight
                        .RowIndex = g_objOptions.Toolbar.Index
                        .Top = g_objOptions.Toolbar.Top
                    Case Else
                        .Left = g_objOptions.Toolbar.Left
                        .Top = g_objOptions.Toolbar.Top
                End Select
            End With

            'Options
            g_objTrace.LogTrace("Add toolbar button - Options")
            ' AddMenuEntry returns the existing command or a new one. Adding each control at
            ' Controls.Count + 1 appends it, so the buttons appear in the order of these calls.
            cmdOptions = AddMenuEntry("VSNETcodePrint2008_Options", g_objMessages.getCommonMessageText("Options"), g_objMessages.getCommonMessageText("Options"), 837)
            ctlOptions = cmdOptions.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)

            'Print What
            Message = "Add toolbar button - PrintWhat"
            cmdPrint = AddMenuEntry("PrintWhat", g_objMessages.getCommonMessageText("PrintWhat"), g_objMessages.getCommonMessageText("PrintWhat"), 837)

            ' A plain combo rather than a command control. oPrintWhat_Change tracks its selection,
            ' and HandleMenuClick reads its Text for Print, Preview and Export buttons that carry
            ' no scope.
            oPrintWhat = CType(g_objToolbar.Controls.Add(MsoControlType.msoControlComboBox), CommandBarComboBox)
            With oPrintWhat
                .Style = MsoComboStyle.msoComboNormal
                .Caption = "Print What?"
                ' The macros IDE list leaves out the namespace, selection and details entries,
                ' matching the menu built by CreateMenu.
                If IsMacrosIDE() Then
                    .AddItem(g_objMessages.getCommonMessageText("CurrentSolution"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProject"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProjectItem"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentClass"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentModule"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProcedure"))
                    .AddItem(g_objMessages.getCommonMessageText("SelectedProjects"))
                    .AddItem(g_objMessages.getCommonMessageText("SelectedProjectItems"))
                Else
                    .AddItem(g_objMessages.getCommonMessageText("CurrentSolution"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProject"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProjectItem"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentNamespace"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentClass"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentModule"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProcedure"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentSelection"))
                    .AddItem(g_objMessages.getCommonMessageText("SelectedProjects"))
                    .AddItem(g_objMessages.getCommonMessageText("SelectedProjectItems"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentSolutionDetails"))
                    .AddItem(g_objMessages.getCommonMessageText("CurrentProjectDetails"))
                End If
                .TooltipText = g_objMessages.getCommonMessageText("PrintWhat")
                .DropDownWidth = 120
                .Width = 130

                ' CommandBarComboBox.ListIndex counts from 1, so this selects the first item,
                ' Current Solution.
                .ListIndex = 1

                ' Set the Print What option equivalent to the First field
                g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSolution

            End With


            'Print
            g_objTrace.LogTrace("Add toolbar button - Print")
            cmdPrint = AddMenuEntry("VSNETcodePrint2008_Print", g_objMessages.getCommonMessageText("Print"), g_objMessages.getCommonMessageText("Print"), 4)
            ctlPrint = cmdPrint.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)

            'Preview
            g_objTrace.LogTrace("Add toolbar button - Preview")
            cmdPreview = AddMenuEntry("VSNETcodePrint2008_Preview", g_objMessages.getCommonMessageText("Preview"), g_objMessages.getCommonMessageText("Preview"), 5)
            ctlPreview = cmdPreview.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)

            'Export
            g_objTrace.LogTrace("Add toolbar button - Export")
            cmdExport = AddMenuEntry("VSNETcodePrint2008_Export", g_objMessages.getCommonMessageText("Export"), g_objMessages.getCommonMessageText("Export"), 2670)
            ctlCustomSelection = cmdExport.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)
            ctlCustomSelection.Visible = True

            'Custom Selection
            If Not IsMacrosIDE() Then
                g_objTrace.LogTrace("Add toolbar button - Custom Selection")
                cmdCustomSelection = AddMenuEntry("VSNETcodePrint2008_CustomSelection", g_objMessages.getCommonMessageText("CustomSelection"), g_objMessages.getCommonMessageText("CustomSelection"), 220)
                ctlCustomSelection = cmdCustomSelection.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)
            End If

            'Help
            g_objTrace.LogTrace("Add toolbar button - Help")
            cmdHelp = AddMenuEntry("VSNETcodePrint2008_Help", g_objMessages.getCommonMessageText("Help"), g_objMessages.getCommonMessageText("Help"), 983)
            ctlHelp = cmdHelp.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)

            'Register
            g_objTrace.LogTrace("Add toolbar button - Register")
            cmdRegister = AddMenuEntry("VSNETcodePrint2008_Register", g_objMessages.getCommonMessageText("Register"), g_objMessages.getCommonMessageText("Register"), 277)
            ctlRegister = cmdRegister.AddControl(g_objToolbar, g_objToolbar.Controls.Count + 1)

            'Toolbar is always visible
            g_objToolbar.Visible = True
            g_objToolbar.Enabled = True

        Catch ex As Exception
            ' Errors are reported through ShowError and then fall through to Return True, so
            ' callers see True even when a step failed.
            ShowError(ex, g_objTrace.Context)
        End Try

        Return True

    End Function

    '********************************************************************
    'Name: CreateMenu
    'Purpose : Initialise the addin menu according to the data specified
    '          by the Menu array
    '
    'If Level is 3 then display it in the same way as a button
    '********************************************************************

    Private Function CreateMenu() As Boolean
        Dim MenuLevel As Integer
        Dim Menucbc As CommandBarControl
        Dim cbfile As CommandBarPopup
        Dim cb As CommandBarControl
        Dim btn As CommandBarControl
        Dim Message As String = ""
        Dim [Continue] As Boolean
        Dim Caption As String
        Dim Parameter As String
        Dim Divider As String
        Dim sLevel2 As String
        Dim sLevel3 As String
        'Level 2 and/or level 3 can be menu items or buttons
        Dim oLevel3 As CommandBarButton
        Dim oLevel2 As CommandBarButton
        Dim oLevel2CommandPopup As CommandBarPopup
        Dim oTmpControl As CommandBarControl
        Dim menuBarControls As CommandBarControls
        Dim cmdEntry As EnvDTE.Command

        Try

            g_objTrace.SetContext(COMPONENT_NAME, "CreateMenu", "")

            oLevel2CommandPopup = Nothing
            oLevel3 = Nothing
            Caption = ""
            Divider = ""
            MenuLevel = 0
            sLevel2 = ""
            sLevel3 = ""
            [Continue] = True


            'Get the menubar object for VB and C#
            menuBarControls = g_ApplicationObject.CommandBars("MenuBar").Controls

            ' Any menu already carrying the add-in's top-level caption is deleted before
            ' rebuilding, so reconnecting never leaves two. ToLower together with Option Compare
            ' Text makes the match case-insensitive.
            For Each Menucbc In menuBarControls
                If (Menucbc.Caption.ToLower = "vs.netcodepri&nt") Then
                    g_objTrace.LogTrace(String.Format("Menu already exists. Delete '{0}'", Menucbc.Caption))
                    Menucbc.Visible = True
                    Menucbc.Delete()
                    [Continue] = True
                    Exit For
                End If
            Next

            If ([Continue]) Then

                g_objTrace.LogTrace("Setup Menu entries")

                ' Each line reads "level, caption, command name, divider, face id" and ends with
                ' vbCr. Level 1 is the top menu, level 2 entries sit under it, and level 3 entries
                ' sit under the nearest level-2 popup above them. A divider of TRUE starts a new
                ' group, and a blank face id means no icon.
                Message += "1, VS.NETcodePri&nt      ,VSNETcodePrint2008                               ,     ," & vbCr
                ' A caption returned by getCommonMessageText must not contain a comma, because the
                ' line would then split into more than five fields and fail the load check below.
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Preview                       ,     ,{1}", g_objMessages.getCommonMessageText("Preview"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentSolution       ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSolution"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentProject        ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProject"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentProjectItem    ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectItem"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Preview_CurrentNamespace     ,     ,{1}", g_objMessages.getCommonMessageText("CurrentNamespace"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentClass          ,     ,{1}", g_objMessages.getCommonMessageText("CurrentClass"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentModule         ,     ,{1}", g_objMessages.getCommonMessageText("CurrentModule"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_CurrentProcedure      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProcedure"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Preview_CurrentSelection      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSelection"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_SelectedProjects      ,TRUE ,{1}", g_objMessages.getCommonMessageText("SelectedProjects"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Preview_SelectedProjectItems  ,     ,{1}", g_objMessages.getCommonMessageText("SelectedProjectItems"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Preview_CurrentSolutionDetails,TRUE ,{1}", g_objMessages.getCommonMessageText("CurrentSolutionDetails"), vbCr)
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Preview_CurrentProjectDetails ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectDetails"), vbCr)
                End If
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Print                        ,     ,{1}", g_objMessages.getCommonMessageText("Print"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentSolution        ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSolution"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentProject         ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProject"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentProjectItem     ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectItem"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Print_CurrentNamespace       ,     ,{1}", g_objMessages.getCommonMessageText("CurrentNamespace"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentClass          ,     ,{1}", g_objMessages.getCommonMessageText("CurrentClass"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentModule         ,     ,{1}", g_objMessages.getCommonMessageText("CurrentModule"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_CurrentProcedure      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProcedure"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Print_CurrentSelection      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSelection"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_SelectedProjects      ,TRUE ,{1}", g_objMessages.getCommonMessageText("SelectedProjects"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Print_SelectedProjectItems  ,     ,{1}", g_objMessages.getCommonMessageText("SelectedProjectItems"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Print_CurrentSolutionDetails,TRUE ,{1}", g_objMessages.getCommonMessageText("CurrentSolutionDetails"), vbCr)
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Print_CurrentProjectDetails ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectDetails"), vbCr)
                End If
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Export                       ,     ,{1}", g_objMessages.getCommonMessageText("Export"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentSolution       ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSolution"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentProject        ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProject"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentProjectItem    ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectItem"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Export_CurrentNamespace     ,     ,{1}", g_objMessages.getCommonMessageText("CurrentNamespace"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentClass          ,     ,{1}", g_objMessages.getCommonMessageText("CurrentClass"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentModule         ,     ,{1}", g_objMessages.getCommonMessageText("CurrentModule"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_CurrentProcedure      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProcedure"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3,{0}    ,VSNETcodePrint2008_Export_CurrentSelection      ,     ,{1}", g_objMessages.getCommonMessageText("CurrentSelection"), vbCr)
                End If
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_SelectedProjects      ,TRUE ,{1}", g_objMessages.getCommonMessageText("SelectedProjects"), vbCr)
                Message += String.Format("3, {0}     ,VSNETcodePrint2008_Export_SelectedProjectItems  ,     ,{1}", g_objMessages.getCommonMessageText("SelectedProjectItems"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Export_CurrentSolutionDetails,TRUE ,{1}", g_objMessages.getCommonMessageText("CurrentSolutionDetails"), vbCr)
                    Message += String.Format("3, {0}   ,VSNETcodePrint2008_Export_CurrentProjectDetails ,     ,{1}", g_objMessages.getCommonMessageText("CurrentProjectDetails"), vbCr)
                End If

                ' The face column is "0" rather than blank; a non-empty column is what lets the
                ' build loop replace it with the id that matches toolbar visibility.
                Message += String.Format("2,{0}     ,VSNETcodePrint2008_ShowToolbar                   ,TRUE ,0{1}", g_objMessages.getCommonMessageText("ShowToolbar"), vbCr)
                If Not IsMacrosIDE() Then
                    Message += String.Format("2,{0}    ,VSNETcodePrint2008_CustomSelection             ,TRUE ,220{1}", g_objMessages.getCommonMessageText("CustomSelection"), vbCr)
                End If
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Options                     ,TRUE ,837{1}", g_objMessages.getCommonMessageText("Options"), vbCr)
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Register                    ,TRUE ,277{1}", g_objMessages.getCommonMessageText("Register"), vbCr)
                Message += String.Format("2, {0}     ,VSNETcodePrint2008_Help                        ,TRUE ,983{1}", g_objMessages.getCommonMessageText("Help"), vbCr)
                ' The face column holds only spaces, which Trim turns into "", so About gets
                ' FaceId 0.
                Message += String.Format("2,{0}      ,VSNETcodePrint2008_About                        ,     ,   {1}", g_objMessages.getCommonMessageText("About"), vbCr)



                Dim sMenu() As String
                Dim i As Integer
                Dim tmp() As String

                ' The last line also ends with vbCr, so Split yields a trailing empty element;
                ' that element has a single field and the Length = 5 test skips it.
                sMenu = Split(Message, vbCr, , CompareMethod.Text)

                'Clear the menu
                For i = 0 To UBound(m_Menu, 1)
                    For j As Integer = 0 To 4
                        m_Menu(i, j) = ""
                    Next
                Next

                'Load the menu
                For i = 0 To sMenu.Length - 1
                    ' Line i always loads into row i. A line that does not split into exactly five
                    ' fields leaves row i empty, and the build loop then stops there and ignores
                    ' every later line.
                    tmp = Split(sMenu(i), ",", , CompareMethod.Text)
                    If tmp.Length = 5 Then
                        For j As Integer = 0 To 4
                            m_Menu(i, j) = Trim(tmp(j))
                        Next
                    End If
                Next

                'Setup and Add each menu item
                For row As Integer = 0 To CType(m_Menu.Length - 1, Integer)

                    If m_Menu(row, 0) = "" Then
                        Exit For
                    End If

                    ' A level that is not an integer makes Integer.Parse throw, and CreateMenu
                    ' then returns False.
                    MenuLevel = Integer.Parse(Trim(m_Menu(row, 0)))
                    Caption = Trim(m_Menu(row, 1))
                    Parameter = Trim(m_Menu(row, 2))
                    Divider = Trim(m_Menu(row, 3))
                    sLevel3 = Trim(m_Menu(row, 4))
                    Dim FaceId As Integer = 0
                    If sLevel3 <> "" Then
                        FaceId = Integer.Parse(sLevel3)
                    End If
                    Dim LevelBelow As Integer
                    ' Reads the next row's level, or 0 when that row is empty. For example, the
                    ' Preview row is followed by level-3 rows, so LevelBelow is 3; the Options row
                    ' is followed by the level-2 Register row, so LevelBelow is 2.
                    If row < m_Menu.Length - 2 Then
                        If m_Menu(row + 1, 0).Equals("") Then
                            LevelBelow = 0
                        Else
                            LevelBelow = Integer.Parse(Trim(m_Menu(row + 1, 0)))
                        End If
                    End If

                    g_objTrace.LogTrace("Row = " & row.ToString)
                    g_objTrace.LogTrace("  MenuLevel =" & MenuLevel)
                    g_objTrace.LogTrace("  Caption   =" & Caption)
                    g_objTrace.LogTrace("  Parameter =" & Parameter)
                    g_objTrace.LogTrace("  Divider   =" & Divider)
                    g_objTrace.LogTrace("  FaceId    =" & FaceId)


                    Select Case MenuLevel

                        Case 1

                            'Level 1 creates the popup menu
                            g_objTrace.LogTrace("  Level 1: Create CommandBarPopup for '" & Caption & "'")
                            ' The last argument makes the popup temporary, and the command-name
                            ' column is reused as the popup's CommandBar name.
                            m_MyMenuCommandBarControl = menuBarControls.Add(MsoControlType.msoControlPopup, Type.Missing, Type.Missing, Type.Missing, True)

                            g_objTrace.LogTrace("  Level 1: Cast it to CommandBarPopup")
                            oLevel1CommandBarPopup = CType(m_MyMenuCommandBarControl, Microsoft.VisualStudio.CommandBars.CommandBarPopup)
                            g_objTrace.LogTrace("  Level 1: Set the caption")
                            oLevel1CommandBarPopup.Caption = Caption

                            g_objTrace.LogTrace("  Level 1: Set the name")
                            oLevel1CommandBarPopup.CommandBar.Name = Parameter

                            g_objTrace.LogTrace("  Level 1: Make it visible")
                            m_MyMenuCommandBarControl.Visible = True

                            'Get ready for Level 2
                            oLevel2 = Nothing

                        Case 2

                            ' A level-2 row becomes a submenu only when the next row is level 3;
                            ' otherwise it becomes a command button on the top menu.
                            If LevelBelow = 3 Then
                                g_objTrace.LogTrace("  Level 2: Create CommandBarPopup: Parameter='" & Parameter & "', Caption= '" & Caption & "'")
                                oLevel2CommandPopup = AddSubMenu(oLevel1CommandBarPopup, Parameter, Caption)
                                ' String.CompareTo is case-sensitive and ignores Option Compare
                                ' Text, so the divider column must read exactly TRUE in upper
                                ' case.
                                If Divider.CompareTo("TRUE") = 0 Then
                                    oLevel2CommandPopup.BeginGroup = True
                                End If
                                oLevel2CommandPopup.Parameter = Parameter
                                oLevel2 = Nothing
                            Else
                                g_objTrace.LogTrace("  Level 2: Create CommandBarButton Else for '" & Caption & "'")
                                If sLevel3 <> "" Then
                                    ' Only the ShowToolbar row's face id depends on state: 990
                                    ' while the toolbar option is visible, otherwise 0.
                                    If Parameter = "VSNETcodePrint2008_ShowToolbar" Then
                                        'Show Toolbar has a variable face id
                                        If g_objOptions.Toolbar.Visible Then
                                            FaceId = 990
                                        Else
                                            FaceId = 0

                                        End If
                                    End If
                                End If
                                ' The command is created with an empty tooltip, and its control is
                                ' appended to the end of the top-level popup.
                                cmdEntry = AddMenuEntry(Parameter, Caption, "", FaceId)
                                oTmpControl = cmdEntry.AddControl(oLevel1CommandBarPopup.CommandBar, oLevel1CommandBarPopup.CommandBar.Controls.Count + 1)

                                oLevel2 = CType(oTmpControl, CommandBarButton)
                                If Divider.CompareTo("TRUE") = 0 Then
                                    oLevel2.BeginGroup = True
                                End If
                                ' Kept so that OnStartupComplete and HandleShowToolbar can later
                                ' update this button's face.
                                If Parameter = "VSNETcodePrint2008_ShowToolbar" Then
                                    m_cbbShowToolbar = oLevel2
                                End If
                                oLevel2.Parameter = Parameter


                            End If

                        ' A level-3 row is added to the most recently created level-2 popup. A
                        ' level-3 row appearing before any popup would reach the Nothing reference
                        ' and throw.
                        Case 3
                            g_objTrace.LogTrace("  Level 3: Create CommandBarButton for '" & Caption & "'")
                            cmdEntry = AddMenuEntry(Parameter, Caption, "", FaceId)
                            oTmpControl = cmdEntry.AddControl(oLevel2CommandPopup.CommandBar, oLevel2CommandPopup.CommandBar.Controls.Count + 1)

                            oLevel3 = CType(oTmpControl, CommandBarButton)
                            If Divider.CompareTo("TRUE") = 0 Then
                                oLevel3.BeginGroup = True
                            End If
                            oLevel3.Parameter = Parameter

                    End Select

                Next

                ' Sets the face once more after the loop, with the same 990 or 0 rule, and uses
                ' icon-and-caption style in both cases.
                If g_objOptions.Toolbar.Visible Then
                    m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
                    m_cbbShowToolbar.FaceId = 990
                Else
                    m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
                    m_cbbShowToolbar.FaceId = 0
                End If

                g_objTrace.LogTrace("Menu created ok")
            End If

            Return True

        Catch ex As Exception
            ShowError(ex, g_objTrace.Context)
            ' A False result makes OnConnection set g_Initialised to False.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Left empty; the interface requires it.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    '********************************************************************
    'Purpose : Set the image of the Show Toolbar menu item
    '********************************************************************

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

        Dim sPart As String = ""
        Try
            ' Applies the ShowToolbar button's face again once the IDE has finished loading. If
            ' CreateMenu never ran, m_cbbShowToolbar is Nothing, and the resulting exception is
            ' swallowed.
            g_objTrace.SetContext(COMPONENT_NAME, "OnStartupComplete", "")

            'Setup Toolbar button to initial state
            If g_objOptions.Toolbar.Visible Then
                m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
                m_cbbShowToolbar.FaceId = 990
            Else
                m_cbbShowToolbar.FaceId = 0
                m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Connection order matters. First the globals are set, then messages, tag preferences and
    ''' options are loaded, and trace and installed languages are set up. Next the registration
    ''' codes are checked. Only for Startup or AfterStartup are the toolbar, menu and options form
    ''' built. Any failure along the way clears g_Initialised, which tells OnDisconnection to skip
    ''' cleanup.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        Dim ai As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Dim section As String
        Dim Message As String = ""
        Dim productVersion As String
        Dim productName As String
        Dim iTabSize As Integer
        Dim iIndentSize As Integer

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' Source of the assembly title, product name and version used further down.
            ai = New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly)

            'Setup Globals
            m_ApplicationObject = CType(application, EnvDTE80.DTE2)
            m_AddInInstance = CType(addInInst, EnvDTE.AddIn)
            g_LoadingOptions = True
            g_ErrorCount = 0


            ' The same DTE instance is stored under several global names (g_objDTE,
            ' g_ApplicationObject, g_Application) that other code reads.
            g_objAddIn = CType(addInInst, EnvDTE.AddIn)
            g_objDTE = CType(application, EnvDTE80.DTE2)
            g_ApplicationObject = CType(application, EnvDTE80.DTE2)
            g_Application = m_ApplicationObject
            g_AddinInstance = addInInst
            ' Starts as True; each failing step below sets it to False.
            g_Initialised = True

            ' Tracing stays off until the options file says otherwise.
            g_objTrace.SetTrace = False
            Dim language As String

            g_objMessages = New clsMessages

            g_CurrentCultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            language = g_CurrentCultureInfo.Name

            ' Overwrites the culture name, so the language passed to LoadMessages is always
            ' "en-GB", whatever the thread culture is.
            language = "en-GB"

            'Load the messages from the .ini file
            If Not g_objMessages.LoadMessages(language, False) Then
                MsgBox(String.Format("Failure to load message texts for culture '{0}'. As a result the application cannot be started" + vbCrLf + vbCrLf + "Please try re-installing the product. If that failes send an email to support@vendor.example", language), MsgBoxStyle.Critical)
                g_Initialised = False
            End If


            'Now we know we can read the messages from the .ini file (must do this first)
            'load the options.xml file
            If Not g_objOptions.LoadTagPreferences(False) Then
                g_objTrace.LogTrace("Failure to load Tag preferences")
                g_Initialised = False
            ElseIf g_Initialised Then

                If g_objOptions.LoadOptions(True) Then

                    ' Loads img/OutlinePlus.gif from the add-in folder into an 11x11, 8-bit image
                    ' list. A missing file throws, and the outer Catch then reports it and clears
                    ' g_Initialised.
                    With g_imgOutlines
                        .ImageSize = New System.Drawing.Size(11, 11)
                        .ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
                        .Images.Add(System.Drawing.Image.FromFile(getAddinPath() & "/img/OutlinePlus.gif", True))
                    End With

                    section = "Options/Trace"
                    ' Tracing is switched on only when the Level value under Options/Trace reads
                    ' "1".
                    If g_objOptions.LoadOption(section, "Level", 0, -1, -1).Equals("1") Then
                        g_objTrace.SetTrace = True
                    End If

                    ' Stays True for the rest of connection; the normal path and both Catch blocks
                    ' reset it.
                    g_InitializingAddin = True

                    g_objTrace.SetContext(COMPONENT_NAME, "OnConnection", "")
                    g_objTrace.TraceMemberEntry("Entry")

                    g_objTrace.LogTrace("Initialise installed languages")

                    ' In the macros IDE branch no flag is set, so these remain False and HTML is
                    ' left as it was.
                    g_InstalledLanguages.Basic = False
                    g_InstalledLanguages.CSharp = False
                    g_InstalledLanguages.JSharp = False

                    If IsMacrosIDE() Then
                        ' Unlike the probes below, this read has no Try of its own; if the
                        ' property is missing, the outer Catch ends the connection.
                        iIndentSize = CType(g_objDTE.Properties("TextEditor", "Basic").Item("IndentSize").Value, Integer)
                    Else

                        ' Each language is detected by reading one TextEditor property. Properties
                        ' throws when that editor category is absent, and that exception is read
                        ' as "not installed". The values read serve only as this check.
                        Try
                            iTabSize = CType(g_objDTE.Properties("TextEditor", "HTML").Item("TabSize").Value, Integer)
                            g_InstalledLanguages.HTML = True
                            g_objTrace.LogTrace("ASP is installed")
                        Catch ex As Exception
                            'If the "TabSize" key is not present then
                            'HTML editing is not installed
                            g_InstalledLanguages.HTML = False
                            g_objTrace.LogTrace("HTML is not installed")
                        End Try

                        Try
                            iIndentSize = CType(g_objDTE.Properties("TextEditor", "Basic").Item("IndentSize").Value, Integer)
                            g_InstalledLanguages.Basic = True
                            g_objTrace.LogTrace("Basic is installed")
                        Catch ex As Exception
                            'If the "IndentSize" key is not present 
                            'Basic editing is not installed
                            g_InstalledLanguages.Basic = False
                            g_objTrace.LogTrace("Basic is not isntalled")

                        End Try
                        Try
                            iIndentSize = CType(g_objDTE.Properties("TextEditor", "CSharp").Item("IndentSize").Value, Integer)
                            g_InstalledLanguages.CSharp = True
                            g_objTrace.LogTrace("C# is Installed")
                        Catch ex As Exception
                            'If the "IndentSize" key is not present 
                            'C# editing is not installed
                            g_InstalledLanguages.CSharp = False
                            g_objTrace.LogTrace("C# is not installed")

                        End Try

                        Try
                            iIndentSize = CType(g_objDTE.Properties("TextEditor", "Visual JSharp").Item("IndentSize").Value, Integer)
                            g_InstalledLanguages.JSharp = True
                            g_objTrace.LogTrace("J# is installed")
                        Catch ex As Exception
                            'If the "IndentSize" key is not present 
                            'J# editing is not installed
                            g_InstalledLanguages.JSharp = False
                            g_objTrace.LogTrace("J# is not installed")

                        End Try

                    End If

                    Message = "Get product version"

                    'Get title as specified in Assembly information or derive from assembly name
                    If ai.Title.Length > 0 Then
                        productName = ai.Title
                    Else
                        productName = System.IO.Path.GetFileNameWithoutExtension(ai.AssemblyName)
                    End If
                    ' g_ProductName comes from the assembly's ProductName attribute, not from the
                    ' title computed above.
                    g_ProductName = ai.ProductName

                    'Return version number
                    productVersion = String.Format("Version {0}", ai.Version.ToString)

                    g_ProductVersion = productVersion
                    g_ProductDisplayName = MY_COMMAND_NAME

                    g_objTrace.LogTrace(g_ProductName & " " & g_ProductVersion)

                    'Check the registration codes
                    ChabiOks()

                    g_objTrace.LogTrace("ConnectMode=" & connectMode.ToString)
                    ' The toolbar and menu are built only for Startup and AfterStartup; other
                    ' connect modes leave both unbuilt and m_cbbShowToolbar set to Nothing.
                    Select Case connectMode
                        Case Extensibility.ext_ConnectMode.ext_cm_Startup, Extensibility.ext_ConnectMode.ext_cm_AfterStartup
                            'Create Addin Toolbar
                            g_objTrace.LogTrace("Create Addin Toolbar")

                            Message = "Create toolbar"
                            ' The toolbar is built only when the saved option says it is visible,
                            ' but the menu is always built.
                            If g_objOptions.Toolbar.Visible Then
                                If CreateToolbar() Then
                                    g_objTrace.LogTrace("Addin toolbar created ok. ")
                                Else
                                    g_objTrace.LogTrace("Failed to create Addin toolbar")
                                    g_Initialised = False
                                End If
                            End If

                            'Create Addin Menu
                            g_objTrace.LogTrace("Create Addin menu")
                            Message = "Create Menu"
                            If CreateMenu() Then
                                g_objTrace.LogTrace("Addin menu created ok. ")
                                'Load and initialise Options form
                                If g_frmOptions Is Nothing Then
                                    g_objTrace.LogTrace("Load and initialise Options form")
                                    g_frmOptions = New frmOptions
                                    g_frmOptions.InitialiseForm()
                                End If
                            Else
                                g_objTrace.LogTrace("Failed to create addin menu")
                                g_Initialised = False
                            End If
                    End Select


                Else
                    g_objTrace.LogTrace("Failed to load Options")
                    MsgBox("Unexpected error. Unable to read options file.", MsgBoxStyle.Critical)
                    g_Initialised = False
                End If
            End If


            g_objTrace.LogTrace("Exit OnConnection. g_Initialised=" & g_Initialised.ToString)
            g_InitializingAddin = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Catch objNullRef As System.NullReferenceException
            g_Initialised = False
            g_InitializingAddin = False
        Catch ex As Exception
            ShowError(ex, Message)
            g_Initialised = False
            g_InitializingAddin = False
        End Try
    End Sub

    ''' <summary>
    ''' Cleanup runs only when OnConnection succeeded. RemoveToolbar runs before SaveOptions because
    ''' it copies the toolbar's current position into g_objOptions, and the save then stores that
    ''' position.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Dim sPart As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "OnDisconnection", "")

            If g_Initialised Then
                'Delete Toolbar
                g_objTrace.LogTrace("Delete Toolbar")
                RemoveToolbar()

                'Delete Menu
                g_objTrace.LogTrace("Delete Menu")
                RemoveAddinMenu()

                If Not g_objOptions Is Nothing Then
                    g_objTrace.LogTrace("Save Options")
                    g_objOptions.SaveOptions()
                End If

                ' Cleared after the options are saved; EnableMenu reads this global and fails once
                ' it is Nothing.
                g_ApplicationObject = Nothing


                If Not g_wndCustomSelection Is Nothing Then
                    g_objTrace.LogTrace("Close custom select window")
                    ' The custom selection window is closed without saving changes.
                    g_wndCustomSelection.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                    g_wndCustomSelection = Nothing
                End If

                ' Has its own Try, so a Nothing or already-disposed form does not stop the rest of
                ' disconnection.
                Try
                    g_objTrace.LogTrace("Dispose frmOptions")
                    g_frmOptions.Dispose()
                    g_frmOptions = Nothing
                Catch ex As Exception
                    'Keep going
                End Try


            End If

        Catch objNullRef As System.NullReferenceException
            'Should be ok
        Catch ex As Exception

        End Try

        ' Reached whether or not cleanup ran or threw, since every exception above is swallowed.
        g_objTrace.LogTrace("Exit")
    End Sub

    '********************************************************************
    'Name: Exec
    'Purpose : Execute specified command
    '********************************************************************

    <CLSCompliant(False)> _
    Public Sub Exec(ByVal CmdName As String, ByVal ExecuteOption As EnvDTE.vsCommandExecOption, ByRef VariantIn As Object, ByRef VariantOut As Object, ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec
        ' Every command name is forwarded and marked as handled, whatever ExecuteOption is. Names
        ' that HandleMenuClick does not recognise fall through its Select Case and do nothing.
        HandleMenuClick(CmdName)
        handled = True
    End Sub

    '********************************************************************
    'Name: QueryStatus
    'Purpose : Used to determine whether a command should be enabled or disabled
    '********************************************************************

    <CLSCompliant(False)> _
    Public Sub QueryStatus(ByVal CmdName As String, ByVal NeededText As EnvDTE.vsCommandStatusTextWanted, _
       ByRef StatusOption As EnvDTE.vsCommandStatus, ByRef CommandText As Object) _
        Implements EnvDTE.IDTCommandTarget.QueryStatus

        ' Reports every command as supported and enabled. CmdName and NeededText are ignored, and
        ' CommandText is left unchanged.
        StatusOption = CType(EnvDTE.vsCommandStatus.vsCommandStatusSupported Or EnvDTE.vsCommandStatus.vsCommandStatusEnabled, EnvDTE.vsCommandStatus)

    End Sub

    '********************************************************************
    'Name: AddSubMenu
    'Purpose : Add submenu under selected menu using supplied details
    '********************************************************************

    Private Function AddSubMenu(ByVal cbParent As CommandBarPopup, ByVal name As String, ByVal Caption As String) As CommandBarPopup
        Dim cbFile As CommandBarControl
        Dim Message As String = ""
        Dim cb As CommandBarPopup = Nothing

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "AddSubMenu", "")

            ' Appends a popup at the end of the parent's controls. If Add fails, the error is
            ' shown and Nothing is returned, so the caller's next member access throws inside
            ' CreateMenu's Try.
            cbFile = cbParent.Controls.Add(MsoControlType.msoControlPopup, System.Type.Missing, System.Type.Missing, System.Type.Missing, System.Type.Missing)
            cb = CType(cbFile, CommandBarPopup)
            cb.Caption = Caption

        Catch ex As Exception
            ShowError(ex, g_objTrace.Context)
        End Try
        Return cb

    End Function

    '********************************************************************
    'Name: AddMenuEntry
    'Purpose : Add entry to VS.NET menu
    '********************************************************************
    Private Function AddMenuEntry(ByVal Name As String, ByVal Caption As String, ByVal Tooltip As String, ByVal FaceId As Integer) As EnvDTE.Command

        Dim objCommand As EnvDTE.Command
        Dim Message As String = ""

        objCommand = Nothing
        Try

            g_objTrace.SetContext(COMPONENT_NAME, "AddMenuEntry", "")

            ' Commands.Item throws for an unknown name, so this inner Catch treats the exception
            ' as "not found" and leaves objCommand as Nothing.
            Try
                g_objTrace.LogTrace("Locate command item '" & g_objAddIn.ProgID & "." & Name & "'")
                ' The full command name is the add-in ProgID, a dot, then Name; HandleMenuClick
                ' depends on that same prefix to decode clicks.
                objCommand = g_objDTE.Commands.Item(g_objAddIn.ProgID & "." & Name, -1)
            Catch ex2 As Exception
                g_objTrace.LogTrace(g_objAddIn.ProgID & "." & Name & " - Not found ")
            End Try

            'If no command then add it
            If objCommand Is Nothing = True Then
                g_objTrace.LogTrace("Add command '" & Name & "' with Caption '" & Caption & "'")
                If FaceId = 0 Then
                    ' The fifth argument (True) asks for an Office-style button, so FaceId is read
                    ' as an Office face id.
                    objCommand = g_objDTE.Commands.AddNamedCommand(g_objAddIn, Name, Caption, Tooltip, True, 0, Nothing, 16)
                Else
                    objCommand = g_objDTE.Commands.AddNamedCommand(g_objAddIn, Name, Caption, Tooltip, True, FaceId, Nothing, 16)
                End If

            Else
                g_objTrace.LogTrace(g_objAddIn.ProgID & "." & Name & " already exists")
            End If
        Catch ex As Exception
            ShowError(ex, g_objTrace.Context)
        End Try
        ' Returns Nothing when both lookup and creation fail; callers then throw when they call
        ' AddControl on it.
        Return objCommand

    End Function

    Private Sub HandleMenuClick(ByVal MenuItem As String)
        Dim Action As enOutputType
        Dim Message As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "HandleMenuClick", "")
            ' Resets the shared line counter before each output run.
            g_LineNumber = 1

            Dim tmp() As String

            ' Strips the ProgID and dot, removes "&" and splits on "_". For example,
            ' "VSNETcodePrint2008_Print_CurrentClass" gives three parts: Print is the action and
            ' CurrentClass the scope.
            tmp = Split(Replace(After(MenuItem, (g_objAddIn.ProgID + ".")), "&", ""), "_")
            ' Three parts come from level-3 menu entries, which name both the action and the
            ' scope.
            If tmp.Length = 3 Then
                Select Case tmp(1)
                    Case "Print"
                        Action = enOutputType.otPrint
                    Case "Preview"
                        Action = enOutputType.otPreview
                    Case "Export"
                        Action = enOutputType.otExport
                End Select

                SetPrintWhat(tmp(2))
                g_objCodeProcessor.OutputSourceCode(Action, Nothing)

            ElseIf tmp.Length = 2 Then
                Select Case tmp(1)
                    Case "ShowToolbar"
                        HandleShowToolbar()
                    Case "Print"
                        SetPrintWhat(CType(oPrintWhat, CommandBarComboBox).Text)
                        g_objCodeProcessor.OutputSourceCode(enOutputType.otPrint, Nothing)
                    Case "Preview"
                        SetPrintWhat(CType(oPrintWhat, CommandBarComboBox).Text)
                        g_objCodeProcessor.OutputSourceCode(enOutputType.otPreview, Nothing)
                    Case "Export"
                        SetPrintWhat(CType(oPrintWhat, CommandBarComboBox).Text)
                        g_objCodeProcessor.OutputSourceCode(enOutputType.otExport, Nothing)
                    Case "CustomSelection"
                        HandleCustomSelection()
                    Case "Options"
                        HandleOptions()
                    Case "Register"
                        HandleRegister()
                    Case "Help"
                        HandleHelp()
                    Case "About"
                        HandleAbout()
                End Select
            End If

        Catch ex As Exception
            ShowError(ex, Message)

        End Try


    End Sub


    Private Sub SetPrintWhat(ByVal Selection As String)
        ' Removing spaces lets both command-name scopes and spaced captions match. For example,
        ' "Current Project Item" becomes "CurrentProjectItem". Any text that matches none of the
        ' branches leaves PrintWhat unchanged, and Option Compare Text makes the comparisons
        ' case-insensitive.
        Dim Item As String = Selection.Replace(" ", "")

        'Set the Printwhat option
        If Item = "CurrentSolution" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSolution
        ElseIf Item = "CurrentSelection" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSelection
        ElseIf Item = "CurrentProject" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProject
        ElseIf Item = "CurrentProjectItem" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProjectItem
        ElseIf Item = "CurrentNamespace" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentNamespace
        ElseIf Item = "CurrentClass" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentClass
        ElseIf Item = "CurrentModule" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentModule
        ElseIf Item = "CurrentProcedure" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProcedure
        ElseIf Item = "SelectedProjects" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjects
        ElseIf Item = "SelectedProjectItems" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjectItems
        ElseIf Item = "CurrentSolutionDetails" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwSolutionDetails
        ElseIf Item = "CurrentProjectDetails" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwProjectDetails
        ElseIf Item = "CustomSelection" Then
            g_objOptions.General.PrintWhat = enPrintWhat.pwCustomSelection
        End If

    End Sub

    Private Sub HandleCustomSelection()
        ShowCustomSelectionWindow()
    End Sub

    Private Sub HandleOptions()
        Dim Message As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "HandleOptions", "")

            ' The form instance is reused across openings, so its state carries over from one
            ' showing to the next.
            If g_frmOptions Is Nothing Then
                g_frmOptions = New frmOptions
                g_frmOptions.InitialiseForm()
            End If
            g_frmOptions.ShowDialog()
        Catch ex As Exception
            ShowError(ex, Message)
        End Try

    End Sub

    Private Sub HandleShowToolbar()

        ' Flips the stored option first, so the toolbar, the menu button face and the options
        ' saved later all agree. RemoveToolbar also records where the toolbar was before deleting
        ' it.
        g_objOptions.Toolbar.Visible = Not (g_objOptions.Toolbar.Visible)
        If g_objOptions.Toolbar.Visible Then
            CreateToolbar()
            m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
            m_cbbShowToolbar.FaceId = 990
        Else
            RemoveToolbar()
            m_cbbShowToolbar.FaceId = 0
            m_cbbShowToolbar.Style = MsoButtonStyle.msoButtonIconAndCaption
        End If

    End Sub

    '********************************************************************
    'Name: HandleRegister
    'Purpose : When user clicks on register option
    '********************************************************************

    Private Sub HandleRegister()
        Dim f As frmRegister
        ' Shown modally and disposed once the user closes it.
        f = New frmRegister
        f.ShowDialog()
        f.Dispose()
    End Sub

    '********************************************************************
    'Name: HandleHelp
    'Purpose : When user clicks on help option
    '********************************************************************

    Private Sub HandleHelp()
        Dim f As frmHelp
        f = New frmHelp
        ' Opens help at the table of contents.
        f.DisplayHelp(System.Windows.Forms.HelpNavigator.TableOfContents, 1)
    End Sub


    Private Sub HandleAbout()
        Dim f As frmAbout
        f = New frmAbout
        f.ShowDialog()
        f.Dispose()
    End Sub


    '********************************************************************
    'Name: EnableMenu
    'Purpose : Enable VS.NET Menu
    '********************************************************************

    Public WriteOnly Property EnableMenu() As Boolean
        Set(ByVal Enabled As Boolean)
            ' Set-only. It finds the top-level menu by its caption, and Option Compare Text makes
            ' the match ignore the casing difference from the caption CreateMenu used. Only the
            ' first match is changed; if none matches, nothing happens.
            Dim Message As String = ""
            Try
                g_objTrace.SetContext(COMPONENT_NAME, "EnableMenu", "")

                Dim cmdBarObj As CommandBars

                Dim menuBarItems As CommandBar
                Dim i As Integer
                Dim menuBarControls As CommandBarControls

                'Get the menubar object for VB and C#
                cmdBarObj = g_ApplicationObject.CommandBars
                menuBarItems = cmdBarObj("MenuBar")
                menuBarControls = menuBarItems.Controls

                For Each Menucbc As CommandBarControl In menuBarControls
                    If (Menucbc.Caption = "VS.NetcodePri&nt") Then
                        Menucbc.Enabled = Enabled
                        Exit For
                    End If
                Next


            Catch ex As Exception
                ShowError(ex, Message)
            End Try
        End Set
    End Property

    'Get notified of a registered "KEY" (ie Registration Code)
    '*******************************************
    Private Sub CheckRegistration_RegisteredKey(ByRef Key As String) Handles CheckRegistration.RegisteredKey
        ' Raised while Chabi runs; getProductCode clears this value before each check.
        m_RegisteredCode = Key
    End Sub

    ''' <summary>
    ''' The version event is accepted but ignored.
    ''' </summary>
    Private Sub CheckRegistration_RegisteredVersion(ByRef Version As Short) Handles CheckRegistration.RegisteredVersion
    End Sub

    '********************************************************************
    'Name : ChabiOks
    'Purpose : Check whether user has the chabi for specifc languages
    '********************************************************************

    Private Sub ChabiOks()
        Dim iCount As Integer
        Dim iOption As Integer
        Dim objOptions As clsOptions
        Dim Message As String = ""
        Dim objChkBox As CheckBox
        Dim userName As String
        Dim productCode As en_PRODUCT_CODES
        Dim RegistrationCodes(3) As String
        Dim RegistrationCode As String
        Dim UpgradeRegistrationCode As String

        'The ChabiOK determines whether to print one line of code in various languages

        g_RegisteredLanguages.Basic = False
        g_RegisteredLanguages.CSharp = False
        g_RegisteredLanguages.JSharp = False
        g_RegisteredLanguages.ASP = False
        g_RegisteredLanguages.CSS = False

        ' Values are trimmed before use, so a code made only of spaces is treated as empty and
        ' skipped.
        userName = Trim(g_objOptions.Registration.UserName)
        RegistrationCodes(0) = Trim(g_objOptions.Registration.RegistrationCode_DeveloperSuite)
        RegistrationCodes(1) = Trim(g_objOptions.Registration.RegistrationCode_Basic)
        RegistrationCodes(2) = Trim(g_objOptions.Registration.RegistrationCode_CSharp)
        RegistrationCodes(3) = Trim(g_objOptions.Registration.RegistrationCode_JSharp)
        UpgradeRegistrationCode = Trim(g_objOptions.Registration.UpgradeRegistrationCode)


        ' The flags are only ever set to True in this loop, so any one valid code is enough and
        ' the order of the slots does not matter.
        For iOption = 0 To RegistrationCodes.Length - 1
            RegistrationCode = RegistrationCodes(iOption)
            If Not RegistrationCode = "" Then
                productCode = getProductCode(userName, RegistrationCode)
                Select Case productCode
                    ' A full product code enables all five languages.
                    Case en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008
                        g_RegisteredLanguages.Basic = True
                        g_RegisteredLanguages.CSharp = True
                        g_RegisteredLanguages.JSharp = True
                        g_RegisteredLanguages.ASP = True
                        g_RegisteredLanguages.CSS = True
                    ' An upgrade code also needs a non-empty upgrade registration code that passes
                    ' isPuraniChabi. It then enables four languages; CSS is left as it was.
                    Case en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE
                        If UpgradeRegistrationCode = "" Then
                            'Keep going
                        ElseIf isPuraniChabi(userName, Trim(UpgradeRegistrationCode), productCode) Then
                            g_RegisteredLanguages.Basic = True
                            g_RegisteredLanguages.CSharp = True
                            g_RegisteredLanguages.JSharp = True
                            g_RegisteredLanguages.ASP = True
                        End If
                End Select
            End If
        Next

    End Sub

    Private Function isPuraniChabi(ByVal UserName As String, ByVal RegistrationCode As String, ByRef ProductCode As en_PRODUCT_CODES) As Boolean
        Dim i As Integer
        Dim rego As New clsLicenseKey
        Dim code As Int64
        Dim sPart() As String
        Dim IsUpgrade As Boolean = False
        Try
            'Upgrade registration code is in the format 12345678-12345678-1234-1234-05-02 where 12345678 is the hex encrypted username
            sPart = RegistrationCode.Split("-"c)
            code = CType("&H" + sPart(0), Long)
        Catch ex As Exception
            'Do nothing -- keep going.
        End Try

        ' Linear search of g_UpgradeproductCodes; the first match ends it.
        For i = 0 To g_UpgradeproductCodes.Length - 1
            If code = g_UpgradeproductCodes(i) Then
                IsUpgrade = True
                Exit For
            End If
        Next

        ' ProductCode is ByRef, so the caller's variable is overwritten with the upgrade code or
        ' PRODUCT_CODE_NONE.
        If IsUpgrade Then
            ProductCode = en_PRODUCT_CODES.PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE
        Else
            ProductCode = en_PRODUCT_CODES.PRODUCT_CODE_NONE
        End If
        Return IsUpgrade

    End Function

    '********************************************************************
    'Description:   Validate a supplied registration code
    '               against the specified userId
    '********************************************************************

    Private Function getProductCode(ByVal UserName As String, ByVal RegistrationCode As String) As en_PRODUCT_CODES
        ' Both event targets are cleared first, so values from an earlier code cannot leak into
        ' this check.
        m_ProductCode = 0
        m_RegisteredCode = ""

        'Register the Chabi
        Chabi(UserName, RegistrationCode)

        Dim bIsCryWin2000 As Boolean = False
        Dim intCount1 As Integer
        Dim intCount2 As Integer
        Dim key As Byte() = Main.chorkey
        Dim Words() As String = Main.getChor()
        Dim CryWin2000() As Char
        Dim userNameChars() As Char = UserName.ToCharArray
        Dim Code() As String
        Dim sYear As String
        Dim sDecimal As String
        Dim sTheRest As String
        Dim iYear As Integer
        Dim iDecimal As Integer
        Dim sHexYear As String
        Dim sHexDecimal As String


        'Check the user name against each of the decrypted phrases
        For intCount1 = 0 To Words.Length - 1
            ' Each entry from Main.getChor is decrypted with Main.chorkey, saltValue and
            ' initVector, and the result is compared with the user name.
            CryWin2000 = clsEandD.Decrypt(Words(intCount1), key, saltValue, initVector).ToCharArray

            'Only go into detailed check if in the correct format
            If CryWin2000.Length = UserName.Length Then
                bIsCryWin2000 = True

                For intCount2 = 0 To CryWin2000.Length - 1
                    If userNameChars(intCount2) <> CryWin2000(intCount2) Then
                        bIsCryWin2000 = False
                        Exit For
                    End If
                Next
            End If

        Next

        'If the user name matches a phrase then it is not a valid registration
        If bIsCryWin2000 Then
            Return 0
        End If

        If RegistrationCode Is Nothing Then
            Return 0
        End If

        ' A valid code has exactly five dash-separated fields, and its third field is four hex
        ' digits.
        Code = RegistrationCode.Split("-"c)
        If Not Code.Length = 5 Then
            Return 0
        End If

        sTheRest = Code(2)

        If Not sTheRest.Length = 4 Then
            Return 0
        End If

        ' The first two hex digits must equal the assembly's major version and the last two its
        ' minor version. For example, a third field of "0A02" gives 10 and 2, which passes for
        ' version 10.2 and returns 0 for 10.3. A non-hex digit makes Integer.Parse throw out of
        ' this method.
        sHexYear = sTheRest.Substring(0, 2)

        sHexDecimal = sTheRest.Substring(2)

        sYear = sTheRest.Substring(0, 2)
        sDecimal = sTheRest.Substring(2)

        iYear = Integer.Parse(sYear, System.Globalization.NumberStyles.HexNumber)
        iDecimal = Integer.Parse(sDecimal, System.Globalization.NumberStyles.HexNumber)

        'The registration code must be for this version of the product
        If iYear = My.Application.Info.Version.Major And iDecimal = My.Application.Info.Version.Minor Then
            Return m_ProductCode
        End If

        Return 0

    End Function


    '********************************************************************
    'Description:   Run the registration check; its events return the
    '               registered code and product code
    '********************************************************************

    Private Sub Chabi(ByVal UserName As String, ByVal RegistrationCode As String)

        ' A fresh checker is created for each code. Assigning the WithEvents field wires its
        ' handlers and setting it to Nothing unwires them, so only events raised during ChabiWala
        ' update m_RegisteredCode and m_ProductCode.
        CheckRegistration = New clsChabiWala
        CheckRegistration.ChabiWala(UserName, RegistrationCode)
        CheckRegistration = Nothing

    End Sub

    Private Sub CheckRegistration_RegisteredProductCode(ByRef ProductCode As en_PRODUCT_CODES) Handles CheckRegistration.RegisteredProductCode
        ' Captures the product code for getProductCode to return.
        m_ProductCode = ProductCode
    End Sub


    '*******************************************************************
    'Name: RemoveToolbar
    'Purpose : Remove the toolbar when addin closes
    '********************************************************************

    Public Sub RemoveToolbar()
        Dim bars As Microsoft.VisualStudio.CommandBars.CommandBars
        Dim cbToolBar As Microsoft.VisualStudio.CommandBars.CommandBar
        Dim Message As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "Remove Toolbar", "")
            ' Does nothing if no toolbar exists.
            If Not g_objToolbar Is Nothing Then
                g_objTrace.LogTrace("Remember Toolbar configuration")
                'Remember the current preferences
                Try
                    ' Saves the current placement so CreateToolbar can restore it on the next
                    ' build; a failure here is ignored.
                    With g_objToolbar
                        g_objOptions.Toolbar.Position = .Position
                        g_objOptions.Toolbar.Index = .RowIndex
                        g_objOptions.Toolbar.Left = .Left
                        g_objOptions.Toolbar.Top = .Top
                    End With
                Catch ex As Exception
                End Try

                Message = "Set RowIndex=-1"
                Try
                    'Remove Toolbar from row
                    Message = "Set RowIndex=-1"
                    ' Takes the toolbar off its row and then deletes the first command bar with
                    ' the toolbar's name; failures are ignored so the global is still cleared.
                    g_objToolbar.RowIndex = -1

                    'Delete any existing toolbar
                    Message = "Remove toolbar"
                    bars = CType(g_objDTE.CommandBars, Microsoft.VisualStudio.CommandBars.CommandBars)
                    For Each cbToolBar In bars
                        If (cbToolBar.Name = "VSNetcodePrintToolbar") Then
                            g_objTrace.LogTrace("Delete toolbar")
                            cbToolBar.Delete()
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try

                Message = "set toolbar object to Nothing"
                ' Cleared even if the delete failed, so later calls become no-ops.
                g_objToolbar = Nothing
            End If

        Catch ex As Exception
            ShowError(ex, Message)
        End Try
    End Sub

    '********************************************************************
    'Name: RemoveAddinMenu
    'Purpose : Remove the addin menu entries
    '********************************************************************

    Public Sub RemoveAddinMenu()

        Dim Message As String = ""

        Try

            g_objTrace.SetContext(COMPONENT_NAME, "RemoveAddinMenu", "")

            ' Deleting the top-level popup removes all of its submenus and buttons. The reference
            ' is not cleared, so a second call (Dispose after OnDisconnection) tries again, and
            ' that error is swallowed.
            If Not m_MyMenuCommandBarControl Is Nothing Then
                m_MyMenuCommandBarControl.Delete()
            End If

            If Not m_CodeWindowCommandBarControl Is Nothing Then
                m_CodeWindowCommandBarControl.Delete()
            End If

        Catch ex As Exception
        End Try

    End Sub

    '********************************************************************
    'Name: Handle events: Change
    'Purpose : Set the printwhat from toolbar
    '********************************************************************

    Private Sub oPrintWhat_Change(ByVal Ctrl As Microsoft.VisualStudio.CommandBars.CommandBarComboBox) Handles oPrintWhat.Change
        Dim Message As String = ""

        Try
            g_objTrace.SetContext(COMPONENT_NAME, "RemoveAddinMenu", "")
            g_objTrace.LogTrace(Ctrl.Text)
            ' The displayed text must equal one of these spaced literals exactly, apart from case.
            ' Unlike SetPrintWhat, spaces are not removed, and text that matches nothing leaves
            ' PrintWhat unchanged.
            Select Case Ctrl.Text
                Case "Current Solution"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSolution
                Case "Current Selection"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentSelection
                Case "Current Project"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProject
                Case "Current ProjectItem"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProjectItem
                Case "Current Namespace"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentNamespace
                Case "Current Class"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentClass
                Case "Current Module"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentModule
                Case "Current Procedure"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCurrentProcedure
                Case "Selected Projects"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjects
                Case "Selected Project Items"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwSelectedProjectItems
                Case "Current Solution Details"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwSolutionDetails
                Case "Current Project Details"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwProjectDetails
                Case "Custom Selection"
                    g_objOptions.General.PrintWhat = enPrintWhat.pwCustomSelection
            End Select

        Catch ex As Exception
            ShowError(ex, Message)
        End Try

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes only the menu; toolbar removal and the options save happen in OnDisconnection.
        RemoveAddinMenu()
    End Sub
End Class
