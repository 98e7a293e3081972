Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Globalization

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports C1.Win.C1Preview
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Configuration.Install
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

''' <summary>
''' Module members are shared, so each g_ field below is one process-wide value. The routines here
''' read the current solution, project, project item and printing mode from those fields. Callers
''' must set them before building header or footer text or expanding tabs.
''' </summary>
Module Main
    ''' <summary>
    ''' Passed as the component argument of g_objTrace.SetContext in this module's routines, so that
    ''' trace context names this module together with the routine name.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "basMain"
    Friend Const g_VSNETcodeprint_2008_PrivateKey As String = "PRIVATE_KEY_PLACEHOLDER"
    Friend Const g_VSNETcodeprint_2008_Upgrade_PrivateKey As String = "UPGRADE_PRIVATE_KEY_PLACEHOLDER"
    ' Help related APIs
    Friend Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Long
    ''' <summary>
    ''' A Declare with no Ansi or Unicode modifier marshals strings as ANSI, which matches the A
    ''' alias; nShowCmd takes a show flag such as SW_SHOWNORMAL.
    ''' </summary>
    Friend Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' uCommand takes one of the HH_ constants below; what dwData carries depends on the command
    ''' chosen.
    ''' </summary>
    Friend Declare Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Long, ByVal pszFile As String, ByVal uCommand As Long, ByVal dwData As Long) As Long
    Friend Const SW_SHOWNORMAL As Short = 1
    Friend Const HH_DISPLAY_TOPIC As Integer = &H0
    Friend Const HH_SET_WIN_TYPE As Integer = &H4
    Friend Const HH_GET_WIN_TYPE As Integer = &H5
    Friend Const HH_GET_WIN_HANDLE As Integer = &H6
    Friend Const HH_DISPLAY_TEXT_POPUP = &HE 'display string resource id or text in a popup window
    Friend Const HH_HELP_CONTEXT = &HF 'display mapped numeric value in dwData
    Friend Const HH_TP_HELP_CONTEXTMENU = &H10 'text popup help, same as WinHelp HELP_CONTEXTMENU
    Friend Const HH_TP_HELP_WM_HELP = &H11 'text popup help, same as WinHelp HELP_WM_HELP

    ' API functions to enable/disable window close items
    Public Declare Function GetSystemMenu Lib "user32" Alias "GetSystemMenu" (ByVal hWnd As IntPtr, ByVal revert As Boolean) As IntPtr
    ''' <summary>
    ''' Used by EnableExit together with the handle from GetSystemMenu. The item is named by its
    ''' command id (SC_CLOSE), because no MF_BYPOSITION flag is added.
    ''' </summary>
    Public Declare Function EnableMenuItem Lib "user32" Alias "EnableMenuItem" (ByVal hMenu As IntPtr, ByVal item As Integer, ByVal enab As Integer) As Boolean
    Const SC_CLOSE As Integer = &HF060&
    Const MF_ENABLED As Integer = &H0&
    ''' <summary>
    ''' EnableExit ORs MF_DISABLED with MF_GRAYED (1 Or 2 = 3), so Close is both unusable and drawn
    ''' grey; passing MF_ENABLED (0) restores it.
    ''' </summary>
    Const MF_GRAYED As Integer = &H1&
    Const MF_DISABLED As Integer = &H2&

    ' API functions to select a folder/directory
    Friend Const BIF_RETURNONLYFSDIRS As Integer = &H1
    ''' <summary>
    ''' The BIF_ values are bit flags meant to be ORed together into a folder-browse flags value;
    ''' MAX_PATH is the classic Windows path buffer length.
    ''' </summary>
    Friend Const BIF_DONTGOBELOWDOMAIN As Integer = &H2
    Friend Const BIF_BROWSEFORCOMPUTER As Integer = &H1000
    Friend Const MAX_PATH As Integer = 260

    'Type BrowseInfo for SHBrowseForFolder
    Private Structure BrowseInfo
        ''' <summary>
        ''' The fields follow the order of the shell's folder-browse information block, because the
        ''' API reads them by position.
        ''' </summary>
        Private hwndOwner As Long
        Private pIDLRoot As Long
        Private pszDisplayName As Long
        Private lpszTitle As Long
        Private ulFlags As Long
        Private lpfnCallback As Long
        Private lParam As Long
        Private iImage As Long
    End Structure

    'This function will create initial empty folder list on Browse Dialog.
    Private Declare Function SHBrowseForFolder Lib "shell32" (ByVal lpbi As BrowseInfo) As Long


    ''' <summary>
    ''' BitBlt with vbSrcCopy copies a pixel rectangle unchanged from one device context to another.
    ''' Every DC from GetDC must be returned with ReleaseDC, and every DC from CreateCompatibleDC
    ''' must be freed with DeleteDC, or GDI handles leak.
    ''' </summary>
    Public Declare Function BitBlt Lib "gdi32" (ByVal hDestDC As Long, ByVal X As Long, ByVal Y As Long, ByVal nWidth As Long, ByVal nHeight As Long, ByVal hSrcDC As Long, ByVal xSrc As Long, ByVal ySrc As Long, ByVal dwRop As Long) As Long
    Public Declare Function SelectObject Lib "gdi32" (ByVal hDC As Long, ByVal hObject As Long) As Long

    Public Declare Function CreateCompatibleDC Lib "gdi32" Alias "CreateCompatibleDC" (ByVal hDC As Long) As Long
    Public Declare Function DeleteDC Lib "gdi32" Alias "DeleteDC" (ByVal hDC As Long) As Long
    ''' <summary>
    ''' Raster operation code that makes BitBlt copy the source pixels directly, ignoring the
    ''' destination.
    ''' </summary>
    Public Const vbSrcCopy As Integer = &HCC0020
    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Long, ByVal hDC As Long) As Long

    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Long) As Long

    Public Fonts() As clsFont
    Public Lines As stLine
    Friend g_myCommand As EnvDTE.Command
    Friend g_AddinInstance As Object
    Friend g_Application As DTE2
    Friend g_ApplicationObject As DTE2
    Friend g_CancelledDueToUnregisteredVersion As Boolean
    Friend g_ClosePreview As Boolean
    Friend g_ColumnStart() As Double
    Friend g_CurrentCodeElement As EnvDTE.CodeElement
    Friend g_CurrentIndentLevel As Integer
    Friend g_CurrentMember As String
    Friend g_CurrentOperation As enOperations
    ''' <summary>
    ''' GetMacroValue reads this to decide which macros resolve. Project macros fill only in
    ''' PRINTING_SOURCE_CODE or PRINTING_PROCEDURE_INDEX; item file names and modification times
    ''' fill only in PRINTING_SOURCE_CODE. The zero an unset field holds is not an enPrinting
    ''' member, so it blanks them all.
    ''' </summary>
    Friend g_CurrentPrintingMode As enPrinting
    ''' <summary>
    ''' Read by GetMacroValue and ReplaceTabsWithSpaces; while it is Nothing, ReplaceTabsWithSpaces
    ''' ignores the language options and uses the DefaultTabSize passed in.
    ''' </summary>
    Friend g_CurrentProject As EnvDTE.Project
    ''' <summary>
    ''' Source of the item name, file names and last write time in GetMacroValue. Its code-model
    ''' language picks the tab size in ReplaceTabsWithSpaces.
    ''' </summary>
    Friend g_CurrentProjectItem As EnvDTE.ProjectItem
    ''' <summary>
    ''' GetMacroValue replaces {Solution Name} with the file name of this solution's FullName, or
    ''' with nothing while it is Nothing.
    ''' </summary>
    Friend g_CurrentSolution As EnvDTE.Solution
    Friend g_CustomSelectionHeight As Integer
    Friend g_ExportFile As String
    ''' <summary>
    ''' ShowError sets this once five error dialogs have been shown, instead of showing more.
    ''' </summary>
    Friend g_fCancelPrinting As Boolean
    Friend g_fLoading As Boolean
    Friend g_fLoadingSavedSelection As Boolean
    Friend g_fRefreshCustomSelection As Boolean
    Friend g_frmOptions As frmOptions
    Friend g_fShutDownInProgress As Boolean
    Friend g_fUserKnows As Boolean
    Friend g_hCurrentCodeModuleWnd As Integer
    Friend g_IndentAfter As Long
    Friend g_IndentBefore As Long
    Friend g_Initialised As Boolean
    Friend g_InitializingAddin As Boolean
    Friend g_InstalledLanguages As stInstalledLanguages
    Friend g_LineNumber As Integer
    Friend g_LoadingFonts As Boolean
    Friend g_MemberLineCount As Integer
    Friend g_objAddIn As EnvDTE.AddIn
    ''' <summary>
    ''' getSelectedProject reads SelectedItems from this object, so it must be assigned before that
    ''' function is called.
    ''' </summary>
    Friend g_objDTE As DTE2
    Friend g_objMacrosDTE As DTE2
    Friend g_OpenExportedFile As Boolean
    Friend g_objToolbar As CommandBar
    Friend g_ProductCode As String
    Friend g_ProductDisplayName As String
    Friend g_ProductName As String
    Friend g_ProductVersion As String
    Friend g_ProjectItemCount As Integer
    Friend g_ProjectItemLineCount As Integer
    Friend g_ProjectName As String
    Friend g_Prompted As Boolean
    Friend g_RefCountRegTools As Integer
    Friend g_RegisteredLanguages As stRegisteredLanguages
    Friend g_RegisteredVersion As Integer
    Friend g_SomeOutputGenerated As Boolean
    Friend g_TocPageNumber As Integer
    Friend g_TwoWordKeywords() As Microsoft.VisualBasic.Collection
    Friend g_wndCustomSelection As EnvDTE.Window
    Friend g_LoadingOptions As Boolean
    Friend g_objMessages As clsMessages
    Friend g_CurrentCultureInfo As CultureInfo
    ''' <summary>
    ''' Incremented by ShowError for each dialog it shows; nothing in this module resets it, so the
    ''' limit of five holds until other code clears it.
    ''' </summary>
    Friend g_ErrorCount As Integer
    Friend g_ScriptMarkerLineNumber As Integer
    Friend g_CurrentFileName As String
    Friend g_BeginningOfLine As Boolean
    Friend g_CurrentScriptingLanguage As enSupportedLanguages
    Friend g_CurrentScriptType As enScriptTypes
    Friend g_DefaultServerSideScriptingLanguage As enSupportedLanguages
    Friend g_DefaultClientSideScriptingLanguage As enSupportedLanguages
    Friend g_DefaultServerSideScriptingLanguageChanged As Boolean
    Friend g_DefaultClientSideScriptingLanguageChanged As Boolean

    ' could be one of a number of different variants

    Friend vsPrjKindVBProject As String = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
    Friend vsPrjKindCSharpProject As String = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
    Friend vsPrjKindJSharpProject As String = "{E6FDF86B-F3D1-11D4-8576-0002A516ECE8}"
    Friend vsPrjKindASPProject As String = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}"
    ''' <summary>
    ''' Compared with FileCodeModel.Language by isBasicProjectItem, isCSharpProjectItem and
    ''' isJSharpProjectItem; the language comes from the code model, not from the file extension.
    ''' </summary>
    Friend vsCMLanguageCSharp As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
    Friend vsCMLanguageBasic As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
    Friend vsCMLanguageJSharp As String = "{E6FDF8BF-F3D1-11D4-8576-0002A516ECE8}"

    ''' <summary>
    ''' Fixed culture for the ToUpper calls in DecodeProjectKind, so upper-casing the GUID letters
    ''' does not vary with the user's regional settings.
    ''' </summary>
    Friend g_enUS As New CultureInfo("en-US")

    ''' <summary>
    ''' Lower-case extensions without a dot. hasFileCodeModel strips the dot from a file's
    ''' extension, lowercases it and looks for an exact entry. For example, "Main.VB" becomes "vb"
    ''' and is opened in code view first, while an extension missing from this list skips that step.
    ''' </summary>
    Friend FileExtensions() As String = {"addin", "asax", "ascx", "ashx", "asmx", "aspx", "config", "cs", "css", _
                                         "jsl", "htm", "html", "js", "master", "myapp", "rdlc", _
                                         "resx", "skin", "settings", "sitemap", "vb", "vbs", _
                                         "xml", "xsd", "xslt"}


    Friend g_colKeywords As New Collection
    Friend g_colSavedSelection As New Collection

    Friend g_imgOutlines As New ImageList

    Friend g_objCodeProcessor As New clsCodeProcessor
    Friend g_objDrawConnections As New clsAnalyseConnections

    Friend g_ObjFonts As New clsFonts


    ''' <summary>
    ''' isCSharpFunctionDeclaration asks this object whether the word before a parenthesis is a C#
    ''' keyword.
    ''' </summary>
    Friend g_objKeywords As New clsKeywords
    ''' <summary>
    ''' Supplies the header and footer codes, the ExcludeFiles text and the per-language tab sizes
    ''' read by routines in this module.
    ''' </summary>
    Friend g_objOptions As New clsOptions
    Friend g_objTrace As New clsTrace
    Friend g_xmlOptions As New System.Xml.XmlDocument
    Friend g_xmlTagPreferences As New System.Xml.XmlDocument
    Friend g_HTMLElementProfiles As New clsHTMLElementProfiles
    Friend g_colElementIndents As New Microsoft.VisualBasic.Collection
    Friend chorkey() As Byte = New Byte(31) {} ' 32-byte key

    Friend saltValue As String = "SALT_PLACEHOLDER"
    Friend initVector As String = "IV_PLACEHOLDER16"

    ''' <summary>
    ''' Integer codes; 8888 and 8889 are the same values as PRODUCT_CODE_VSNETCODEPRINT_2008 and
    ''' PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE in en_PRODUCT_CODES.
    ''' </summary>
    Friend g_UpgradeproductCodes() As Integer = {
            3292,
            7377,
            7378,
            7379,
            7380,
            8157, ' Addins
            8185,
            8880, ' DeveloperSuite trial key
            8883, ' DeveloperSuite Pro
            8885, ' DeveloperSuite Studio
            8888, ' Product code for DeveloperSuite2 Final Release version
            8889,' Product code for DeveloperSuite2 Release version
            9990, ' VBCodePrint2005
            9991, ' CSharpCodePrint2005,
            9992 ' JSharpCodePrint2005
        }

    ''' <summary>
    ''' Unlike StartsWith and Includes, this uses String.EndsWith, which compares case-sensitively
    ''' under the current culture and ignores Option Compare Text. EndsWith("File.VB", ".vb") is
    ''' therefore False.
    ''' </summary>
    Friend Function EndsWith(ByRef Source As String, ByRef SearchString As String) As Boolean
        EndsWith = Source.EndsWith(SearchString)
    End Function
    ''' <summary>
    ''' InStr with CompareMethod.Text ignores case, so StartsWith("Public Sub", "public") is True.
    ''' An empty SearchString makes InStr return the start position 1, so the result is then True.
    ''' </summary>
    Friend Function StartsWith(ByRef Source As String, ByRef SearchString As String) As Boolean
        StartsWith = (InStr(1, Source, SearchString, CompareMethod.Text) = 1)
    End Function
    ''' <summary>
    ''' Case-insensitive like StartsWith; any position of 1 or more counts, and an empty
    ''' SearchString also yields True.
    ''' </summary>
    Friend Function Includes(ByRef Source As String, ByRef SearchString As String) As Boolean
        Includes = (InStr(1, Source, SearchString, CompareMethod.Text) >= 1)
    End Function
    ''' <summary>
    ''' Joins two bytes into a 16-bit value and sign-extends it when the high byte's top bit is set.
    ''' Lo &amp;H34 with Hi &amp;H12 gives 4660. Lo &amp;HFF with Hi &amp;HFF gives 65535 Or
    ''' &amp;HFFFF0000, which is -1.
    ''' </summary>
    Public Function MakeWord(ByVal LoByte As Byte, ByVal HiByte As Byte) As Double
        If (HiByte And &H80) Then
            MakeWord = (CLng(HiByte) * 256 + CLng(LoByte)) Or &HFFFF0000
        Else
            MakeWord = CLng((HiByte * 256) + LoByte)
        End If
    End Function
    ''' <summary>
    ''' Returns the text after the first case-insensitive occurrence of SearchString, or "" when it
    ''' is absent. For "key::value" and "::", pos is 4 and Mid starts at 6, giving "value". The
    ''' length Len(Source)-pos may exceed what is left, and Mid simply stops at the end.
    ''' </summary>
    Friend Function After(ByRef Source As String, ByRef SearchString As String) As String
        Dim pos As Integer
        pos = InStr(1, Source, SearchString, CompareMethod.Text)
        If pos = 0 Then
            After = ""
        Else
            After = Mid(Source, Len(SearchString) + pos, Len(Source) - pos)
        End If
    End Function
    ''' <summary>
    ''' Returns the text before the first case-insensitive occurrence. "Name=Value" with "=" gives
    ''' "Name". A SearchString at position 1 also gives "", the same as not found.
    ''' </summary>
    Friend Function Before(ByRef Source As String, ByRef SearchString As String) As String
        Dim pos As Integer
        pos = InStr(1, Source, SearchString, CompareMethod.Text)
        If pos = 0 Then
            Before = ""
        Else
            Before = Mid(Source, 1, pos - 1)
        End If
    End Function
    Friend Function getChor() As String()
        Dim Chor(1) As String
        Chor(0) = "ENCRYPTED_VALUE_PLACEHOLDER_1"
        Chor(1) = "ENCRYPTED_VALUE_PLACEHOLDER_2"
        getChor = Chor
    End Function
    ''' <summary>
    ''' The line is trimmed first, so indented comments count. The REM test goes through the
    ''' case-insensitive StartsWith, so "rem x" matches, but a bare "REM" with nothing after it does
    ''' not, because Trim removed the space the test needs.
    ''' </summary>
    Friend Function LineStartsWithComment(ByVal Line As String) As Boolean
        Dim Buffer As String = ""
        Buffer = Trim(Line)
        Return StartsWith(Buffer, "'") Or StartsWith(Buffer, "REM ")
    End Function
    ''' <summary>
    ''' Reads the node's Tag as text and converts it with CInt into ObjectType. A Nothing node
    ''' leaves ObjectType unchanged. A non-numeric tag raises an error that is reported through
    ''' ShowError.
    ''' </summary>
    Friend Sub GetTagDetails(ByRef Node As TreeNode, ByRef ObjectType As Integer)
        Dim szMethodName As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "GetTagDetails", "")
            Dim szTag As String = ""
            If Node IsNot Nothing Then
                szTag = Node.Tag.ToString()
                ObjectType = CInt(szTag)
            End If

        Catch ex As Exception
            ShowError(ex, szMethodName)
        End Try
    End Sub ' GetTagDetails
    Friend Function GetMacroValue(ByVal szElement As String) As String
        ' -------------------------------------------------------------------------------------------
        '  Replace macros used in HeaderCodes/FooterCodes settings with the relevant runtime values.
        '
        '    {Blank}                             Empty string - used to align page number fields left, 
        '                                        center or right when only a single number is used
        '    {Date}                              Current date
        '    {Time}                              Current time
        '    {Datetime}                          Current date and time
        '    {Page Number}                       Current page number and number of pages
        '    {Page Number Only}                  current page number
        '    {Project Name}                      Name of active project
        '    {Project Long Filename}             Path and Filename of active project
        '    {Project short Filename}            Filename without the path
        '    {Project Version}                   Version number of project (as defined in the Properties are
        '    {Project Last Modified}             Date/time that the active project was last modified
        '    {ProjectItem Name}                  Name of active project item
        '    {ProjectItem Long Filename}         Path and Filename of active project item
        '    {ProjectItem Short Filename}        Filename without the path
        '    {ProjectItem Last Modified}         Date/time that the active project item was last modified
        '    {Year}                              Current year
        '    {Solution Name}                     Name of active solution
        ' -------------------------------------------------------------------------------------------

        Dim szMethodName As String = ""
        ' The Catch below is empty, so after an exception the text is returned with only the
        ' replacements completed so far.
        GetMacroValue = ""
        Try
            Dim szElementName As String
            Dim sz As String
            g_objTrace.SetContext(COMPONENT_NAME, "GetMacroValue", "")
            ' Every macro here is found with String.Contains and String.Replace, which compare
            ' ordinally and case-sensitively, so "{solution name}" in lower case is left in the
            ' output.
            szElementName = "{Solution Name}"
            If szElement.Contains(szElementName) Then
                ' In this branch the whole element text is cleared, not just the macro, so any
                ' literal text around {Solution Name} is lost too.
                If IsMacrosIDE() Then
                    szElement = ""
                ElseIf g_CurrentSolution IsNot Nothing Then
                    ' Path.GetFileName keeps the extension: a solution at "C:\src\Shop.sln" prints
                    ' as "Shop.sln".
                    szElement = szElement.Replace(szElementName, Path.GetFileName(g_CurrentSolution.FullName))
                Else
                    szElement = szElement.Replace(szElementName, "")
                End If
            End If
            szElementName = "{Project Name}"
            If szElement.Contains(szElementName) Then
                ' In every other printing mode, such as the table of contents or the cover sheet,
                ' the macro is removed rather than left as raw text.
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_PROCEDURE_INDEX, enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProject IsNot Nothing Then
                            ' When the project name is an existing folder path, only its last
                            ' segment is printed: "C:\Sites\Shop" becomes "Shop". Directory.Exists
                            ' resolves a relative name against the process's current directory.
                            If Directory.Exists(g_CurrentProject.Name) Then
                                Dim di As New DirectoryInfo(g_CurrentProject.Name)
                                szElement = szElement.Replace(szElementName, di.Name)
                            Else
                                szElement = szElement.Replace(szElementName, g_CurrentProject.Name)
                            End If
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{Project Long Filename}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_PROCEDURE_INDEX, enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProject IsNot Nothing Then
                            szElement = szElement.Replace(szElementName, g_CurrentProject.FullName)
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{Project Short Filename}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_PROCEDURE_INDEX, enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProject IsNot Nothing Then
                            szElement = szElement.Replace(szElementName, Path.GetFileName(g_CurrentProject.FullName))
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{ProjectItem Name}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_PROCEDURE_INDEX, enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProjectItem IsNot Nothing Then
                            szElement = szElement.Replace(szElementName, g_CurrentProjectItem.Name)
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{ProjectItem Long Filename}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    ' Narrower than the project macros above: item file names resolve only while
                    ' printing source code, so they come out blank in a procedure index.
                    Case enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProjectItem IsNot Nothing Then
                            szElement = szElement.Replace(szElementName, g_CurrentProjectItem.FileNames(0))
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{ProjectItem Short Filename}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProjectItem IsNot Nothing Then
                            szElement = szElement.Replace(szElementName, Path.GetFileName(g_CurrentProjectItem.FileNames(0)))
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{ProjectItem Last Modified}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    Case enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProjectItem IsNot Nothing Then
                            ' The write time is formatted with ToString, so its layout follows the
                            ' current culture.
                            sz = System.IO.Path.GetFullPath(g_CurrentProjectItem.FileNames(0))
                            szElement = szElement.Replace(szElementName, IO.File.GetLastWriteTime(sz).ToString())
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{Project Last Modified}"
            If szElement.Contains(szElementName) Then
                Select Case g_CurrentPrintingMode
                    ' Although it is a project-level macro, this one resolves only while printing
                    ' source code, and it uses the write time of the project file itself.
                    Case enPrinting.PRINTING_SOURCE_CODE
                        If g_CurrentProject IsNot Nothing Then
                            sz = System.IO.Path.GetFullPath(g_CurrentProject.FullName)
                            szElement = szElement.Replace(szElementName, IO.File.GetLastWriteTime(sz).ToString())
                        Else
                            szElement = szElement.Replace(szElementName, "")
                        End If

                    Case Else
                        szElement = szElement.Replace(szElementName, "")
                End Select
            End If
            szElementName = "{Project Version}"
            ' Replaced in every printing mode. My.Application.Info.Version is the version of the
            ' running assembly, not of the active project.
            szElement = szElement.Replace(szElementName, My.Application.Info.Version.ToString())
            szElementName = "{Date}"
            ' FormatDateTime's long formats follow the current culture. {Datetime} is not changed
            ' by the {Date} replacement, because "{Date}" needs the closing brace right after
            ' "Date".
            szElement = szElement.Replace(szElementName, FormatDateTime(Now, DateFormat.LongDate))
            szElementName = "{Time}"
            szElement = szElement.Replace(szElementName, FormatDateTime(Now, DateFormat.LongTime))
            szElementName = "{Datetime}"
            ' Date and time are joined with two spaces.
            szElement = szElement.Replace(szElementName, FormatDateTime(Now, DateFormat.LongDate) & "  " & FormatDateTime(Now, DateFormat.LongTime))
            szElementName = "{Year}"
            ' The "yyyy" custom format always gives four digits.
            szElement = szElement.Replace(szElementName, Now.ToString("yyyy"))
            szElementName = "{Blank}"
            ' Removing {Blank} lets a header or footer section hold a code that prints nothing.
            szElement = szElement.Replace(szElementName, "")

            ' Splitting {Page Number} up into two possible macros - 
            ' 1. {Page Number} - prints both the current page number and number of pages in full. E.g. Page 1 of 12
            '          To print 'Page :  Pagecount(0), PageCount(1), PageCount(2)
            ' 2. {Page Number Only} - Current page number only
            '          To print 'Page' : PageCount(0) 
            If szElement.Contains("{Page Number}") Then
                ' Page numbers are unknown while this text is built, so the macro becomes
                ' placeholder text naming PageNo and PageCount. The two page macros never overlap,
                ' because "{Page Number}" needs the brace right after "Number".
                szElement = szElement.Replace("{Page Number}", "~~~[PageNo~~~] of ~~~[PageCount~~~]")
            End If
            If szElement.Contains("{Page Number Only}") Then
                szElement = szElement.Replace("{Page Number Only}", "~~~[PageNo~~~]")
            End If

        Catch ex As Exception
        End Try
        Return szElement
    End Function ' GetMacroValue
    ''' <summary>
    ''' Nothing inside the Try can throw, so as written this returns False.
    ''' </summary>
    Friend Function IsMacrosIDE() As Boolean
        IsMacrosIDE = True
        Try
            IsMacrosIDE = False
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Each section is expanded separately and the three are joined with "|" as left|center|right.
    ''' For example, Left "{Year}", Center "" and Right "{Blank}" give "&lt;year&gt;||". A "|" typed
    ''' inside a section cannot be told apart from a separator.
    ''' </summary>
    Friend Function GetHeaderText() As String
        Dim szMethodName As String = ""
        GetHeaderText = ""
        Try
            Dim HeaderLeft, HeaderCenter, HeaderRight As String
            Dim tagHeaderCodes As stHeaderCodes
            g_objTrace.SetContext(COMPONENT_NAME, "GetHeaderText", "")
            HeaderLeft = ""
            HeaderCenter = ""
            HeaderRight = ""
            ' The sections come from the current options, so g_objOptions must be loaded before
            ' this runs.
            tagHeaderCodes = g_objOptions.PageLayout.HeaderCodes
            HeaderLeft = GetMacroValue(tagHeaderCodes.Left)
            HeaderCenter = GetMacroValue(tagHeaderCodes.Center)
            HeaderRight = GetMacroValue(tagHeaderCodes.Right)
            GetHeaderText = HeaderLeft & "|" & HeaderCenter & "|" & HeaderRight
        Catch ex As System.Exception
            ShowError(ex, szMethodName)
        End Try
    End Function
    ''' <summary>
    ''' Mirrors GetHeaderText using the footer codes; the result keeps the same left|center|right
    ''' layout with "|" separators.
    ''' </summary>
    Friend Function GetFooterText() As String
        Dim szMethodName As String = ""
        GetFooterText = ""
        Try
            Dim FooterLeft, FooterCenter, FooterRight As String
            Dim tagFooterCodes As stFooterCodes
            g_objTrace.SetContext(COMPONENT_NAME, "GetFooterText", "")
            FooterLeft = ""
            FooterCenter = ""
            FooterRight = ""

            tagFooterCodes = g_objOptions.PageLayout.FooterCodes
            FooterLeft = GetMacroValue(tagFooterCodes.Left)
            FooterCenter = GetMacroValue(tagFooterCodes.Center)
            FooterRight = GetMacroValue(tagFooterCodes.Right)
            GetFooterText = FooterLeft & "|" & FooterCenter & "|" & FooterRight
        Catch ex As System.Exception
            ShowError(ex, szMethodName)
        End Try
    End Function
    ''' <summary>
    ''' Collapses an ascending list of page numbers separated by ", " into ranges. "1, 2, 3, 5"
    ''' becomes "1-3, 5", while a run of only two pages stays listed: "1, 2, 5" is unchanged.
    ''' </summary>
    Friend Function CompressPageRange(ByRef szPages As String) As String
        Dim szMethodName As String = ""
        CompressPageRange = ""
        Dim Count As Integer
        Try
            Dim i, lPage As Integer
            Dim arrPages() As String
            Dim Coalesced As String
            g_objTrace.SetContext(COMPONENT_NAME, "CompressPageRange", "")
            Coalesced = ""
            If szPages = "" Then
                CompressPageRange = szPages
                Exit Function
            End If
            If szPages = "" Then
                CompressPageRange = ""
            Else
                ' The separator must be exactly ", ". "1,2" stays one element, which fails the
                ' conversion to Integer below, so the error is reported through ShowError and ""
                ' is returned.
                arrPages = Split(szPages, ", ", -1, CompareMethod.Text)
                lPage = arrPages(0)
                Coalesced = CStr(lPage)
                For i = 1 To arrPages.Length - 1
                    ' Val gives 0 for non-numeric text. Each page exactly one above the previous
                    ' extends the run, and Count holds how many pages were added after the run's
                    ' first page.
                    If Val(arrPages(i)) = lPage + 1 Then
                        Count = Count + 1
                    Else
                        ' When the run breaks, a run of two pages (Count 1) is written as a second
                        ' list entry. Longer runs become "first-last". The breaking page then
                        ' starts a new entry.
                        If Count = 1 Then
                            Coalesced = Coalesced & ", " & CStr(lPage)
                        End If
                        If Count > 1 Then
                            Coalesced = Coalesced & "-" & CStr(lPage)
                        End If
                        Coalesced = Coalesced & ", " & arrPages(i)
                        Count = 0
                    End If
                    ' lPage always holds the previous element, so the next comparison and any
                    ' range end use it.
                    lPage = arrPages(i)
                Next
                ' The last run has no following page to break it, so it is flushed here by the
                ' same rules.
                If Count = 1 Then
                    Coalesced = Coalesced & ", " & CStr(lPage)
                End If
                If Count > 1 Then
                    Coalesced = Coalesced & "-" & CStr(lPage)
                End If
                CompressPageRange = Coalesced
            End If
        Catch ex As System.Exception
            ShowError(ex, szMethodName)
        End Try
    End Function
    ''' <summary>
    ''' Folder that holds the running assembly; the options paths below are built from the same
    ''' folder.
    ''' </summary>
    Friend Function getAddinPath() As String
        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return Path.GetDirectoryName(objAssembly.Location)

    End Function
    ''' <summary>
    ''' Both options files sit in a "config" subfolder beside the assembly: Options.xml for current
    ''' settings and DefaultOptions.xml for the defaults.
    ''' </summary>
    Friend Function getOptionsFilenameInInstalledPath() As String
        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return IO.Path.Combine(Path.GetDirectoryName(objAssembly.Location), "config\Options.xml")

    End Function
    Friend Function getDefaultOptionsFilenameInInstalledPath() As String
        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return IO.Path.Combine(Path.GetDirectoryName(objAssembly.Location), "config\DefaultOptions.xml")

    End Function

    ''' <summary>
    ''' Builds a relative path under a fixed top folder and a folder named after the assembly. With
    ''' no drive or root, it names a location only after being combined with a store or base
    ''' directory.
    ''' </summary>
    Friend Function getOptionsFileNameInIsolatedStorage() As String
        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return String.Format("BelveNex Limited\{0}\config\Options.xml", My.Application.Info.AssemblyName)
    End Function
    Friend Function getDefaultOptionsFileNameInIsolatedStorage() As String
        Dim objAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Return String.Format("BelveNex Limited\{0}\config\DefaultOptions.xml", My.Application.Info.AssemblyName)
    End Function


    ''' <summary>
    ''' Creates TargetPath first, even when the source turns out not to exist, and overwrites any
    ''' file of the same name. Returns the full target path, or String.Empty after showing a message
    ''' box, so callers must test for an empty result.
    ''' </summary>
    Friend Function CopyFileToFolder(ByVal SourceFilename As String, TargetPath As String) As String
        Try
            Dim Filename As String
            Dim fi As New FileInfo(SourceFilename)
            Filename = fi.Name

            If Not Directory.Exists(TargetPath) Then
                Directory.CreateDirectory(TargetPath)
            End If

            fi = New FileInfo(SourceFilename)
            If fi.Exists Then
                Dim TargetFilename As String
                TargetFilename = Path.Combine(TargetPath, Filename)

                fi.CopyTo(TargetFilename, True)
                Return TargetFilename
            Else
                Dim msg As String
                msg = String.Format("{0}: Failure to copy file '{1}' to folder '{2}'. Source file does not exist", _
                    "CopyFileToFolder", SourceFilename, TargetPath)
                MsgBox(msg, MsgBoxStyle.Critical)
                Return String.Empty
            End If

        Catch Ex As Exception
            Dim msg As String
            msg = String.Format("{0}: Failure to copy file '{1}' to folder '{2}'. Error: '{3}'", _
                    "CopyFileToFolder", SourceFilename, TargetPath, Ex.ToString)
            MsgBox(msg, MsgBoxStyle.Critical)
            Return String.Empty
        End Try


    End Function
    ''' <summary>
    ''' Copies a folder tree recursively. A missing source folder does nothing and raises no error.
    ''' Files already in the target are left alone unless Overwrite is True.
    ''' </summary>
    Public Sub CopyDirectory(ByVal SourceDirectory As String, ByVal TargetDirectory As String, ByVal Overwrite As Boolean)
        Dim SourceRoot As New DirectoryInfo(SourceDirectory)
        Dim TargetRoot As New DirectoryInfo(TargetDirectory)
        Dim aFile As FileInfo

        If SourceRoot.Exists Then
            If Not TargetRoot.Exists Then TargetRoot.Create()
            ' Copy individual files
            For Each aFile In SourceRoot.GetFiles()
                If Not System.IO.File.Exists(TargetRoot.FullName & "\\" & aFile.Name) Then
                    File.Copy(aFile.FullName, TargetRoot.FullName & "\\" & aFile.Name, True)
                Else
                    If Overwrite Then
                        ' Clearing the attributes first lets the overwrite succeed when the
                        ' existing target file is read-only, which File.Copy would otherwise
                        ' refuse.
                        File.SetAttributes(TargetRoot.FullName & "\\" & aFile.Name, FileAttributes.Normal)
                        File.Copy(aFile.FullName, TargetRoot.FullName & "\\" & aFile.Name, True)
                    End If
                End If
            Next
            ' Copy subdirectories
            For Each dir As DirectoryInfo In SourceRoot.GetDirectories()
                ' Each subfolder is copied by the same routine into a folder of the same name,
                ' passing Overwrite down so the rule holds at every depth.
                CopyDirectory(dir.FullName, TargetRoot.FullName & "\\" & dir.Name, Overwrite)
            Next
            SourceRoot = Nothing
            TargetRoot = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows at most five error dialogs per run of g_ErrorCount. From the sixth error on, nothing
    ''' is shown and g_fCancelPrinting is set, so a long printout does not stack up dialogs.
    ''' </summary>
    Friend Sub ShowError(ByVal e As Exception, ByVal stage As String)
        Dim objfrmError As New frmError
        Dim msg As String
        If stage Is Nothing Then
            msg = ""
        Else
            msg = stage
        End If
        If g_ErrorCount < 5 Then
            objfrmError.ShowError(e, msg)
            g_ErrorCount += 1
        Else
            g_fCancelPrinting = True
        End If
    End Sub
    ''' <summary>
    ''' MIN and MAX lie just outside the real members, so a value v is a real reason exactly when
    ''' MIN &lt; v &lt; MAX.
    ''' </summary>
    Friend Enum AdjustmentReason As Integer
        MIN
        NEW_COLUMN
        NEW_PAGE
        MAX
    End Enum
    ''' <summary>
    ''' Decides whether text before the first "{" has a call-like signature. "public void Run(int a)
    ''' {" finds "Run", which is not a keyword, giving True. "if (x) {" finds the keyword "if",
    ''' giving False. Text with no brace, or a brace at index 0, gives False.
    ''' </summary>
    Friend Function isCSharpFunctionDeclaration(ByVal Source As String) As Boolean
        Dim pos As Integer = Source.IndexOf("{")
        Dim HasFunctionSignature As Boolean = False
        If pos > 0 Then
            Dim cc() As Char
            Dim parenlevel As Integer
            Dim szBuffer As String
            Dim i, j As Integer
            cc = Source.ToCharArray()
            parenlevel = 0
            szBuffer = ""
            ' Scans from the brace back to the start while counting parenthesis depth. Nested
            ' groups inside the parameter list, as in "Run(Func(int) f)", are skipped, and only
            ' the "(" that brings the depth back to zero triggers the name check.
            For i = pos To 0 Step -1
                Select Case cc(i)
                    Case ")"c
                        parenlevel += 1
                    Case "("c
                        parenlevel -= 1
                        If parenlevel = 0 Then

                            ' Steps back over spaces between the name and "(", records the name's
                            ' last character in pos, then walks back to the space before the name.
                            For j = (i - 1) To 0 Step -1
                                ' find beginning of name of function
                                If CStr(cc(j)) <> " " Then Exit For
                            Next
                            pos = j
                            For j = j To 0 Step -1
                                If CStr(cc(j)) = " " Then Exit For
                            Next
                            ' found start of name 
                            For j = j To pos
                                ' pos holds end of function name. j holds start of function name
                                szBuffer = szBuffer & CStr(cc(j))
                            Next
                            ' if it is a keyword it is not a function
                            HasFunctionSignature = Not (g_objKeywords.isKeyword(szBuffer, enSupportedLanguages.CSHARP))
                        End If
                    Case Else

                End Select
            Next

        Else
            HasFunctionSignature = False
        End If
        Return HasFunctionSignature

    End Function
    ''' <summary>
    ''' Tests whether any line of Source declares a Basic Sub, Function, Property, Class, Module or
    ''' Namespace. The first match decides, and MemberType is set from the keyword. With no match
    ''' the function ends without assigning, so the Boolean default False is returned and MemberType
    ''' stays vsCMElementOther.
    ''' </summary>
    Friend Function isBasicMemberDeclaration(ByVal Source As String, ByRef MemberType As vsCMElement) As Boolean
        ' The prefix allows only letters, digits, spaces, <, >, (, ) and dots, and the keyword
        ' must be followed by a space and a name character. "End Sub" therefore does not match,
        ' while "Public Shared Function Foo(" does.
        Dim pattern As String = "(?im)^\s*([A-Z0-9<>(). ])*(Sub|Function|Property|Class|Module|Namespace) [\[\]_A-Z0-9.]\w*"
        ' Pattern matches any method that has a signature (class name plus method name)
        Dim matches As MatchCollection = Regex.Matches(Source, pattern, RegexOptions.IgnoreCase)
        Dim strName As String
        MemberType = vsCMElement.vsCMElementOther
        For Each match As Match In matches
            ' This pattern always has three groups (the whole match, the prefix and the keyword),
            ' so every match passes this test.
            If match.Groups.Count > 1 Then
                Dim grp As Group

                grp = match.Groups(0)
                strName = grp.Value
                ' Under Option Compare Text this InStr ignores case. An API line such as "Private
                ' Declare Function GetDC Lib ..." makes the whole call return False at once, even
                ' if later lines would match.
                If InStr(strName, "Declare") > 0 Then
                    Return False
                End If
                ' The last group is the keyword, so "Function Foo" maps to vsCMElementFunction.
                grp = match.Groups(match.Groups.Count - 1)
                strName = grp.Value
                Select Case strName.ToLower
                    Case "sub", "function"
                        MemberType = vsCMElement.vsCMElementFunction '2 ' (0x00000002)	A function, procedure, method, or subroutine. Valid in Visual Basic, C#, C++, and J#
                    Case "class"
                        MemberType = vsCMElement.vsCMElementClass '1 ' (0x00000001)	A class. Valid in Visual Basic, C#, and J#
                    Case "namespace"
                        MemberType = vsCMElement.vsCMElementNamespace '5 ' (0x00000005)	A namespace. Valid in Visual Basic and C#
                    Case "property"
                        MemberType = vsCMElement.vsCMElementProperty '4 ' (0x00000004)	A property. Valid in Visual Basic and C#
                    Case "module"
                        MemberType = vsCMElement.vsCMElementModule
                End Select
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True when any line, after leading whitespace, starts with End Sub, End Function or
    ''' End Property. "End Class" does not match. No match leaves the default False.
    ''' </summary>
    Friend Function isBasicProcedureDeclarationEnd(ByVal Source As String) As Boolean
        ' returns true if for End Sub, Function or Property

        Dim pattern As String = "(?im)^\s*(End Sub|End Function|End Property)\w*"
        Dim matches As MatchCollection = Regex.Matches(Source, pattern, RegexOptions.IgnoreCase)
        For Each match As Match In matches
            If match.Groups.Count > 1 Then
                Return True
            Else
                Return False
            End If
        Next

    End Function

    ''' <summary>
    ''' The C# pattern captures only Class, Module or Namespace, so MemberType comes out as class,
    ''' module, namespace or Other. "namespace Shop.Web" gives vsCMElementNamespace. The name must
    ''' start with a letter or dot, so "class _Foo" does not match.
    ''' </summary>
    Friend Function isCSharpMemberDeclaration(ByVal Source As String, ByRef MemberType As vsCMElement) As Boolean
        Dim pattern As String = "(?im)^\s*([A-Z0-9<>(). ])*(Class|Module|Namespace) [A-Z.]\w*"
        ' Pattern matches any method that has a signature (class name plus method name)
        Dim matches As MatchCollection = Regex.Matches(Source, pattern, RegexOptions.IgnoreCase)
        Dim strName As String
        MemberType = vsCMElement.vsCMElementOther
        For Each match As Match In matches
            If match.Groups.Count > 1 Then
                Dim grp As Group

                grp = match.Groups(0)
                strName = grp.Value
                If InStr(strName, "Declare") > 0 Then
                    Return False
                End If
                grp = match.Groups(match.Groups.Count - 1)
                strName = grp.Value
                Select Case strName.ToLower
                    Case "sub", "function"
                        MemberType = vsCMElement.vsCMElementFunction '2 ' (0x00000002)	A function, procedure, method, or subroutine. Valid in Visual Basic, C#, C++, and J#
                    Case "class"
                        MemberType = vsCMElement.vsCMElementClass '1 ' (0x00000001)	A class. Valid in Visual Basic, C#, and J#
                    Case "namespace"
                        MemberType = vsCMElement.vsCMElementNamespace '5 ' (0x00000005)	A namespace. Valid in Visual Basic and C#
                    Case "property"
                        MemberType = vsCMElement.vsCMElementProperty '4 ' (0x00000004)	A property. Valid in Visual Basic and C#
                    Case "module"
                        MemberType = vsCMElement.vsCMElementModule
                End Select
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Any line whose first non-space character is "}" counts. That includes the closing braces of
    ''' if blocks, loops and classes, not only methods.
    ''' </summary>
    Friend Function isCSharpProcedureDeclarationEnd(ByVal Source As String) As Boolean
        ' returns true for a line that starts with a closing brace, as the end of a C# procedure does
        Dim pattern As String = "(?im)^\s*(\})"
        Dim matches As MatchCollection = Regex.Matches(Source, pattern, RegexOptions.IgnoreCase)
        For Each match As Match In matches
            If match.Groups.Count > 1 Then
                Return True
            Else
                Return False
            End If
        Next


    End Function

    ''' <summary>
    ''' Expands %NAME% references from the process environment, for example "%TEMP%\out.pdf"; names
    ''' that are not defined stay as written.
    ''' </summary>
    Friend Function ReplaceEnvironmentVariables(ByVal InputString As String) As String
        ReplaceEnvironmentVariables = System.Environment.ExpandEnvironmentVariables(InputString)
    End Function
    ''' <summary>
    ''' Strings of zero or one character are returned unchanged, since they read the same reversed.
    ''' A Nothing value throws when its Length is read.
    ''' </summary>
    Public Function Reverse(ByVal value As String) As String
        Dim buffer As New System.Text.StringBuilder
        Dim length As Integer = value.Length - 1

        If length > 0 Then
            Dim i As Integer
            For i = length To 0 Step -1
                buffer.Append(value.Chars(i))
            Next
            Return buffer.ToString
        End If
        Return value
    End Function
    ''' <summary>
    ''' Decides by comparing the Kind GUID string, case-insensitively under Option Compare Text. A
    ''' Nothing project throws.
    ''' </summary>
    Friend Function isJSharpProject(ByVal p As Project) As Boolean
        isJSharpProject = (p.Kind = vsPrjKindJSharpProject)
    End Function
    Friend Function isASPProject(ByVal p As Project) As Boolean
        isASPProject = (p.Kind = vsPrjKindASPProject)
    End Function
    Friend Function isVBProject(ByVal p As Project) As Boolean
        ' Two Kind GUIDs are accepted as Visual Basic projects, the standard kind and a second
        ' one.
        isVBProject = (p.Kind = vsPrjKindVBProject Or p.Kind = "{CB4CE8C6-1BDB-4dc7-A4D3-65A1999772F8}") ' VB Starter Edition project
    End Function
    Friend Function isVSAProject(ByVal p As Project) As Boolean
        isVSAProject = (p.Kind = "{13B7A3EE-4614-11D3-9BC7-00C04F79DE25}")
    End Function
    Friend Function isCSharpProject(ByVal p As Project) As Boolean
        ' Likewise accepts two Kind GUIDs as C# projects.
        isCSharpProject = p.Kind = vsPrjKindCSharpProject Or p.Kind = "{20D4826A-C6FA-45db-90F4-C717570B9F32}" ' C# Enterprise Standard Edition project)
    End Function
    ''' <summary>
    ''' Nothing, or an item without a code model, is not a Basic item. Otherwise the code model's
    ''' language GUID decides, so a .vb file that has no code model returns False.
    ''' </summary>
    Friend Function isBasicProjectItem(ByVal pi As ProjectItem) As Boolean
        Dim fBasicProjectItem As Boolean = False
        If pi Is Nothing Then
            fBasicProjectItem = False
        ElseIf pi.FileCodeModel Is Nothing Then
            fBasicProjectItem = False
        ElseIf pi.FileCodeModel.Language = vsCMLanguageBasic Then
            fBasicProjectItem = True
        End If
        Return fBasicProjectItem
    End Function
    Friend Function isCSharpProjectItem(ByVal pi As ProjectItem) As Boolean
        Dim fCSharpProjectItem As Boolean = False
        If pi Is Nothing Then
            fCSharpProjectItem = False
        ElseIf pi.FileCodeModel Is Nothing Then
            fCSharpProjectItem = False
        ElseIf pi.FileCodeModel.Language = vsCMLanguageCSharp Then
            fCSharpProjectItem = True
        End If
        Return fCSharpProjectItem
    End Function
    Friend Function isJSharpProjectItem(ByVal pi As ProjectItem) As Boolean
        Dim fJSharpProjectItem As Boolean = False
        If pi Is Nothing Then
            fJSharpProjectItem = False
        ElseIf pi.FileCodeModel Is Nothing Then
            fJSharpProjectItem = False
        ElseIf pi.FileCodeModel.Language = vsCMLanguageJSharp Then
            fJSharpProjectItem = True
        End If
        Return fJSharpProjectItem
    End Function
    ''' <summary>
    ''' Processes pending window messages, so UI events, including clicks on the same commands, can
    ''' run before the caller continues.
    ''' </summary>
    Friend Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Physical or miscellaneous items whose name ends, in any case, with .aspx, .asax, .master or
    ''' .ascx. VB's Or evaluates every test, and a Nothing item throws.
    ''' </summary>
    Friend Function isASPxProjectItem(ByVal ProjectItem As ProjectItem) As Boolean
        Dim fASPxProjectItem As Boolean = False

        If (ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Or _
           ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindMisc) AndAlso (ProjectItem.Name.ToLower.EndsWith(".aspx") Or ProjectItem.Name.ToLower.EndsWith(".asax") Or ProjectItem.Name.ToLower.EndsWith(".master") Or ProjectItem.Name.ToLower.EndsWith(".ascx")) Then
            fASPxProjectItem = True
        End If
        Return fASPxProjectItem
    End Function
    ''' <summary>
    ''' Name tests come first: .xml, .asax and .xaml are XML, and .sdf is not. A .resx file, or one
    ''' missing on disk, stays False. Any other physical file is judged by whether its text starts
    ''' with "&lt;?xml". A Nothing item or a non-physical kind returns False.
    ''' </summary>
    Friend Function isXMLProjectItem(ByVal ProjectItem As ProjectItem) As Boolean
        Dim fXMLProjectItem As Boolean = False
        Dim tempFCM As FileCodeModel
        If ProjectItem IsNot Nothing Then
            If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Then
                If ProjectItem.Name.ToLower.EndsWith(".xml") Then
                    fXMLProjectItem = True
                ElseIf ProjectItem.Name.ToLower.EndsWith(".asax") Then
                    ' Global.asax file
                    fXMLProjectItem = True
                ElseIf ProjectItem.Name.ToLower.EndsWith(".xaml") Then
                    ' WPF Extensible Application Markup file
                    fXMLProjectItem = True

                ElseIf ProjectItem.Name.ToLower.EndsWith(".sdf") Then
                    ' SQL Server database file
                    fXMLProjectItem = False

                ElseIf System.IO.File.Exists(ProjectItem.FileNames(0)) And Not (ProjectItem.Name.ToLower.EndsWith(".resx")) Then
                    ' skip missing files    ... we don't want to print for instance, images in resource files
                    ' Peek at the file contents to see if the project item is indeed a XML file.

                    Dim ed, tempEd As EditPoint
                    Dim szBuffer As String
                    Dim tempTextDocument As TextDocument

                    If ProjectItem.Document Is Nothing Then
                        ' ASPX files cause a crash in VS when loading the document here.. so avoid trying to open them

                        Try
                            If ProjectItem.Name.ToLower <> ".sdf" Then
                                Dim temp As Window
                                temp = Nothing
                                System.Windows.Forms.Application.DoEvents()
                                ' Temporary code change while bug remains unresolved
                                ' "OPen fails on XML files with certain settings in the project options" 
                                ' https://developercommunity.visualstudio.com/content/problem/151147/openf-fails-on-xml-files-with-certain-settings-in.html
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' The content test runs only when the item has an open Document with a
                    ' TextDocument; otherwise the result stays False.
                    If ProjectItem.Document IsNot Nothing Then
                        tempTextDocument = CType(ProjectItem.Document.Object("TextDocument"), TextDocument)
                        If tempTextDocument IsNot Nothing Then

                            ' tempEd sits at the start of the text and does the reading, while ed
                            ' is moved to the end only to supply the last line number.
                            tempEd = tempTextDocument.EndPoint.CreateEditPoint()
                            ed = tempTextDocument.StartPoint.CreateEditPoint()
                            tempEd.StartOfDocument()
                            ed.EndOfDocument()
                            Try
                                Dim i As Integer = ed.Line
                                ' Only the opening of the text matters for the test. A read that
                                ' fails, for example on a one-line document, leaves an empty
                                ' buffer and so a False result.
                                If i > 1 Then i -= 1
                                szBuffer = tempEd.GetLines(1, i)
                            Catch ex As Exception
                                szBuffer = ""
                            End Try
                            ' Line breaks are reduced to CR and leading whitespace is trimmed, so
                            ' blank lines before the declaration do not matter. String.StartsWith
                            ' is case-sensitive, so "<?XML" is not accepted.
                            szBuffer = szBuffer.Replace(vbNewLine, vbCr).TrimStart()
                            fXMLProjectItem = szBuffer.StartsWith("<?xml")
                        Else
                            fXMLProjectItem = False
                        End If
                    End If
                End If
            End If
        End If
        Return fXMLProjectItem
    End Function

    ''' <summary>
    ''' For "Site.CSS", the lowercased name has ".css" at index 4, which equals the length 8 minus
    ''' 4, so the item counts as a style sheet. Only physical files are considered.
    ''' </summary>
    Friend Function isStyleSheetProjectItem(ByVal ProjectItem As ProjectItem) As Boolean
        Dim fStyleSheetProjectItem As Boolean = False

        If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Then
            If ProjectItem.Name.ToLower.LastIndexOf(".css") = (ProjectItem.Name.Length - 4) Then
                fStyleSheetProjectItem = True
            End If
        End If
        Return fStyleSheetProjectItem
    End Function
    ''' <summary>
    ''' Returns the folder of the project file, or "" when reading FullName or parsing it throws.
    ''' </summary>
    Friend Function getProjectDirectory(ByVal thisProject As Project) As String

        Try
            getProjectDirectory = System.IO.Path.GetDirectoryName(thisProject.FullName)
        Catch ex As System.Exception
            ' an exception is thrown when trying to access the fullpath property of the 
            ' miscellaneous project. Selecting any item in solution explorer selects the imaginary
            ' Miscellaneous project
            getProjectDirectory = ""
        End Try
    End Function
    ''' <summary>
    ''' Returns True when the file matches any exclusion pattern from the ExcludeFiles option or
    ''' from the Pattern argument. Matching uses VB's Like, with wildcards such as * and ?, on
    ''' lowercased text.
    ''' </summary>
    Friend Function ExcludeFile(ByVal Filename As String, ByRef Pattern As String) As Boolean
        Dim Count As Integer
        Dim Patterns() As String
        ExcludeFile = False
        Filename = Filename.ToLower

        ' The Pattern argument is appended directly after the option text, so it forms its own
        ' line only when that text ends with a line break. CRLF is reduced to LF and the result is
        ' split on LF.
        Patterns = (g_objOptions.General.ExcludeFiles & Pattern).Replace(vbCrLf, vbLf).Split( _
            New [Char]() {ControlChars.Lf})
        For Count = 0 To Patterns.Length - 1
            ' Pattern is ByRef and is overwritten here. After an exclusion the caller sees the
            ' matching pattern; otherwise it holds the last line examined.
            Pattern = Patterns(Count).Trim.ToLower
            ' Empty lines and lines starting with ' or // are treated as comments in the pattern
            ' list.
            If Pattern.Equals("") Or Pattern.StartsWith("'") Or Pattern.StartsWith("//") Then Continue For
            ' Both the full path and the bare file name are tried. "*.designer.vb" excludes
            ' "c:\src\form1.designer.vb" through either, while "*\obj\*" can only match the full
            ' path.
            If (Filename Like Pattern) Or (System.IO.Path.GetFileName(Filename) Like Pattern) Then
                ExcludeFile = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Only physical files with at least one file name get a folder, taken from the first file
    ''' name. Folders, other item kinds and items with no files return "".
    ''' </summary>
    Friend Function getProjectItemDirectory(ByVal thisProjectItem As ProjectItem) As String
        If thisProjectItem.FileCount >= 1 Then
            Select Case thisProjectItem.Kind
                Case EnvDTE.Constants.vsProjectItemKindPhysicalFile ' (work around vs7.1 DTE bug failure to #const vsProjectItemKindPhysicalFile
                    getProjectItemDirectory = System.IO.Path.GetDirectoryName(thisProjectItem.FileNames(0))
                Case Else
                    getProjectItemDirectory = ""
            End Select
        Else
            getProjectItemDirectory = ""
        End If
    End Function
    ''' <summary>
    ''' Starts from True. A known extension is first opened in code view, with any error ignored, so
    ''' the item's Document can exist for the content test in isXMLProjectItem. The classification
    ''' below then sets the result.
    ''' </summary>
    Friend Function hasFileCodeModel(ByVal ProjectItem As ProjectItem) As Boolean
        Dim tempFCM As FileCodeModel
        hasFileCodeModel = True
        Try
            Dim strFileExtension As String
            If ProjectItem.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Then
                strFileExtension = IO.Path.GetExtension(ProjectItem.FileNames(0))
                Dim tempWin As Window
                ' Only extensions in FileExtensions are opened; the returned window is not used
                ' further.
                If Array.IndexOf(FileExtensions, strFileExtension.TrimStart("."c).ToLower) >= 0 Then
                    ' Open the file
                    tempWin = ProjectItem.Open("{7651A701-06E5-11D1-8EBD-00A0C90F26EA}") ' vsViewKindCode, the code view.
                End If

            End If
        Catch ex As Exception
        End Try
        Try

            ' Order matters: .asax passes both the ASPX and the XML test, and is settled by the
            ' first. ASPX, XML and CSS items count as having a code model; any other item needs a
            ' real FileCodeModel. Any exception makes the result False.
            If isASPxProjectItem(ProjectItem) Then
                hasFileCodeModel = True
            ElseIf isXMLProjectItem(ProjectItem) Then
                hasFileCodeModel = True
            ElseIf isStyleSheetProjectItem(ProjectItem) Then
                hasFileCodeModel = True
            Else
                tempFCM = ProjectItem.FileCodeModel
                hasFileCodeModel = Not (tempFCM Is Nothing)
            End If
        Catch ex As Exception
            hasFileCodeModel = False
        End Try
    End Function
    ''' <summary>
    ''' Replaces each tab with spaces up to the next tab stop; stops fall at columns 1, 1+TabSize,
    ''' 1+2*TabSize and so on.
    ''' </summary>
    Public Function ReplaceTabsWithSpaces(ByVal Buffer As String,
               Optional ByVal DefaultTabSize As Integer = 0,
               Optional ByVal Language As enSupportedLanguages = enSupportedLanguages.NONE) As String
        ' ----------------------------------------------------------
        ' Replace tabs with spaces
        '
        ' Parameters:
        '   Buffer                  - (ByVal)   Input to be processed  
        '   DefaultTabSize          - (ByVal)   Tab size to be used if tabsize is not defined in the Global Options
        '   Language                - (ByVal)   CodePrint Language to determine tab size
        '
        ' Returns:
        '   Buffer with tabs replaced by spaces
        ' ----------------------------------------------------------
        Dim NextTab As Integer
        Dim TabIndex As Integer
        Dim TabSize As Integer
        Dim SpaceCount As Integer

        ' A nonzero DefaultTabSize always wins, and so does any value when there is no current
        ' project. Otherwise Language picks the option, and NONE means it is derived from the
        ' current project item's type. An item of none of those types leaves 0, which becomes 2
        ' below.
        If g_CurrentProject Is Nothing Or Not DefaultTabSize = 0 Then
            TabSize = DefaultTabSize
        ElseIf Language = enSupportedLanguages.NONE Then
            If isBasicProjectItem(g_CurrentProjectItem) Then
                TabSize = g_objOptions.BasicTabSize
            ElseIf isCSharpProjectItem(g_CurrentProjectItem) Then
                TabSize = g_objOptions.CSharpTabSize
            ElseIf isJSharpProjectItem(g_CurrentProjectItem) Then
                TabSize = g_objOptions.JSharpTabSize
            ElseIf isASPxProjectItem(g_CurrentProjectItem) Then
                TabSize = g_objOptions.HTMLTabSize
            End If
        ElseIf Language = enSupportedLanguages.BASIC Then
            TabSize = g_objOptions.BasicTabSize
        ElseIf Language = enSupportedLanguages.CSHARP Then
            TabSize = g_objOptions.CSharpTabSize
        ElseIf Language = enSupportedLanguages.JSHARP Then
            TabSize = g_objOptions.JSharpTabSize
        ElseIf Language = enSupportedLanguages.HTML Then
            TabSize = g_objOptions.HTMLTabSize
        End If

        ' if no tabsize has been set yet, default to tabsize of 2
        If TabSize = 0 Then TabSize = 2

        ' Each pass expands the first tab left. Earlier tabs are already spaces, so TabIndex is
        ' the real 1-based column of this tab.
        Do
            TabIndex = InStr(Buffer, vbTab)
            If TabIndex = 0 Then Exit Do
            ' A tab in a column divisible by TabSize sits just before a stop, so one space reaches
            ' it. With TabSize 4, a tab at column 4 becomes one space and the next character lands
            ' in column 5.
            If TabIndex Mod TabSize = 0 Then
                SpaceCount = 1
            Else
                ' With TabSize 4, a tab at column 3 gives 4 - 3 + 1 = 2 spaces, moving the next
                ' character to column 5.
                SpaceCount = TabSize - (TabIndex Mod TabSize) + 1
            End If
            Buffer = Mid(Buffer, 1, TabIndex - 1) & Space(SpaceCount) & Mid(Buffer, TabIndex + 1)
        Loop
        Return Buffer
    End Function
    ''' <summary>
    ''' Returns the project of the single selected Solution Explorer item, or Nothing when several
    ''' items are selected, nothing is selected, or the selection is not in a project (for example,
    ''' the solution node).
    ''' </summary>
    Public Function getSelectedProject() As Project
        Dim selectedItems As EnvDTE.SelectedItems
        Dim selectedItem, tempSelectedItem As EnvDTE.SelectedItem
        Dim localProject As Project
        selectedItems = g_objDTE.SelectedItems

        If selectedItems.MultiSelect = True Then
            MsgBox("You have " & selectedItems.Count & _
                   " items selected in Solution Explorer. Please select only one item in the project in which you want to exclude files and folders")
            Return Nothing
        End If

        If selectedItems.Count > 0 Then
            ' SelectedItems is indexed from 1. The loop walks the selection's collection, and the
            ' first entry with a Project (a project node) or a ProjectItem (whose
            ' ContainingProject is used) decides.
            tempSelectedItem = selectedItems.Item(1)
            For Each selectedItem In tempSelectedItem.Collection
                ' Step through items in collection
                If TypeOf selectedItem.Project Is EnvDTE.Project Then
                    ' for some reason, when someone right clicks on a project node
                    ' (as opposed to solution, folder or project item), then the 
                    ' selected item is actually the project, 
                    ' not the project item for that node which represents the project.
                    ' Go figure!
                    localProject = selectedItem.Project
                    Return localProject
                ElseIf TypeOf selectedItem.ProjectItem Is EnvDTE.ProjectItem Then
                    localProject = selectedItem.ProjectItem.ContainingProject
                    Return localProject
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Each call opens a new, non-modal window, and its tree is filled before it is shown.
    ''' </summary>
    Friend Sub ShowCustomSelectionWindow()
        Dim w As New frmCustomSelection()
        w.RefreshTreeView()
        w.Show()
    End Sub


    ''' <summary>
    ''' Removes and returns the first character of Buffer through ByRef. An empty or Nothing buffer
    ''' returns vbCr without change, so a real CR and the end of the buffer give the same result.
    ''' </summary>
    Friend Function GetNextChar(ByRef Buffer As String) As String
        If Len(Buffer) = 0 Then
            GetNextChar = vbCr
        ElseIf Len(Buffer) > 0 Then
            GetNextChar = Mid(Buffer, 1, 1)
            Buffer = Mid(Buffer, 2)
        Else
            GetNextChar = vbCr
        End If
    End Function

    ''' <summary>
    ''' Same result as GetNextChar, but Buffer is left unchanged.
    ''' </summary>
    Friend Function PeekNextChar(ByRef Buffer As String) As String
        If Len(Buffer) = 0 Then
            PeekNextChar = vbCr
        ElseIf Len(Buffer) > 0 Then
            PeekNextChar = Mid(Buffer, 1, 1)
        Else
            PeekNextChar = vbCr
        End If
    End Function

    ''' <summary>
    ''' FileInfo.Exists is False for a path that names a folder, so this never reports folders.
    ''' </summary>
    Public Function FileExists(ByVal FileFullPath As String) As Boolean
        Dim oFileInfo As New System.IO.FileInfo(FileFullPath)
        Return oFileInfo.Exists()
    End Function

    ''' <summary>
    ''' DirectoryInfo.Exists is False for a path that names a file.
    ''' </summary>
    Public Function FolderExists(ByVal FolderPath As String) As Boolean
        Dim oFolderInfo As New System.IO.DirectoryInfo(FolderPath)
        Return oFolderInfo.Exists()
    End Function
    ''' <summary>
    ''' Maps a project Kind GUID to a short name, or "" when the GUID is unknown. ToUpper uses the
    ''' fixed en-US culture, and Option Compare Text makes each = comparison case-insensitive as
    ''' well, so literals written in mixed case still match.
    ''' </summary>
    Friend Function DecodeProjectKind(ByVal sProjectKind As String) As String
        Dim temp As String = sProjectKind.ToUpper(g_enUS)
        If temp = "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}".ToUpper(g_enUS) Then
            Return "VBProject"
        ElseIf temp = "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}".ToUpper(g_enUS) Then
            Return "CSharpProject"
        ElseIf temp = "{E6FDF86B-F3D1-11D4-8576-0002A516ECE8}" Then
            Return "JSharpProject"
        ElseIf temp = "{CB4CE8C6-1BDB-4dc7-A4D3-65A1999772F8}" Then
            Return "SDEVBProject" ' vb Starter Editions project - don't like using suite name, but it's too impractical to look up string in resource files
        ElseIf temp = "{20D4826A-C6FA-45db-90F4-C717570B9F32}" Then
            Return "SDECSharpProject" ' C# Enterprise Standard project
        ElseIf temp = "{66A2671D-8FB5-11D2-AA7E-00C04F688DDE}".ToUpper(g_enUS) Then
            Return "Misc"
        ElseIf temp = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}".ToUpper(g_enUS) Then
            Return "SolutionItems"
        ElseIf temp = "{67294A52-A4F0-11D2-AA88-00C04F688DDE}".ToUpper(g_enUS) Then
            Return "Unmodeled" ' and C++ (but who uses C++ nowadays <g>)
        ElseIf temp = "{13B7A3EE-4614-11D3-9BC7-00C04F79DE25}".ToUpper(g_enUS) Then
            Return "VSAProject"
        ElseIf temp = "{7D353B21-6E36-11D2-B35A-0000F81F0C06}" Then
            Return "Enterprise project" ' wrong guid value
        ElseIf temp = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then
            Return "C++ project"
        ElseIf temp = "{54435603-DBB4-11D2-8724-00A0C9A8B90C}" Then
            Return "Setup project"
        ElseIf temp = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}" Then
            Return "WEBProject"
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Under Option Compare Text, Select Case compares these GUID strings case-insensitively; an
    ''' unknown kind returns "".
    ''' </summary>
    Friend Function DecodeProjectItemKind(ByVal sProjectItemKind As String) As String
        ' Slightly different from above, some or all of these constants are not defined in the IDE
        Select Case sProjectItemKind
            Case EnvDTE.Constants.vsProjectItemKindMisc
                Return "Misc"
            Case EnvDTE.Constants.vsProjectItemKindPhysicalFile
                Return "PhysicalFile"
            Case "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" ' vsProjectItemKindPhysicalFolder":
                Return "PhysicalFolder"
            Case "{66A26722-8FB5-11D2-AA7E-00C04F688DDE}" '  vsProjectItemKindSolutionItems
                Return "SolutionItems"
            Case "{EA6618E8-6E24-4528-94BE-6889FE16485C}" ' vsProjectItemKindSubProject
                Return "SubProject"
            Case "{6BB5F8F0-4483-11D3-8BCF-00C04F8EC28C}" ' vsProjectItemKindVirtualFolder
                Return "VirtualFolder"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Greys out or restores the Close item on the window's system menu; failures appear in a
    ''' message box instead of propagating.
    ''' </summary>
    Private Sub EnableExit(ByRef hwnd As Long, ByVal ok As Boolean)
        Dim hMenu As IntPtr
        Dim MenuFlags As Integer
        Try
            hMenu = GetSystemMenu(hwnd, False)
            MenuFlags = MF_ENABLED
            If Not ok Then MenuFlags = MF_DISABLED Or MF_GRAYED
            EnableMenuItem(hMenu, SC_CLOSE, MenuFlags)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' An integer is read as a Win32 color value with red in the low byte, so "255" is red.
    ''' "#FF0000" is parsed as HTML hex, and text made only of letters is passed on as a color name.
    ''' Anything else, such as "12ab", becomes DarkRed.
    ''' </summary>
    Public Function TranslateColor(ByVal szColor As String) As System.Drawing.Color
        Dim Value As Integer

        If Integer.TryParse(szColor, Value) Then
            Return Drawing.ColorTranslator.FromWin32(Value)
        ElseIf szColor.StartsWith("#") Then
            Return System.Drawing.ColorTranslator.FromHtml(szColor)
        ElseIf isAlpha(szColor) Then
            Return System.Drawing.ColorTranslator.FromHtml(szColor)
        Else
            Return Drawing.Color.DarkRed
        End If
    End Function
    ''' <summary>
    ''' Char.IsLetter accepts letters of any script, not only A to Z. An empty string has no
    ''' characters to reject, so it returns True.
    ''' </summary>
    Friend Function isAlpha(ByVal str As String) As Boolean
        Dim i As Integer
        For i = 0 To str.Length - 1
            If Not Char.IsLetter(str, i) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Maps the platform and version numbers to a name. Combinations not listed keep "Unknown": for
    ''' example, Win32NT 6.2 gives "Unknown", while 5.2 gives "Windows 2003".
    ''' </summary>
    Friend Function GetOSVersion() As String
        Dim Platform As String = "Unknown"
        Select Case System.Environment.OSVersion.Platform
            Case PlatformID.Win32S
                Platform = "Windows 3.1"
            Case PlatformID.Win32Windows
                Select Case System.Environment.OSVersion.Version.Minor
                    Case 0
                        Platform = "Windows 95"
                    Case 10
                        If System.Environment.OSVersion.Version.Revision.ToString = "2222A" Then
                            Platform = "Windows 98 Second Edition"
                        Else
                            Platform = "Windows 98"
                        End If
                    Case 90
                        Platform = "Windows ME"
                End Select
            Case PlatformID.Win32NT
                Select Case System.Environment.OSVersion.Version.Major
                    Case 3
                        Platform = "Windows NT 3.51"
                    Case 4
                        Platform = "Windows NT 4.0"
                    Case 5
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                Platform = "Windows 2000"
                            Case 1
                                Platform = "Windows XP"
                            Case 2
                                Platform = "Windows 2003"
                        End Select
                    Case 6
                        Select Case System.Environment.OSVersion.Version.Minor
                            Case 0
                                Platform = "Windows Vista"
                            Case 1
                                Platform = "Windows 7"
                        End Select
                End Select
            Case PlatformID.WinCE
                Platform = "Windows CE"
            Case PlatformID.Unix
                Platform = "Unix"
        End Select
        Return Platform
    End Function

    ''' <summary>
    ''' A value type: copying a TokenEntry, for instance out of a collection, gives an independent
    ''' copy, so changes to it do not reach the stored entry. Each property simply reads or writes
    ''' the public field of the same meaning.
    ''' </summary>
    Public Structure TokenEntry
        ' Missed out classname and namespace information from here
        ' include a class instead - 
        ' could also include reference to related definiition of token....

        Public m_Kind As TOKEN_KINDS
        Public m_Attribute As Boolean
        Public m_Header As Boolean
        Public m_Value As String
        ''' <summary>
        ''' The arguments come in the order kind, value, Header, Attribute, which differs from the
        ''' field order.
        ''' </summary>
        Public Sub New(ByVal kind As TOKEN_KINDS, ByVal value As String, ByVal Header As Boolean, ByVal Attribute As Boolean)
            m_Kind = kind
            m_Value = value
            m_Attribute = Attribute
            m_Header = Header

        End Sub


        Public Property Kind() As TOKEN_KINDS
            Get
                Return m_Kind
            End Get
            Set(ByVal value As TOKEN_KINDS)
                m_Kind = value
            End Set
        End Property

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal value As String)
                m_Value = value
            End Set
        End Property
        Public Property inAttribute() As Boolean
            Get
                Return m_Attribute
            End Get
            Set(ByVal value As Boolean)
                m_Attribute = value
            End Set
        End Property
        Public Property inHeader() As Boolean
            Get
                Return m_Header
            End Get
            Set(ByVal value As Boolean)
                m_Header = value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' Holds one RGBQUAD after the header, so it has room for a single palette entry.
    ''' </summary>
    Public Structure BITMAPINFO
        Public bmiHeader As BITMAPINFOHEADER
        Public bmiColors As RGBQUAD
    End Structure

    Public Structure BITMAPINFOHEADER
        Public biSize As Long
        Public biWidth As Long
        Public biHeight As Long
        Public biPlanes As Integer
        Public biBitCount As Integer
        Public biCompression As Long
        Public biSizeImage As Long
        Public biXPelsPerMeter As Long
        Public biYPelsPerMeter As Long
        Public biClrUsed As Long
        Public biClrImportant As Long
    End Structure

    ''' <summary>
    ''' vpxPDF is 99 rather than the next number after vpxRTF, so code that steps through the values
    ''' from 0 to MAX passes many unused numbers.
    ''' </summary>
    Friend Enum ExportFormatSettings As Integer
        vpxHTML = 0
        vpxDHTML = 1
        vpxPagedHTML = 2
        vpxPagedDHMTL = 3
        vpxRTF = 4
        vpxPDF = 99
        MAX = 100
    End Enum

    ''' <summary>
    ''' Data carried by a tree node: the item, its code-element kind and display details, and
    ''' whether it is chosen for the table of contents.
    ''' </summary>
    Public Structure NodeTag
        Public Name As String
        Public Item As Object
        Public Kind As vsCMElement
        Public KindName As String
        Public Parameters As String
        Public SelectForTOC As Boolean
        Public LineCount As Integer
        Public LinesCounted As Boolean
    End Structure

    Friend Enum PAGE_EVENTS As Integer
        PAGE_EVENT_NEW_PAGE = 0
        PAGE_EVENT_END_PAGE = 1
    End Enum

    Public Enum PageBorderSettings As Integer
        pbNone = 0
        pbBottom = 1
        pbTop = 2
        pbTopBottom = 3
        pbBox = 4
        pbColumns = 5
        pbColTopBottom = 6
        pbAll = 7
        pbColTop = 8
        pbColBottom = 9
    End Enum

    Public Enum PageOrientationSettings As Integer
        orPortrait = 0
        orLandscape = 1
    End Enum

    ''' <summary>
    ''' Each negative member is the negation of a positive one with the same base name:
    ''' DirOnlyNoSlash -2 pairs with DirOnly 2, and FileNameExtNoDot -5 with FileNameExt 5.
    ''' </summary>
    Friend Enum ParseParts As Integer
        DrvOnly = 1
        DirOnly = 2
        DirOnlyNoSlash = -2
        DrvDir = 3
        DrvDirNoSlash = -3
        FileNameBase = 4
        FileNameExt = 5
        FileNameExtNoDot = -5
        FileNameBaseExt = 6
        DrvDirFileNameBase = 7
    End Enum

    Friend Enum Parsing_State As Integer
        Parsing_selector = 1
        Parsing_property_name = 2
        Parsing_property_value = 3
        Parsing_element = 4
    End Enum

    ''' <summary>
    ''' The field order blue, green, red, reserved is the byte order of the Windows palette entry.
    ''' </summary>
    Public Structure RGBQUAD
        Public rgbBlue As Byte
        Public rgbGreen As Byte
        Public rgbRed As Byte
        Public rgbReserved As Byte
    End Structure

    ''' <summary>
    ''' Numbered from 1, so the zero that a new TokenEntry's m_Kind holds is not any member.
    ''' </summary>
    Friend Enum TOKEN_KINDS As Integer
        TOKEN_TEXT = 1
        TOKEN_COLLAPSIBLE_TEXT = 2
        TOKEN_COMMENT = 3
        TOKEN_CSS_PROPERTY_NAME = 4
        TOKEN_CSS_PROPERTY_VALUE = 5
        TOKEN_CSS_SELECTOR = 6
        TOKEN_CSS_STRING_VALUE = 7
        TOKEN_DUMMY = 8
        TOKEN_EXCLUDED_CODE = 9
        TOKEN_FUNCTION_BLOCK_START = 10
        TOKEN_HTML_ATTRIBUTE_NAME = 11
        TOKEN_HTML_ATTRIBUTE_VALUE = 12
        TOKEN_HTML_COMMENT = 13
        TOKEN_HTML_ELEMENT_NAME = 14
        TOKEN_HTML_ENTITY = 15
        TOKEN_HTML_OPERATOR = 16
        TOKEN_HTML_SERVER_SIDE_SCRIPT = 17
        TOKEN_HTML_STRING = 18
        TOKEN_HTML_TAG_DELIMITER_START = 19
        TOKEN_HTML_TAG_DELIMITER_END = 20
        TOKEN_HTML_TAG_TEXT = 21
        TOKEN_IDENTIFIER = 22
        TOKEN_KEYWORD = 23
        TOKEN_LINE_NUMBERS = 24
        TOKEN_NAMESPACE = 25
        TOKEN_NUMBER = 26
        TOKEN_OPERATOR = 27
        TOKEN_PLAIN_TEXT = 28
        TOKEN_PREPROCESSOR_KEYWORD = 29
        TOKEN_PROJECT_INFORMATION = 30
        TOKEN_READ_ONLY_REGION = 31
        TOKEN_STRING = 32
        TOKEN_USER_KEYWORD = 33
        TOKEN_VISIBLE_WHITESPACE = 34
        TOKEN_WIZARD_CODE = 35
        TOKEN_XML_DOC_COMMENT = 36
        TOKEN_XML_TAG = 37
        TOKEN_OUTLINES = 38
        TOKEN_CLASS_MODULE_HEADER = 39
        TOKEN_PAGE_HEADER = 40
        TOKEN_PROCEDURE_HEADER = 41
        TOKEN_TABLE_OF_CONTENTS = 42
        TOKEN_EOL = 43
        TOKEN_EOS = 44
        TOKEN_TAGTEXT = 45
        TOKEN_ATTRIBUTE = 46
        TOKEN_QUOTETEXT = 47
        TOKEN_TAGNAME = 48
        TOKEN_TAGCOMMENT = 49
        TOKEN_QUOTE = 50
        TOKEN_ALPHA = 51
        TOKEN_SCRIPT = 52
        TOKEN_TAGENDOPEN = 53
        TOKEN_LEFTBRACKET = 54
        TOKEN_RIGHTBRACKET = 55
        TOKEN_TAGCLOSE = 56
    End Enum

    ''' <summary>
    ''' Describes one configurable font entry, with internal and display names next to the font
    ''' object itself.
    ''' </summary>
    Public Structure clsFontsFor
        Public Name As String
        Public DisplayName As String
        Public InternalName As String
        Public UerCustomizable As Boolean
        Public Font As clsFont
    End Structure

    Friend Enum enCommonMessages As Integer
        COMMON_MESSAGE_NOTHING_SELECTED_TO_PROCESS = 106
    End Enum

    ''' <summary>
    ''' Consecutive values from 0, so each member can serve directly as an index.
    ''' </summary>
    Friend Enum enCustomImages As Integer
        imgClass = 0
        imgProjectItem = 1
        imgMethod = 2
        imgModule = 3
        imgNamespace = 4
        imgProject = 5
        imgProperty = 6
        imgSolution = 7
        imgStructure = 8
        imgVariable = 9
        imgOpenFolder = 10
        imgClosedFolder = 11
        imgProjectItemCSharp = 12
        imgProjectItemResource = 13
        imgProjectItemXML = 14
        imgProjectCSharp = 15
        imgProjectJSharp = 16
        imgProjectItemJSharp = 17
        imgFormJSharp = 18
        imgProjectItemASPX = 19
        imgProjectItemCSS = 20
    End Enum

    ''' <summary>
    ''' MIN and MAX bracket the real members, which run from 1 to MAX - 1.
    ''' </summary>
    Friend Enum enDividerKind As Integer
        MIN = 0
        DIVIDER_NONE = 1
        DIVIDER_LINE = 2
        DIVIDER_NEW_PAGE = 3
        MAX = 4
    End Enum

    Friend Enum enDividers As Integer
        MIN = 0
        PROCEDURES = 1
        CLASS_MODULES = 2
        NAMESPACES = 3
        COMPONENT_ITEMS = 4
        MAX = 5
    End Enum

    Friend Enum enFormBitmapsAlignments As Integer
        MIN = 0
        ALIGN_LEFT = 1
        ALIGN_CENTER = 2
        ALIGN_RIGHT = 3
        MAX = 4
    End Enum

    Friend Enum enFormBitmapsNewPage As Integer
        NEW_PAGE_AFTER_BITMAP = 0
        NEW_PAGE_BEFORE_BITMAP = 1
    End Enum

    Friend Enum enFormBitmapsPrintLocations As Integer
        MIN = 0
        PRINT_BEFORE_FORM_CODE = 1
        PRINT_AFTER_FORM_CODE = 2
        MAX = 3
    End Enum

    Public Enum enHTMTagKind As Integer
        HTMLTagKind_HTML = 0
        HTMLTagKind_Script = 1
    End Enum

    Friend Enum enIndentStyle As Integer
        NONE = 0
        BLOCK = 1
        SMART = 2
    End Enum

    ''' <summary>
    ''' NO_OPERATION is 0, so an unset g_CurrentOperation means no operation.
    ''' </summary>
    Friend Enum enOperations As Integer
        NO_OPERATION = 0
        PRINT_OPERATION = 1
        PREVIEW_OPERATION = 2
        EXPORT_OPERATION = 3
    End Enum

    Friend Enum enOptionsTabs As Integer
        TBMAIN_PAGE_ORIENTATION = 0
        TBMAIN_FONTS = 1
        TBMAIN_BASIC_INDENTING = 2
        TBMAIN_MISC = 3
        TBMAIN_JSHARP_INDENTING = 4
        TBMAIN_LINE_SPACING = 5
        TBMAIN_COVERSHEET = 6
        TBMAIN_WATERMARK = 7
        TBMAIN_DIVIDERS = 8
        TBMAIN_CSHARP_INDENTING = 9
        TBMAIN_BITMAPS = 10
        TBMAIN_PAGE_BORDERS = 11
        TBMAIN_FOOTER = 12
        TBMAIN_HEADER = 13
        TBMAIN_HTML_INDENTING = 14
        TBMAIN_XML_INDENTING = 15
        TBMAIN_CSS_INDENTING = 16
        TBMAIN_LINE_NUMBERS = 17
        TBMAIN_COLUMNS = 18
        TBMAIN_PAPER_BIN = 19
        TBMAIN_PAPER_SIZE = 20
        TBMAIN_CONNECTING_LINES = 21
        TBMAIN_DUPLEX_PRINTING = 22
        TBMAIN_SCALE_OUTPUT = 23
        TBMAIN_PRINT_QUALITY = 24
        TBMAIN_PAGEMARGINS = 25
        TBMAIN_EXCLUDE_FILES = 26
    End Enum

    Friend Enum enOutputType As Integer
        otExport = 0
        otPreview = 1
        otPrint = 2
    End Enum

    Friend Enum enPrintProcedureIndex As Integer
        MIN = 0
        pxa_NEVER = 1
        pxa_END_OF_CLASS_MODULE = 2
        pxa_END_OF_PROJECT_ITEM = 3
        pxa_END_OF_PROJECT = 4
        pxa_END_OF_SOLUTION = 5
        pxa_END_OF_PRINTOUT = 6
        MAX = 7
    End Enum

    Friend Enum enPrintWhat As Integer
        MIN = 0
        pwCurrentSolution = 1
        pwCurrentSelection = 2
        pwCurrentProject = 3
        pwCurrentProjectItem = 4
        pwCurrentNamespace = 5
        pwCurrentClass = 6
        pwCurrentModule = 7
        pwCurrentProcedure = 8
        pwSelectedProjects = 9
        pwSelectedProjectItems = 10
        pwCustomSelection = 11
        pwSolutionDetails = 12
        pwProjectDetails = 13
        pwSelection = 14
        MAX = 15
    End Enum

    ''' <summary>
    ''' No member is 0; GetMacroValue sends any value other than PRINTING_SOURCE_CODE and
    ''' PRINTING_PROCEDURE_INDEX to its Case Else branches, which blank the macro.
    ''' </summary>
    Friend Enum enPrinting As Integer
        PRINTING_SOURCE_CODE = 1
        PRINTING_PROCEDURE_INDEX = 2
        PRINTING_TOC = 3
        PRINTING_PROJECT_DETAILS = 4
        PRINTING_COVERSHEET = 5
        PRINTING_NOTHING = 6
    End Enum

    Friend Enum enProgressMeter As Integer
        pmPROJECT = 0
        pmPROJECT_ITEM = 1
        pmMEMBER = 2
        pmFEEDBACK = 3
    End Enum

    Friend Enum enResetLineNumber As Integer
        MIN = 0
        RESET_LINE_NUMBER__NEVER = 1
        RESET_LINE_NUMBER_START_OF_PAGE = 2
        RESET_LINE_NUMBER_START_OF_PROCEDURE = 3
        RESET_LINE_NUMBER_START_OF_PROJECT_ITEM = 4
        MAX = 5
    End Enum

    Public Enum enScriptTypes As Integer
        SERVER_SIDE_SCRIPT = 0
        CLIENT_SIDE_SCRIPT = 1
    End Enum

    ''' <summary>
    ''' NONE is 8, not 0. It is the Optional default of ReplaceTabsWithSpaces, where it means "take
    ''' the language from the current project item".
    ''' </summary>
    Friend Enum enSupportedLanguages As Integer
        BASIC = 1
        CSHARP = 2
        JSHARP = 3
        JSCRIPT = 4
        HTML = 5
        XML = 6
        CSS = 7
        NONE = 8
    End Enum

    ''' <summary>
    ''' The first two values reappear in g_UpgradeproductCodes.
    ''' </summary>
    Friend Enum en_PRODUCT_CODES As Integer
        PRODUCT_CODE_VSNETCODEPRINT_2008 = 8888
        PRODUCT_CODE_VSNETCODEPRINT_2008_UPGRADE = 8889
        PRODUCT_CODE_NONE = 9999
    End Enum

    Public Structure stASP
        Public FormatSourceCode As Boolean
    End Structure

    Public Structure stBasic
        Public FormatSourceCode As Boolean
    End Structure

    Public Structure stBitmaps
        Public Alignment As enFormBitmapsAlignments
        Public Directory As String
        Public FileExtension As String
        Public IncludeBitmaps As Boolean
        Public NewPageAfter As Boolean
    End Structure

    Public Structure stCSS
        Public FormatSourceCode As Boolean
    End Structure

    Public Structure stCSharp
        Public FormatSourceCode As Boolean
    End Structure

    Public Structure stCulture
        Public Name As String
    End Structure

    Friend Structure stDivider
        Public Kind As enDividerKind
        Public Line As stLine
    End Structure

    Public Structure stExport
        Public Path As String
        Public ExportDirectory As String
    End Structure

    ''' <summary>
    ''' Left, Center and Right each go through GetMacroValue in GetFooterText and are joined in
    ''' left|center|right order.
    ''' </summary>
    Public Structure stFooterCodes
        Public Center As String
        Public Left As String
        Public Right As String
    End Structure

    ''' <summary>
    ''' ExcludeFiles is multi-line text, one Like pattern per line, read by ExcludeFile; its lines
    ''' starting with ' or // are skipped there.
    ''' </summary>
    Public Structure stGeneral
        Public PrintCoversheet As Boolean
        Public CoverSheetFileName As String
        Public KeepProcLinesTogether As Boolean
        Public PrintConnections As Boolean
        Public PrintGeneratedCode As Boolean
        Public PrintProcedureIndex As enPrintProcedureIndex
        Public PrintTOC As Boolean
        Public OutputCodeInClosedOutlines As Boolean
        Public OutputMyProjectItems As Boolean
        Public PrintWhat As enPrintWhat
        Public PrintWatermark As Boolean
        Public WatermarkBitmapFile As String
        Public PrintComments As Boolean
        Public UseEditorFonts As Boolean
        Public SynchroniseWithEditorFonts As Boolean
        Public HideASPNETFontItems As Boolean
        Public ExcludeFiles As String
        Public PreviewLanguage As enSupportedLanguages
    End Structure

    Public Structure stHTML
        Public FormatSourceCode As Boolean
    End Structure

    ''' <summary>
    ''' Same three sections as the footer codes, expanded by GetHeaderText.
    ''' </summary>
    Public Structure stHeaderCodes
        Public Center As String
        Public Left As String
        Public Right As String
    End Structure

    Public Structure stIndenting
        Public Basic As stBasic
        Public CSharp As stCSharp
        Public JSharp As stJSharp
        Public ASP As stASP
        Public CSS As stCSS
        Public XML As stXML
        Public HTML As stHTML
    End Structure

    Friend Structure stInstalledLanguages
        Public Basic As Boolean
        Public CSharp As Boolean
        Public JSharp As Boolean
        Public CPlusPlus As Boolean
        Public HTML As Boolean
        Public CSS As Boolean
        Public XML As Boolean
    End Structure

    Public Structure stJSharp
        Public FormatSourceCode As Boolean
    End Structure

    Public Structure stLanguagePreference
        Public AttributesUpperCase As Boolean
        Public ElementsUpperCase As Boolean
        Public FormatSource As Boolean
        Public FormatKeywords As Boolean
        ''' <summary>
        ''' Read through the options object by ReplaceTabsWithSpaces; a zero size there falls back
        ''' to 2.
        ''' </summary>
        Public TabSize As Integer
        Public IndentSourceCode As Integer
        Public AlignComments As Boolean
        Public HighlightScriptTags As Boolean
        Public ScriptTagsFillColor As System.Drawing.Color
        Public ScriptTagsBorderColor As System.Drawing.Color
        Public ScriptIndicator As Boolean
        Public PrintConnections As Boolean
        Public ServerSideScriptingLanguage As enSupportedLanguages
        Public ClientSideScriptingLanguage As enSupportedLanguages
    End Structure

    Public Structure stLine
        Public Color As System.Drawing.Color
        Public Thickness As Short
    End Structure

    ''' <summary>
    ''' ResetOn takes an enResetLineNumber value, whose MIN and MAX lie outside the real choices.
    ''' </summary>
    Public Structure stLineNumbers
        Public Required As Boolean
        Public Reset As Boolean
        Public ResetOn As enResetLineNumber
        Public LineStep As Integer
    End Structure

    Public Structure stMargins
        Public Bottom As Decimal
        Public Left As Decimal
        Public MeasuringSystem As String
        Public Right As Decimal
        Public Top As Decimal
    End Structure

    Public Structure stPageLayout
        Public Orientation As PageOrientationSettings
        Public Border As PageBorderSettings
        Public HeaderCodes As stHeaderCodes
        Public FooterCodes As stFooterCodes
        Public Margins As stMargins
    End Structure

    Public Structure stPreview
        Public WindowCoordinates As String
        Public Zoom As Double
        Public ZoomMode As C1.Win.C1Preview.ZoomModeEnum
    End Structure

    Public Structure stPrinter
        Public ColorMode As Boolean
        Public Device As String
        Public LineSpacing As Integer
        Public PaperBin As System.Drawing.Printing.PaperSourceKind
        Public PaperSize As System.Drawing.Printing.PaperKind
        Public PrintQuality As System.Drawing.Printing.PrinterResolutionKind
        Public ScaleOutput As Short
    End Structure

    Friend Structure stRegisteredLanguages
        Public Basic As Boolean
        Public CSharp As Boolean
        Public JSharp As Boolean
        Public CPlusPlus As Boolean
        Public ASP As Boolean
        Public CSS As Boolean
    End Structure

    Public Structure stRegistration
        Public UserName As String
        Public RegistrationCode_DeveloperSuite As String
        Public RegistrationCode_Basic As String
        Public RegistrationCode_CSharp As String
        Public RegistrationCode_JSharp As String
        Public UpgradeRegistrationCode As String
    End Structure

    ''' <summary>
    ''' Holds a stretch of source text together with its start and end positions and the language it
    ''' is written in.
    ''' </summary>
    Friend Structure stSourceCodeSegment
        Public StartPos As Integer
        Public EndPos As Integer
        Public Language As enSupportedLanguages
        Public SourceCode As String
    End Structure

    Public Structure stToolbar
        Public Create As Boolean
        Public Index As Integer
        Public Left As Integer
        Public Position As Integer
        Public Top As Integer
        Public Visible As Boolean
    End Structure

    Public Structure stXML
        Public FormatSourceCode As Boolean
    End Structure
End Module
