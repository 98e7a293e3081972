' Holds every printing option in public structure fields, moves them between those fields and an
' XML options document, and exposes the IDE's per-language indenting settings. LoadOptions makes
' sure the option files exist in isolated storage, then reads each group through LoadOption,
' LoadDivider and LoadFonts. SaveOptions writes the same groups back through SaveOption,
' SaveDivider and SaveFonts and then persists the document. Both directions work on the shared
' globals g_objOptions and g_xmlOptions, not on the instance's own fields, so g_xmlOptions has to
' be loaded before either runs. LoadStyles then turns the loaded fonts into preview styles that
' Style hands out. Option Compare Text makes every string = and <> in the class ignore case, which
' affects the checks on "True", "cm", "Y", "Plain Text" and printer names.
Option Compare Text
Option Explicit On

Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Xml
Imports EnvDTE

''' <summary>
''' Object that preserves the State of VSNETCodePrint Options
''' </summary>
''' <remarks>
''' The objection clsOptions represents the state of VSNETCodePrint options. In VSNETCodePrint
''' Options have defined values in new installations, but can be changed by the User and possibly
''' by the VSNETPrint VSNET Add-in.
''' Therefore options have a value that can be either DEFAULT or CURRENT.
''' When installed CODEPRINT options have a DEFAULT value.
''' When a new project is loaded the package sets options to their CURRENT values.
''' <p>
''' <h2 class="clsOptions">Classes and members related to clsOptions</h2>
''' <table>
'''     <tr>
'''     <th>Class Name</th>
'''     <th>Function</th>
'''     </tr>
'''     <tr>
'''     <td>:VSNETClasses.clsOptions</td>
'''     <td>Represents the State of VSNETCodePrint Options</td>
'''     </tr>
''' </table>
''' <table>
''' <th>
'''     <td>Members</td>
'''     </th>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.BasicIndentSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.BasicIndentStyle</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.BasicTabSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.CSharpTabSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.CSharpIndentStyle</td>
'''     </tr>
'''     <tr>
'''         <td>VSNETClasses.clsOptions.CSharpIndentSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.getTextEditorProperty</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.JSharpTabSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.JSharpIndentStyle</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.JSharpIndentSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.HTMLTabSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.HTMLIndentStyle</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.HTMLIndentSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.XMLTabSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.XMLIndentStyle</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.XMLIndentSize</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.LoadOptions</td>
'''     </tr>
'''     <tr>
'''         <td>:VSNETClasses.clsOptions.SaveOptions</td>
'''     </tr>
'''     </table>
''' <h2>Background</h2>
''' <font face="Arial Unicode MS">This class describes the options that are available 
'''     to VSNETCodePrint and listed in the options form.
''' When the package is first installed or the user sets all options to their &quot;DEFAULT&quot; values
''' the options are described in this class ass the user&rsquo;s &quot;DEFAULT&quot; values. 
'''         </font>
''' <p>
'''         <font face="Arial Unicode MS">When the package sets the option values for printing 
'''             the CURRENT  value is set in this class.</font></p>
''' <p>
''' Observed in XML file in the format&nbsp; g_strOptions. 
''' Objects of this class are persisted in an XML file &quot;options.xml&quot; to persist the values 
''' of options in this class between publishing exercises.
''' Methods SaveOptions and LoadOptions manage the persistancy.
''' </p>
''' <h2>FAQs</h2>
''' <font face=Arial Unicode MS>This object contains all the settings for the various options used by VSNETCodePrint</font>
''' <h2>Assumptions</h2>
''' <font face=Arial Unicode MS>
''' <ul>
'''   <li>The options are logically grouped and referred to by the group object, error it is a few discreet options that best fit the description&nbsp; set aside in the group referred to as General</li>
'''   <li>All options are initially set with non-null values. Default or current values, whichever are used</li>
'''   <li>Options can have multiple values – referred to as arrays</li>
'''   <li>Options load latest value form XML file during the initialize method of the form used for option setting </li>
'''   <li>The package maintains to modes for options, Current and Default referenced programmatically through g_objOptions.</li>
'''   <li>When an existing project is re-loaded package set g_objOptions as a copy of g_Option_Default, then it overlays changes from the project options file</li>
'''   <li>When a new project if detected: package updates the project options file project name set to g_objproperties.projectname and project path g_objProperties.projectpath</li>
'''   <li>When a new project is detected: package resets g_objOptions set as a copy of g_Option_Default.</li>
'''   <li>When Print is requested by the user with project loaded: package updates project options file with any new values</li>
'''   <li>When Print is requested by the user with project loaded: package set g_objOptions as copy of g_Options_Default, then updates from project options file and sets package as Current (not default)</li>
'''   <li>When Print is requested by the user without project loaded: package set g_objOptions as copy of g_Options_Default, then sets package as Current (not default)</li>
'''   <li>When option form is called (Outline, toolstrip, menu item with no project, or menu item with project loaded): package set g_objOptions as copy of project options if project is loaded (assumed to be current) else as g_options_default</li>
''' </ul>
''' <h2>Algorithm</h2>
''' <font face="Arial Unicode MS">See description of objects and when they are set and used</font>
''' </remarks>
Friend Class clsOptions

    ''' <summary>
    ''' Passed as the component name to each g_objTrace.SetContext call, so trace entries show which
    ''' class wrote them.
    ''' </summary>
    Private Const COMPONENT_NAME As String = "clsOptions"

#Region "Options Types"
    ''' <summary>
    ''' Holds the culture name whose number format LoadOption uses to parse Double options such as
    ''' margins. LoadOptions reads it before any margin, and SaveOptions stores the running
    ''' culture's name.
    ''' </summary>
    Friend Culture As stCulture
    ''' <summary>
    ''' Keyed font settings. LoadFonts fills them from the XML, LoadEditorFontsAndColors may
    ''' overwrite them from the IDE, SaveFonts writes them back and LoadStyles turns them into
    ''' preview styles.
    ''' </summary>
    Friend Fonts As New clsFonts
    ''' <summary>
    ''' Indexed by CInt of an enDividers value. LoadOptions replaces it with a new sixteen-element
    ''' array (indices 0 to 15) before LoadDivider fills the entries it reads.
    ''' </summary>
    Friend Dividers() As stDivider
    Friend Bitmaps As stBitmaps
    Friend General As stGeneral
    ''' <summary>
    ''' Only the FormatSourceCode flag of each language is persisted here. Tab and indent sizes live
    ''' in the private fields below and come from the IDE.
    ''' </summary>
    Friend Indenting As stIndenting
    Friend Lines As stLine
    Friend LineNumbers As stLineNumbers
    Friend PageLayout As stPageLayout
    Friend Preview As stPreview
    Friend Printer As stPrinter
    ''' <summary>
    ''' Any value whose key starts with Options/Registration is masked as *** in the traces written
    ''' by LoadOption and SaveOption. LoadOptions also strips this node from the copy of the
    ''' document it logs.
    ''' </summary>
    Friend Registration As stRegistration
    Friend Toolbar As stToolbar
    Friend LanguagePreferences As stLanguagePreference
#End Region

    ''' <summary>
    ''' Get a value from Text Editor Properties
    ''' </summary>
    ''' <param name="Page">The Page containing the property</param>
    ''' <param name="Name">the Property Name</param>
    ''' <param name="DefaultValue">the default Value</param>
    ''' <returns>The property value or the default property if it could not be found </returns>
    Private Function getTextEditorProperty(ByVal Page As String, _
                                   ByVal Name As String, _
                                   ByVal DefaultValue As String) As Integer
        ' Reads the named property from the IDE's TextEditor page and converts it to Integer. Any
        ' failure, such as an unknown page or property, a Nothing IDE object or a non-numeric
        ' value, falls back to CInt(DefaultValue), so a default of CStr(2) yields 2.
        Try
            Return CInt(g_objDTE.Properties("TextEditor", Page).Item(Name).Value)
        Catch
            Return CInt(DefaultValue)
        End Try
    End Function

    ''' <summary>
    ''' Cached IDE indenting values, filled only by LoadOptions. The matching properties return them
    ''' only when the language is installed. The setters write straight to the IDE and leave these
    ''' fields unchanged, so a new setting appears here only after the next LoadOptions.
    ''' </summary>
    Private _BasicIndentStyle As Integer
    Private _BasicTabSize As Integer
    Private _BasicIndentSize As Integer
    Private _CSharpIndentStyle As Integer
    Private _CSharpTabSize As Integer
    Private _CSharpIndentSize As Integer
    Private _JSharpIndentStyle As Integer
    Private _JSharpTabSize As Integer
    Private _JSharpIndentSize As Integer
    Private _CSSIndentStyle As Integer
    Private _CSSTabSize As Integer
    Private _CSSIndentSize As Integer
    Private _HTMLIndentStyle As Integer
    Private _HTMLTabSize As Integer
    Private _HTMLIndentSize As Integer
    Private _XMLIndentStyle As Integer
    Private _XMLTabSize As Integer
    Private _XMLIndentSize As Integer

#Region "Fonts Object"

    ''' <summary>
    ''' Preview styles keyed by font key and rebuilt by LoadStyles. Microsoft.VisualBasic.Collection
    ''' keys ignore case, which lets Style look them up by the upper-cased enum name.
    ''' </summary>
    Friend Styles As New Collection

    ''' <summary>
    ''' Returns the cached style whose key equals the enum member's name; Collection.Item throws
    ''' when no font has that key. ForceBold sets FontBold on the cached object itself, so that
    ''' style stays bold for every later caller until LoadStyles rebuilds the collection.
    ''' </summary>
    Friend Function Style(ByVal StyleId As enSTYLES, ByVal ForceBold As Boolean) As C1.C1Preview.Style
        Dim retVal As C1.C1Preview.Style = CType(Styles.Item(StyleId.ToString.ToUpper), C1.C1Preview.Style)
        If ForceBold Then retVal.FontBold = True
        Return retVal
    End Function

    ''' <summary>
    ''' Creates one child of the document's root style per font and stores it under the font's key.
    ''' The collection is cleared first, so a second call with a new document does not collide with
    ''' keys already added. Text colour comes from the font's foreground unless the global printer
    ''' options have ColorMode off, in which case every style is forced to black.
    ''' </summary>
    Friend Sub LoadStyles(ByVal doc As C1.C1Preview.C1PrintDocument)
        Dim E As System.Collections.IDictionaryEnumerator = CType(Fonts.Keys.GetEnumerator, System.Collections.IDictionaryEnumerator)
        Styles.Clear()
        While E.MoveNext
            Dim oFont As clsFont = Fonts.Item(CStr(E.Key))
            Dim ST As C1.C1Preview.Style = doc.Style.Children.Add
            With ST

                .FontName = oFont.Name
                .FontSize = oFont.Size
                .FontItalic = oFont.Italic
                .FontBold = oFont.Bold
                .FontUnderline = oFont.Underline
                .TextColor = TranslateColor(oFont.Foreground)

                If Not g_objOptions.Printer.ColorMode Then
                    .TextColor = Color.Black
                End If
            End With
            Styles.Add(ST, CStr(E.Key), Nothing, Nothing)
        End While
    End Sub

#End Region


#Region "Save Options"
    ''' <summary>
    ''' Copies every option group from g_objOptions into g_xmlOptions, then writes the document to
    ''' the options file in isolated storage. Values are set in place, so attributes this method
    ''' does not touch, such as a font's Id or DisplayName, stay in the file. When g_xmlOptions is
    ''' Nothing or has no child nodes, nothing is written and the user gets a message. Exceptions go
    ''' to ShowError and are not rethrown.
    ''' </summary>
    Friend Sub SaveOptions()
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveOptions", "")
            '           
            ' /Options/Culture
            '
            Dim szKey As String = "/Options/Culture"
            ' CStr formats decimal values such as margins with the running culture, so that
            ' culture's name is saved with them. LoadOption later parses Double options with this
            ' saved name, so "0,5" written under a comma-decimal culture reads back as 0.5.
            SaveOption(szKey, "Name", System.Globalization.CultureInfo.CurrentCulture.Name)
            '
            ' Options/Indenting/...
            '
            szKey = "Options/Indenting/Basic"
            ' Each With block writes one language's flag. Booleans go through SaveOption's Boolean
            ' path and are stored as "1" or "0".
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.Basic.FormatSourceCode)
            End With
            szKey = "Options/Indenting/CSharp"
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.CSharp.FormatSourceCode)
            End With
            szKey = "Options/Indenting/JSharp"
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.JSharp.FormatSourceCode)
            End With
            szKey = "Options/Indenting/HTML"
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.HTML.FormatSourceCode)
            End With
            szKey = "Options/Indenting/XML"
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.XML.FormatSourceCode)
            End With
            szKey = "Options/Indenting/CSS"
            With g_objOptions
                SaveOption(szKey, "FormatSourceCode", .Indenting.CSS.FormatSourceCode)
            End With
            ''
            '' Options/Bitmaps
            ''
            szKey = "Options/Bitmaps"
            With g_objOptions
                ' Enum values such as Alignment reach SaveOption's Case Else path and are stored
                ' as their numeric text, which LoadOption's numeric branch reads back.
                SaveOption(szKey, "Alignment", .Bitmaps.Alignment)

                SaveOption(szKey, "Directory", .Bitmaps.Directory)

                SaveOption(szKey, "FileExtension", .Bitmaps.FileExtension)

                SaveOption(szKey, "IncludeBitmaps", .Bitmaps.IncludeBitmaps)

                SaveOption(szKey, "NewPageAfter", .Bitmaps.NewPageAfter)
            End With
            ' Each call writes under its own Options/Dividers child, chosen from the enDividers
            ' value with the same switch that LoadDivider uses.
            Call SaveDivider(enDividers.CLASS_MODULES)
            Call SaveDivider(enDividers.NAMESPACES)
            Call SaveDivider(enDividers.PROCEDURES)
            ' SaveFonts writes nothing while UseEditorFonts is on, so the file keeps the fonts
            ' last saved with that option off.
            Call SaveFonts()
            ''
            '' Options/General
            ''
            szKey = "Options/General"
            With g_objOptions
                SaveOption(szKey, "CoverSheetFileName", .General.CoverSheetFileName)

                SaveOption(szKey, "KeepProcLinesTogether", .General.KeepProcLinesTogether)

                SaveOption(szKey, "PrintComments", .General.PrintComments)

                SaveOption(szKey, "PrintConnections", .General.PrintConnections)

                SaveOption(szKey, "PrintGeneratedCode", .General.PrintGeneratedCode)

                SaveOption(szKey, "OutputMyProjectItems", .General.OutputMyProjectItems)

                SaveOption(szKey, "PrintProcedureIndex", .General.PrintProcedureIndex)

                SaveOption(szKey, "PrintTOC", .General.PrintTOC)

                SaveOption(szKey, "PrintWhat", .General.PrintWhat)

                SaveOption(szKey, "WatermarkBitmapFile", .General.WatermarkBitmapFile)

                SaveOption(szKey, "UseEditorFonts", .General.UseEditorFonts)

                SaveOption(szKey, "SynchroniseWithEditorFonts", .General.SynchroniseWithEditorFonts)

                SaveOption(szKey, "HideASPNETFontItems", .General.HideASPNETFontItems)

                SaveOption(szKey, "PrintCoversheet", .General.PrintCoversheet)

                SaveOption(szKey, "PreviewLanguage", .General.PreviewLanguage)

                SaveOption(szKey, "PrintWatermark", .General.PrintWatermark)

                SaveOption(szKey, "OutputCodeInClosedOutlines", .General.OutputCodeInClosedOutlines)

                ' The multi-line exclude list is flattened into one attribute: each CR becomes ";"
                ' and each LF is dropped. For example, "a.vb" CR LF "b.vb" is saved as
                ' "a.vb;b.vb", and LoadOptions turns ";" back into line breaks.
                Dim s As String = .General.ExcludeFiles.Replace(vbCr, ";").Replace(vbLf, "")
                SaveOption(szKey, "ExcludeFiles", s)
            End With

            ''
            '' Options/Lines
            ''
            Dim cKey As String = "Options/Lines"
            ' Color.ToString gives "Color [Name]" for named colours and "Color [A=.., R=.., G=..,
            ' B=..]" for others. A named colour is stored as its name, and any other colour as
            ' "A,R,G,B" numbers, so an unnamed opaque colour with R=32, G=178, B=170 becomes
            ' "255,32,178,170".
            Dim cValue As String = g_objOptions.Lines.Color.ToString
            Dim cToken As String = "color ["
            Dim cBefore As String = "]"
            Dim strColor As String = Before(After(cValue, cToken), cBefore)
            If strColor.StartsWith("A=") Then
                ' must extract the color values into an  comma delimited string
                SaveOption(cKey, "Color", g_objOptions.Lines.Color.A.ToString & "," & _
                                          g_objOptions.Lines.Color.R.ToString & "," & _
                                          g_objOptions.Lines.Color.G.ToString & "," & _
                                          g_objOptions.Lines.Color.B.ToString)
            Else
                SaveOption(cKey, "Color", strColor)
            End If
            With g_objOptions.Lines
                ' Thickness goes through CStr, unlike Color, which is already text.
                SaveOption(cKey, "Thickness", .Thickness)
            End With
            ''
            '' Options/LineNumbers
            ''
            With g_objOptions.LineNumbers
                cKey = "Options/LineNumbers"
                ' Required is stored under the attribute name "Print" and LineStep under "Step".
                ' LoadOptions reads the same attribute names, so a rename must be made on both
                ' sides.
                SaveOption(cKey, "Print", .Required)

                SaveOption(cKey, "Reset", .Reset)

                SaveOption(cKey, "ResetOn", .ResetOn)

                SaveOption(cKey, "Step", .LineStep)
            End With

            ''
            '' Options/PageLayout
            ''
            With g_objOptions.PageLayout
                cKey = "Options/PageLayout"
                ' Orientation is written as its numeric value. LoadOptions maps 0 to portrait and
                ' any other number to landscape.
                SaveOption(cKey, "Orientation", .Orientation)
            End With

            ''
            '' Options/PageLayout/HeaderCodes
            ''
            With g_objOptions.PageLayout.HeaderCodes
                cKey = "Options/PageLayout/HeaderCodes"
                SaveOption(cKey, "Center", .Center)

                SaveOption(cKey, "Left", .Left)

                SaveOption(cKey, "Right", .Right)
            End With

            '' 
            '' Options/PageLayout/FooterCodes
            ''
            With g_objOptions.PageLayout.FooterCodes
                cKey = "Options/PageLayout/FooterCodes"
                SaveOption(cKey, "Center", .Center)

                SaveOption(cKey, "Left", .Left)

                SaveOption(cKey, "Right", .Right)
            End With
            With g_objOptions.PageLayout
                cKey = "Options/PageLayout/Margins"
                ' MeasuringSystem is saved beside the four margins, which are stored as they are,
                ' with no conversion between units.
                SaveOption(cKey, "MeasuringSystem", .Margins.MeasuringSystem)

                SaveOption(cKey, "Bottom", .Margins.Bottom)

                SaveOption(cKey, "Left", .Margins.Left)

                SaveOption(cKey, "Right", .Margins.Right)

                SaveOption(cKey, "Top", .Margins.Top)
            End With

            ''
            '' Options/Preview
            ''

            With g_objOptions.Preview
                cKey = "Options/Preview"
                SaveOption(cKey, "WindowCoordinates", .WindowCoordinates)

                SaveOption(cKey, "ZoomMode", .ZoomMode)
            End With

            ''
            '' Options/Printer
            ''
            With g_objOptions.Printer
                cKey = "Options/Printer"
                ' Device is saved as the printer name. LoadOptions restores it only if a printer
                ' with that name is still installed.
                SaveOption(cKey, "ColorMode", .ColorMode)

                SaveOption(cKey, "Device", .Device)

                SaveOption(cKey, "LineSpacing", .LineSpacing)

                SaveOption(cKey, "PaperBin", .PaperBin)

                SaveOption(cKey, "PaperSize", .PaperSize)

                SaveOption(cKey, "PrintQuality", .PrintQuality)

                SaveOption(cKey, "ScaleOutput", .ScaleOutput)
            End With

            ''
            '' Options/Registration
            ''
            With g_objOptions.Registration
                cKey = "Options/Registration"
                ' Only these three registration values are written. RegistrationCode_Basic,
                ' _CSharp and _JSharp are not stored, and LoadOptions leaves them empty.
                SaveOption(cKey, "RegistrationCode_DeveloperSuite", .RegistrationCode_DeveloperSuite)

                SaveOption(cKey, "UpgradeRegistrationCode", .UpgradeRegistrationCode)

                SaveOption(cKey, "UserName", .UserName)
            End With

            ''
            '' Options/Toolbar
            ''
            With g_objOptions.Toolbar
                cKey = "Options/Toolbar"
                ' Toolbar placement values are written as plain numbers and flags and read back
                ' with LoadOption's numeric and Boolean branches.
                SaveOption(cKey, "Create", .Create)

                SaveOption(cKey, "Index", .Index)

                SaveOption(cKey, "Left", .Left)

                SaveOption(cKey, "Position", .Position)

                SaveOption(cKey, "Top", .Top)

                SaveOption(cKey, "Visible", .Visible)
            End With
            '
            ' Save the XML fragment back into the document.
            '
            If Not g_xmlOptions Is Nothing Then
                If g_xmlOptions.HasChildNodes Then
                    Dim strOptionsFileName As String = ""
                    Dim AI As New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo( _
                                               System.Reflection.Assembly.GetExecutingAssembly())
                    Dim isoSupport As New clsIsolatedStorageSupport
                    ' Isolated storage is initialised for the options file's directory, and the
                    ' file is then saved under its bare name inside it. If initialisation fails,
                    ' the user gets a critical message instead of an exception.
                    strOptionsFileName = getOptionsFileNameInIsolatedStorage()
                    If isoSupport.Initialse(IO.Path.GetDirectoryName(strOptionsFileName)) Then
                        isoSupport.SaveOptions(g_xmlOptions, IO.Path.GetFileName(strOptionsFileName))
                    Else
                        g_objTrace.LogTrace("Failed to create isolatedStorage")
                        MsgBox(String.Format("Failure to save options file. {0} maintains its preferences in IsolatedStorage (Containment = User, IsolationLevel= Assembly). You do not have permissions or quota to create files in isolatedstorage. Please your Administration to grant you permissions", "VSNETcodePrint2008"), MsgBoxStyle.Critical)
                    End If
                Else
                    MsgBox(String.Format("Options not saved. Error='{0}'", "Options object is empty"), MsgBoxStyle.Exclamation)
                End If 'Has child nodes
            Else
                MsgBox(String.Format("Options not saved. Error='{0}'", "Options not loaded"), MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
        End Try
    End Sub
#End Region


#Region "Load Options"
    ''' <summary>
    ''' Reads one divider's kind, line colour and thickness from Options/Dividers/ClassModules,
    ''' /Namespaces or /Procedures into g_objOptions.Dividers at the enum's index. Errors are
    ''' reported through ShowError, for example a colour part that CByte cannot convert. When that
    ''' happens, the fields of that divider not yet assigned keep their earlier values.
    ''' </summary>
    Private Sub LoadDivider(ByVal DividerFor As enDividers)
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadDivider", "")

            Dim Key As String = "Options/Dividers"
            Select Case DividerFor
                Case enDividers.CLASS_MODULES
                    Key &= "/ClassModules"
                Case enDividers.NAMESPACES
                    Key &= "/Namespaces"
                Case enDividers.PROCEDURES
                    Key &= "/Procedures"
            End Select
            With g_objOptions
                ' The kind is converted by CType from whatever LoadOption returns. DIVIDER_NONE is
                ' used when the element or the attribute is missing or empty.
                .Dividers(CInt(DividerFor)).Kind = _
                        CType(LoadOption(Key, "Kind", enDividerKind.DIVIDER_NONE, _
                            0, 4), _
                            enDividerKind)
                Dim sColorValue As String
                sColorValue = CStr(LoadOption(Key & "/Line", "Color", "LightSeaGreen"))

                ' Three parts are read as red, green and blue. With four parts the first (alpha)
                ' is skipped and the colour is built opaque from the last three, so
                ' "255,32,178,170" gives R=32, G=178, B=170. A part outside 0 to 255 makes CByte
                ' throw.
                If Includes(sColorValue, ",") Then
                    ' the string value is in comma delimited (argb) form
                    Dim sa As String() = Split(sColorValue, ",", , CompareMethod.Text)
                    If UBound(sa) = 2 Then ' no alpha value, only red, green, blue
                        .Dividers(CInt(DividerFor)).Line.Color = _
                            Color.FromArgb(CByte(sa(0)), CByte(sa(1)), CByte(sa(2)))
                    Else
                        .Dividers(CInt(DividerFor)).Line.Color = _
                            Color.FromArgb(CByte(sa(1)), CByte(sa(2)), CByte(sa(3)))
                    End If
                Else
                    ' Text without a comma is treated as a colour name, such as the default
                    ' "LightSeaGreen".
                    .Dividers(CInt(DividerFor)).Line.Color = Color.FromName(sColorValue)
                End If
                With .Dividers(CInt(DividerFor)).Line
                    ' The default is the string "0", so LoadOption returns the raw attribute text
                    ' and CShort converts it.
                    .Thickness = _
                        CShort(LoadOption(Key & "/Line", "Thickness", "0"))
                End With
            End With
        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of LoadDivider. It writes Kind under the divider's key, then Color and Thickness
    ''' under its Line child, and builds the key with the same switch, so both methods must agree on
    ''' key names.
    ''' </summary>
    Private Sub SaveDivider(ByVal DividerFor As enDividers)
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveDivider", "")
            Dim Key As String = "Options/Dividers"
            Select Case DividerFor
                Case enDividers.CLASS_MODULES
                    Key &= "/ClassModules"
                Case enDividers.NAMESPACES
                    Key &= "/Namespaces"
                Case enDividers.PROCEDURES
                    Key &= "/Procedures"
            End Select
            Dim typ As stDivider = g_objOptions.Dividers(CInt(DividerFor))
            With g_objOptions
                SaveOption(Key, "Kind", .Dividers(CInt(DividerFor)).Kind)
                Key &= "/Line"

                ' It may be reading a value that is argb(255, Red, Green, Blue) as the state
                ' for the divider line. This causes a clash with the toString() method
                ' of the Color that returns argb(255, Red, Green, blue) and shows a text that
                ' cannot be used to re-load as a Color. The values are therefore saved
                ' as a comma delimited string.
                Dim cValue As String = .Dividers(CInt(DividerFor)).Line.Color.ToString
                Dim cToken As String = "color ["
                Dim cBefore As String = "]"
                Dim strColor As String = Before(After(cValue, cToken), cBefore)
                ' Same colour encoding as Options/Lines: a named colour is saved as its name and
                ' any other as "A,R,G,B", which LoadDivider's four-part path reads back.
                If strColor.StartsWith("A=") Then
                    ' must extract the color values into an  comma delimited string
                    SaveOption(Key, "Color", .Dividers(CInt(DividerFor)).Line.Color.A.ToString & "," & _
                                              .Dividers(CInt(DividerFor)).Line.Color.R.ToString & "," & _
                                              .Dividers(CInt(DividerFor)).Line.Color.G.ToString & "," & _
                                              .Dividers(CInt(DividerFor)).Line.Color.B.ToString)
                Else
                    SaveOption(Key, "Color", strColor)
                End If
                SaveOption(Key, "Thickness", .Dividers(CInt(DividerFor)).Line.Thickness)
            End With
        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each font's name, size, foreground, bold, italic and underline to the
    ''' Options/Fonts/Font element whose Name attribute equals the font's FontFor. The element is
    ''' expected to exist already; its other attributes, including the Id and DisplayName that
    ''' LoadFonts reads, are left as they are.
    ''' </summary>
    Private Sub SaveFonts()
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveFonts", "")
            ' The enumerator yields dictionary entries whose values are clsFont objects, cast
            ' inside the loop.
            Dim E As IDictionaryEnumerator = g_objOptions.Fonts.GetEnumerator
            '
            ' If using the fonts from the editor, then we don't need to change the font settings in the editor
            ' since they are already set correctly.
            If g_objOptions.General.UseEditorFonts Then
                ' This option only applies if the user selects to define his fonts from the IDE settings

            Else
                ' edit the option data using the fonts form
                While E.MoveNext

                    ' Get next font item from collection
                    Dim oFont As clsFont = CType(E.Value, clsFont)


                    Dim sKey As String = "Options/Fonts/Font[@Name='" & oFont.FontFor & "']"
                    With oFont
                        SaveOption(sKey, "FontName", .Name)
                        SaveOption(sKey, "FontSize", .Size)
                        SaveOption(sKey, "Foreground", .Foreground)
                        SaveOption(sKey, "Bold", .Bold)
                        SaveOption(sKey, "Italic", .Italic)
                        SaveOption(sKey, "Underline", .Underline)
                    End With
                End While
            End If
        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
        End Try
    End Sub
#End Region

#Region "Load Options Helpers"
    ''' <summary>
    ''' Returns True for "-1", "1" or "True", and under Option Compare Text also for "true" or
    ''' "TRUE". Anything else, including "", "yes" and "0", gives False.
    ''' </summary>
    Friend Function StringToBoolean(ByVal szValue As String) As Boolean
        If szValue = "-1" Or szValue = "1" Or szValue = "True" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Used by SaveOption for Boolean values and gives "1" or "0". Both read back correctly through
    ''' LoadOption's Boolean branch and through StringToBoolean.
    ''' </summary>
    Friend Function BooleanToString(ByVal bValue As Boolean) As String
        Return CStr(IIf(bValue, "1", "0"))
    End Function
    ''' <summary>
    ''' Finds the element at XPath Key in g_xmlOptions and converts its Keyword attribute according
    ''' to the runtime type of DefaultValue. A missing element, a failed lookup or an empty
    ''' attribute returns DefaultValue unchanged. minValue and maxValue bound the result only in the
    ''' numeric branches and only when both differ from -1, so Toolbar Index "7" against 0..5
    ''' returns the default 2. For other default types the raw attribute text is returned, and the
    ''' caller converts it.
    ''' </summary>
    Friend Function LoadOption(ByRef Key As String, ByRef Keyword As String, ByRef DefaultValue As Object, _
                Optional ByVal minValue As Long = -1, Optional ByVal maxValue As Long = -1) As Object
        Dim sDetailedDescription As String = ""
        Dim szParticulars As String
        Dim attributeValue As String
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadOption", "")
            Dim node As XmlElement
            Try
                ' The inner Try turns any lookup failure, including a Nothing g_xmlOptions or a
                ' bad XPath, into the not-found path instead of an error.
                node = CType(g_xmlOptions.SelectSingleNode(Key), XmlElement)
            Catch Ex As Exception
                szParticulars = "LoadOption('Option key" & Key & "' not found"
                g_objTrace.LogTrace(szParticulars)
                node = Nothing
            End Try
            If Not node Is Nothing Then
                attributeValue = node.GetAttribute(Keyword)
                ' registration values are kept out of the trace
                Dim sTraceValue As String = attributeValue
                If Key IsNot Nothing AndAlso Key.StartsWith("Options/Registration", StringComparison.OrdinalIgnoreCase) Then
                    sTraceValue = "***"
                End If
                szParticulars = "LoadOption('" & Key & "', '" & Keyword & "') = " & sTraceValue
                g_objTrace.LogTrace(szParticulars)
                ' An absent attribute and an empty one are treated the same, because
                ' XmlElement.GetAttribute returns an empty string for a missing attribute.
                If attributeValue = "" Then
                    Return DefaultValue
                End If
                ' Validate value
                If TypeOf DefaultValue Is enFormBitmapsAlignments Or _
                    TypeOf DefaultValue Is enPrintProcedureIndex Or _
                    TypeOf DefaultValue Is enPrintWhat Or _
                    TypeOf DefaultValue Is enResetLineNumber Or _
                    TypeOf DefaultValue Is Integer _
                     Then
                    ' Numeric Options
                    If IsNumeric(attributeValue) Then
                        ' IsNumeric accepts text such as "1.5" that Integer.Parse rejects. The Try
                        ' then returns the default instead, so "1.5" with a default of 1 yields 1.
                        Dim i As Integer
                        Try
                            i = Integer.Parse(attributeValue)
                        Catch ex As Exception
                            i = CInt(DefaultValue)
                        End Try
                        ' Either limit left at -1 turns the range check off, so -1 cannot be used
                        ' as a real bound.
                        If minValue = -1 Or maxValue = -1 Then
                            Return i
                        Else
                            If i < minValue Or i > maxValue Then
                                Return DefaultValue
                            Else
                                Return i
                            End If
                        End If

                    Else ' cannot convert to a number, return default value
                        Return DefaultValue
                    End If
                ElseIf TypeOf DefaultValue Is Double Then
                    ' Numeric Options
                    If IsNumeric(attributeValue) Then
                        ' Doubles are parsed with the culture saved in Options/Culture rather than
                        ' the running one. NumberStyles.Number allows a sign and group separators,
                        ' and a parse failure falls back to the default.
                        Dim ci As New System.Globalization.CultureInfo(g_objOptions.Culture.Name)
                        Dim Dbl As Double
                        Try
                            Dbl = CDbl(Decimal.Parse(attributeValue, Globalization.NumberStyles.Number, ci))
                        Catch ex As Exception
                            Dbl = CDbl(DefaultValue)
                        End Try
                        If minValue = -1 Or maxValue = -1 Then
                            Return Dbl
                        Else
                            If Dbl < minValue Or Dbl > maxValue Then
                                Return DefaultValue
                            Else
                                Return Dbl
                            End If
                        End If

                    Else ' cannot convert to double, return default value
                        Return DefaultValue
                    End If
                ElseIf TypeOf DefaultValue Is Boolean Then
                    ' SaveOption writes Booleans as "1" or "0", and this branch returns False only
                    ' for "0". Any other text, "False" included, gives True.
                    If attributeValue <> "0" Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' Strings and any enum type not listed above come back as the raw attribute
                    ' text.
                    Return attributeValue
                End If
            Else
                Return DefaultValue
            End If
        Catch ex As Exception
            ' Unlike the other loaders, this method rethrows after logging, so the caller's Try
            ' decides what happens to the error.
            g_objTrace.LogTrace(sDetailedDescription)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Concatenates an array of strings that are delimited with a specific delimiter
    ''' </summary>
    ''' <param name="oVvArray">The array of strings (converted to object on call) to be concatenated</param>
    ''' <param name="strVvDelimiter">The delimiter to be used to join the array into a string</param>
    ''' <returns>String. The array values concatenated into a string with the delimiter</returns>
    ''' <remarks></remarks>
    Private Function Combine(ByVal oVvArray As Object, ByVal strVvDelimiter As String) As String
        ' Appends each element from LBound to UBound followed by the delimiter, then strips one
        ' trailing delimiter. For example, {"Options","Indenting"} with "/" builds
        ' "Options/Indenting/" and returns "Options/Indenting".
        Dim sRetVal As String = ""
        Dim intVlLoop As Integer
        For intVlLoop = LBound(oVvArray) To UBound(oVvArray)
            sRetVal = sRetVal & oVvArray(intVlLoop) & strVvDelimiter
        Next

        'strip off the last delimiter
        sRetVal = CStr(IIf(Right(sRetVal, Len(strVvDelimiter)) = strVvDelimiter, Left(sRetVal, Len(sRetVal) - Len(strVvDelimiter)), sRetVal))

        Combine = sRetVal
    End Function
    ''' <summary>
    ''' Sets the Keyword attribute on the element at XPath Key, creating that element under its
    ''' parent when it does not exist. Booleans are stored as "1"/"0" and everything else via CStr.
    ''' Only one level is created: for "Options/Indenting/Basic" a missing Basic is added under
    ''' Options/Indenting, but a missing parent makes AppendChild fail on Nothing. Errors are only
    ''' logged, so callers cannot tell that a value was not stored.
    ''' </summary>
    Friend Sub SaveOption(ByRef Key As String, ByRef Keyword As String, ByRef Value As Object)
        Dim sDetailedDescription As String = ""
        ' registration values are kept out of the trace
        Dim oTraceValue As Object = Value
        If Key IsNot Nothing AndAlso Key.StartsWith("Options/Registration", StringComparison.OrdinalIgnoreCase) Then
            oTraceValue = "***"
        End If
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "SaveOption", "")
            Dim szParticulars As String = "SaveOption('" & Key & "', '" & Keyword & "', '" & oTraceValue & "')"
            g_objTrace.LogTrace(szParticulars)

            ' A boxed Boolean reports VariantType.Boolean. An enum reports its underlying integer
            ' type, falls to Case Else, and CStr turns it into its number.
            Select Case VarType(Value)
                Case VariantType.Boolean
                    ' Locate the parent node
                    Dim node As XmlElement
                    node = CType(g_xmlOptions.SelectSingleNode(Key), XmlElement)

                    Dim szParentKey As String
                    Dim option_ As String()

                    szParentKey = ""

                    If node Is Nothing Then
                        g_objTrace.LogTrace("Option for key '" & Key & "' is not found")

                        '
                        ' breaks the key into parent(s) and name of option
                        '
                        If Key.Contains("/") Then
                            ' Splitting "Options/Indenting/Basic" gives three parts. ReDim
                            ' Preserve drops the last part, and Combine joins the rest into the
                            ' parent path "Options/Indenting".
                            option_ = Key.Split(CType("/", Char))
                            ReDim Preserve option_(UBound(option_) - 1)
                            szParentKey = Combine(option_, "/")
                        Else
                            szParentKey = Key
                        End If
                        '   set the szParentKey and szOption values

                        Dim eNode As XmlElement = CType(g_xmlOptions.SelectSingleNode(szParentKey), XmlElement)
                        '
                        ' if the key has parents, then gets the original option intended to be changed
                        '
                        Dim szOption As String
                        If Key.Contains("/") Then
                            option_ = Key.Split(CType("/", Char))
                            ' The last segment, "Basic" in the example, becomes the tag name of
                            ' the new element.
                            szOption = option_(UBound(option_))
                        Else
                            szOption = Key
                        End If


                        Dim aNode As XmlElement = g_xmlOptions.CreateElement(szOption)
                        aNode.SetAttribute(Keyword, BooleanToString(CBool(Value)))

                        eNode.AppendChild(aNode)
                    Else
                        node.SetAttribute(Keyword, BooleanToString(CBool(Value)))
                    End If


                Case Else

                    ' Locate the parent node

                    Dim toNode As XmlElement
                    toNode = CType(g_xmlOptions.SelectSingleNode(Key), XmlElement)
                    Dim szParentKey As String
                    Dim option_ As String()

                    ' Same parent and child split as the Boolean case; only the way the value
                    ' becomes text differs.
                    If toNode Is Nothing Then
                        '
                        ' breaks the key into parent(s) and name of option
                        '
                        If Key.Contains("/") Then
                            option_ = Key.Split(CType("/", Char))
                            ReDim Preserve option_(UBound(option_) - 1)
                            szParentKey = Combine(option_, "/")
                        Else
                            szParentKey = Key
                        End If
                        '   set the szParentKey and szOption values

                        Dim eNode As XmlElement = CType(g_xmlOptions.SelectSingleNode(szParentKey), XmlElement)
                        '
                        ' if the key has parents, then gets the original option intended to be changed
                        '
                        Dim szOption As String
                        If Key.Contains("/") Then
                            option_ = Key.Split(CType("/", Char))
                            szOption = option_(UBound(option_))
                        Else
                            szOption = Key
                        End If


                        Dim aNode As XmlElement = g_xmlOptions.CreateElement(szOption)
                        aNode.SetAttribute(Keyword, CStr(Value))

                        eNode.AppendChild(aNode)
                    Else
                        toNode.SetAttribute(Keyword, CStr(Value))
                    End If

            End Select
        Catch ex As Exception
            ' The logged value is the masked one, so registration data stays out of the trace even
            ' when saving fails.
            g_objTrace.LogTrace("An error has occured when saving option in SaveOption:" & vbCrLf & _
                                       "Key           = " & Key & vbCrLf & _
                                       "Keyword       = " & Keyword & "Value         = " & oTraceValue.ToString & vbCrLf & _
                                       "Error Message = " & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Load Tag Preferences"
    ''' <summary>
    ''' Loads Tag Preferences in the  config\CurrentHTMLTagProfiles.xml
    ''' </summary>
    ''' <param name="RestoreRegistration">True to restore registration otherwise False</param>
    ''' <returns>True if load is successful otherwise False</returns>
    ''' <remarks>
    '''     loaded preferenced replace the content of g_HTMLElementProfiles
    '''     with each call
    ''' </remarks>
    Friend Function LoadTagPreferences(ByVal RestoreRegistration As Boolean) As Boolean
        ' Reads HTML tag layout profiles from config\CurrentHTMLTagProfiles.xml under the add-in
        ' path into g_xmlTagPreferences, then rebuilds g_HTMLElementProfiles from its HTMLTags/Tag
        ' elements. If the file does not exist, the method shows a message and returns False
        ' before the collection is cleared, so earlier profiles remain. A later exception returns
        ' False and keeps whatever profiles were added up to that point.
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadTagPreferences", "")

            Dim FilePath As String = getAddinPath() & "\config\CurrentHTMLTagProfiles.xml"
            If Not System.IO.File.Exists(FilePath) Then
                g_objTrace.LogTrace("File '" & FilePath & "'does not exist")
                MsgBox("File '" & FilePath & "'does not exist. Please contact support. Consult the help file for details")
                Return False
            End If
            g_xmlTagPreferences.Load(FilePath)

            '
            ' clear the content of the collection
            '
            g_HTMLElementProfiles.RemoveAll()

            ' create all Tag profiles collection items
            '
            Dim nodeList As XmlNodeList = g_xmlTagPreferences.SelectNodes("HTMLTags/Tag")
            Dim node As XmlElement

            For Each node In nodeList
                Dim tag As New clsHTMLElementProfile()
                With tag
                    .ElementName = node.GetAttribute("Name")
                    ' Breaks holds four comma-separated numbers, optionally in parentheses.
                    ' "(1,0,0,1)" becomes "1,0,0,1," after stripping and the appended comma, which
                    ' splits into five parts, and pts(0) to pts(3) give Before, InsideStart,
                    ' InsideEnd and After.
                    Dim s As String = node.GetAttribute("Breaks")
                    s = Replace(s, "(", "")
                    s = Replace(s, ")", "")
                    s = Replace(s, "", "")
                    Dim pts() As String = Split(s & ",", ",")
                    ' Fewer than four numbers leaves UBound below 3. That tag is reported and
                    ' skipped, and the load carries on.
                    If (UBound(pts) < 3) Then
                        MsgBox("Invalid line in HTMLTag configuration file " & FilePath & vbCr & _
                        " Element name= " & .ElementName, MsgBoxStyle.Critical)
                    Else
                        .Before = CInt(pts(0))
                        .InsideStart = CInt(pts(1))
                        .InsideEnd = CInt(pts(2))
                        .After = CInt(pts(3))
                        ' Indent and Format are true only for "Y", or "y" under Option Compare
                        ' Text; any other value or a missing attribute gives False.
                        .Indent = node.GetAttribute("IndentContents") = "Y"
                        .Format = node.GetAttribute("FormatContents") = "Y"
                        ' When Add rejects a profile, which the handler treats as a duplicate key,
                        ' that profile is dropped and loading continues with the next tag.
                        Try
                            g_HTMLElementProfiles.Add(tag)
                        Catch ex As Exception
                            ' Duplicate key. Ignore
                        End Try

                    End If

                End With
            Next
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Makes sure both the default and the current options files exist in isolated storage, copying
    ''' them from the install path when absent. It then fills every option group of g_objOptions
    ''' from g_xmlOptions and reads the IDE's indenting settings. With RestoreRegistration True the
    ''' current file is loaded into g_xmlOptions and registration values are read. With False the
    ''' document already in g_xmlOptions is used and registration stays empty. Returns False if
    ''' storage cannot be initialised or any step throws.
    ''' </summary>
    Friend Function LoadOptions(ByVal RestoreRegistration As Boolean) As Boolean
        Dim sDetailedDescription As String = ""
        Dim RetVal As Boolean = True
        Try

            g_objTrace.SetContext(COMPONENT_NAME, "LoadOptions", "")
            '
            ' Loads the options from the file options.xml.
            ' Determine the state of the current file
            Dim currentOptionsFileName As String = ""
            ' Set dividers array length.
            g_objOptions.Dividers = New stDivider(15) {}
            Dim AI As New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo( _
                            System.Reflection.Assembly.GetExecutingAssembly())
            Dim isoSupport As New clsIsolatedStorageSupport
            If isoSupport.Initialse(IO.Path.GetDirectoryName(getOptionsFileNameInIsolatedStorage)) Then
                ' The default file is only copied here if absent; the variable is reassigned to
                ' the current file, which is the one read below.
                currentOptionsFileName = getDefaultOptionsFileNameInIsolatedStorage()
                If Not isoSupport.FileExists(currentOptionsFileName) Then
                    '
                    ' copy source file into isolatedstorage
                    '
                    g_objTrace.LogTrace(String.Format("Copy file '{0}' into Isolated storage", currentOptionsFileName))
                    isoSupport.CopyFile(getDefaultOptionsFilenameInInstalledPath())
                End If
                currentOptionsFileName = getOptionsFileNameInIsolatedStorage()
                If Not isoSupport.FileExists(currentOptionsFileName) Then
                    '
                    ' copy source file into isolatedstorage
                    '
                    g_objTrace.LogTrace(String.Format("Copy file '{0}' into Isolated storage", currentOptionsFileName))
                    isoSupport.CopyFile(getOptionsFilenameInInstalledPath())
                End If
                ' Reset Defaults (False) has already put the default file into g_xmlOptions.
                If RestoreRegistration Then g_xmlOptions = isoSupport.ReadOptions(currentOptionsFileName)

                ' the registration values are kept out of the trace
                Dim xmlTrace As XmlDocument = CType(g_xmlOptions.CloneNode(True), XmlDocument)
                Dim ndeRegistration As XmlNode = xmlTrace.SelectSingleNode("Options/Registration")
                If ndeRegistration IsNot Nothing Then ndeRegistration.ParentNode.RemoveChild(ndeRegistration)
                g_objTrace.LogTrace(xmlTrace.InnerXml)
                RetVal = True
            Else
                g_objTrace.LogTrace("Failed to create isolatedStorage")
                MsgBox(String.Format("{0} maintains its preferences in IsolatedStorage (Containment = User, IsolationLevel= Assembly). You do not have permissions or quota to create files in isolatedstorage. Please your Administration to grant you permissions", "SQLserverPrint 2008"), MsgBoxStyle.Critical)
                RetVal = False
            End If
            If RetVal Then
                With g_objOptions
                    ' Registration fields are cleared before anything is read. A call with
                    ' RestoreRegistration False therefore always leaves them empty, and a True
                    ' call still leaves the three not read below empty.
                    .Registration.RegistrationCode_Basic = ""
                    .Registration.RegistrationCode_CSharp = ""
                    .Registration.RegistrationCode_DeveloperSuite = ""
                    .Registration.RegistrationCode_JSharp = ""
                    .Registration.UpgradeRegistrationCode = ""
                    .Registration.UserName = ""
                End With
                If RestoreRegistration Then
                    Dim Key As String = "Options/Registration"
                    With g_objOptions
                        .Registration.RegistrationCode_DeveloperSuite = _
                            CStr(LoadOption(Key, "RegistrationCode_DeveloperSuite", ""))

                        .Registration.UpgradeRegistrationCode = _
                            CStr(LoadOption(Key, "UpgradeRegistrationCode", ""))


                        ' UserName becomes "Evaluation Copy" when the attribute is missing or
                        ' empty.
                        .Registration.UserName = _
                            CStr(LoadOption(Key, "UserName", "Evaluation Copy"))
                    End With
                End If
                Dim sKey As String = "Options/Culture"
                ' Culture is read first because LoadOption parses every Double option, such as the
                ' margins further down, with this culture.
                g_objOptions.Culture.Name = CStr(LoadOption(sKey, "Name", System.Globalization.CultureInfo.CurrentCulture.Name))
                ''
                '' Options/Indenting/...
                ''
                'Basic
                With g_objOptions
                    sKey = "Options/Indenting/Basic"
                    ' True is a Boolean default, so LoadOption's Boolean branch applies and only a
                    ' stored "0" turns formatting off.
                    .Indenting.Basic.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                'CSharp
                With g_objOptions
                    sKey = "Options/Indenting/CSharp"
                    .Indenting.CSharp.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                'J#
                With g_objOptions
                    sKey = "Options/Indenting/JSharp"
                    .Indenting.JSharp.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                'HTML
                With g_objOptions
                    sKey = "Options/Indenting/HTML"
                    .Indenting.HTML.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                'XML
                With g_objOptions
                    sKey = "Options/Indenting/XML"
                    .Indenting.XML.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                'CSS
                With g_objOptions
                    sKey = "Options/Indenting/CSS"
                    .Indenting.CSS.FormatSourceCode = _
                        CBool(LoadOption(sKey, "FormatSourceCode", True))
                End With

                '' 
                '' Options/Bitmaps
                ''
                sKey = "Options/Bitmaps"
                With g_objOptions
                    ' enFormBitmapsAlignments is one of LoadOption's numeric default types, so
                    ' non-numeric text or a value outside 0 to 4 falls back to ALIGN_CENTER.
                    .Bitmaps.Alignment = _
                        CType(LoadOption(sKey, "Alignment", enFormBitmapsAlignments.ALIGN_CENTER, _
                                         0, 4), _
                                         enFormBitmapsAlignments)
                    .Bitmaps.Directory = _
                        CStr(LoadOption(sKey, "Directory", ""))
                    .Bitmaps.FileExtension = _
                        CStr(LoadOption(sKey, "FileExtension", "GIF"))
                    .Bitmaps.IncludeBitmaps = _
                        CBool(LoadOption(sKey, "IncludeBitmaps", False))
                    .Bitmaps.NewPageAfter = _
                        CBool(LoadOption(sKey, "NewPageAfter", False))
                End With
                ' LoadDivider writes into the array allocated at the start of this method, so
                ' these calls must stay after that allocation.
                Call LoadDivider(enDividers.CLASS_MODULES)
                Call LoadDivider(enDividers.NAMESPACES)
                Call LoadDivider(enDividers.PROCEDURES)
                ''
                '' Options/General
                ''
                sKey = "Options/General"
                With g_objOptions
                    .General.CoverSheetFileName = _
                        CStr(LoadOption(sKey, "CoverSheetFileName", ""))
                    .General.KeepProcLinesTogether = _
                        CBool(LoadOption(sKey, "KeepProcLinesTogether", False))
                    .General.PrintConnections = _
                        CBool(LoadOption(sKey, "PrintConnections", True))
                    .General.PrintComments = _
                        CBool(LoadOption(sKey, "PrintComments", True))
                    .General.PrintGeneratedCode = _
                        CBool(LoadOption(sKey, "PrintGeneratedCode", False))
                    .General.OutputMyProjectItems = _
                        CBool(LoadOption(sKey, "OutputMyProjectItems", True))
                    ' The default is passed as the Integer 2, which still takes LoadOption's
                    ' numeric branch; the -1 limits mean no range check.
                    .General.PrintProcedureIndex = _
                        CType(LoadOption(sKey, "PrintProcedureIndex", 2, _
                        -1, -1), enPrintProcedureIndex)
                    .General.PrintTOC = _
                        CBool(LoadOption(sKey, "PrintTOC", True))
                    .General.PrintWhat = _
                        CType(LoadOption(sKey, "PrintWhat", enPrintWhat.pwCurrentNamespace, _
                        -1, -1), enPrintWhat)
                    .General.WatermarkBitmapFile = _
                        CStr(LoadOption(sKey, "WatermarkBitmapFile", ""))
                    ' The string default "0" sends these through LoadOption's string branch. The
                    ' stored text comes back raw and CBool converts it, so "1" or "True" gives
                    ' True and a missing value gives False.
                    .General.UseEditorFonts = _
                        CBool(LoadOption(sKey, "UseEditorFonts", "0"))
                    .General.SynchroniseWithEditorFonts = _
                        CBool(LoadOption(sKey, "SynchroniseWithEditorFonts", "0"))
                    .General.HideASPNETFontItems = _
                        CBool(LoadOption(sKey, "HideASPNETFontItems", "0"))
                    .General.OutputCodeInClosedOutlines = _
                       CBool(LoadOption(sKey, "OutputCodeInClosedOutlines", "0"))
                    ' An Integer default of 0 takes the numeric branch, and CBool then turns any
                    ' non-zero number into True.
                    .General.PrintCoversheet = _
                        CBool(LoadOption(sKey, "PrintCoversheet", 0))
                    .General.PreviewLanguage = _
                        CType(LoadOption(sKey, "PreviewLanguage", enSupportedLanguages.BASIC, _
                        -1, -1), enSupportedLanguages)

                    .General.PrintWatermark = _
                       CBool(LoadOption(sKey, "PrintWatermark", 0))

                    ' Replace semicolon with crlf. Semicolon used in config file for portability
                    Dim s As String = CStr(LoadOption(sKey, "ExcludeFiles", ""))
                    ' vbNewLine is CR LF, so the list round-trips with SaveOptions, which turns CR
                    ' into ";" and drops LF.
                    .General.ExcludeFiles = s.Replace(";", vbNewLine)
                End With


                ' Load the  options:
                LoadFonts()
                ' LoadFonts runs first so the font objects exist. The editor load overwrites only
                ' fonts whose names match an editor item and leaves the rest as read from the
                ' file.
                If g_objOptions.General.UseEditorFonts Then
                    ' to maintain backward compatibility, if we are using  the editor settings, then
                    ' these are not persisted to the config file. However in order to ensure that
                    ' fonts objects are correctly populated and used during preview, will first set the fonts
                    g_objOptions.LoadEditorFontsAndColors()

                End If


                ''
                '' Options/Lines
                ''
                sKey = "Options/Lines"
                With g_objOptions
                    .Lines.Thickness = _
                        CShort(LoadOption(sKey, "Thickness", 1, -1, -1))
                    Dim sc As String = _
                        CStr(LoadOption(sKey, "Color", "LightSeaGreen", -1, -1))
                    ' Same three- or four-part colour parsing as LoadDivider: a four-part value
                    ' drops its first number and is built opaque.
                    If Includes(sc, ",") Then
                        Dim sa As String() = Split(sc, ",", , CompareMethod.Text)
                        If UBound(sa) = 2 Then
                            .Lines.Color = _
                                System.Drawing.Color.FromArgb(CByte(sa(0)), CByte(sa(1)), CByte(sa(2)))
                        Else
                            .Lines.Color = _
                               System.Drawing.Color.FromArgb(CByte(sa(1)), CByte(sa(2)), CByte(sa(3)))
                        End If
                    Else
                        .Lines.Color = Color.FromName(sc)
                    End If
                End With


                ''
                '' Options/LineNumbers
                ''
                sKey = "Options/LineNumbers"
                With g_objOptions
                    .LineNumbers.LineStep = _
                        CInt(LoadOption(sKey, "Step", 1, 1, 100))
                    .LineNumbers.Required = _
                        CBool(LoadOption(sKey, "Print", True))
                    .LineNumbers.Reset = _
                        CBool(LoadOption(sKey, "Reset", False))
                    ' A ResetOn value outside 0 to 5 falls back to RESET_LINE_NUMBER__NEVER.
                    .LineNumbers.ResetOn = _
                        CType(LoadOption(sKey, "ResetOn", enResetLineNumber.RESET_LINE_NUMBER__NEVER, _
                        0, 5) _
                                            , enResetLineNumber)
                End With

                ''
                '' Options/PageLayout
                ''
                sKey = "Options/PageLayout"
                With g_objOptions
                    ' Only 0 maps to portrait; any other stored number gives landscape.
                    Dim iOrientation As Integer = CInt(LoadOption(sKey, "Orientation", PageOrientationSettings.orPortrait, 0, 1))
                    If iOrientation = 0 Then
                        .PageLayout.Orientation = PageOrientationSettings.orPortrait
                    Else
                        .PageLayout.Orientation = PageOrientationSettings.orLandscape
                    End If
                End With


                ''
                '' Options/PageLayout/HeaderCodes
                ''
                sKey = "Options/PageLayout/HeaderCodes"
                With g_objOptions.PageLayout.HeaderCodes
                    .Center = CStr(LoadOption(sKey, "Center", "{Blank}"))
                    .Left = CStr(LoadOption(sKey, "Left", "{Project Name}"))
                    .Right = CStr(LoadOption(sKey, "Right", "{ProjectItem Name}"))
                End With

                ''
                '' Options/PageLayout/FooterCodes
                ''
                sKey = "Options/PageLayout/FooterCodes"
                With g_objOptions.PageLayout.FooterCodes
                    .Center = CStr(LoadOption(sKey, "Center", "{Blank}"))
                    .Left = CStr(LoadOption(sKey, "Left", "{Project Name}"))
                    .Right = CStr(LoadOption(sKey, "Right", "{ProjectItem Name}"))
                End With

                ''
                '' Options/PageLayout/Margins
                ''
                sKey = "Options/PageLayout/Margins"
                Dim dMargin As Double
                Dim dMarginMax As Double
                ' Defaults come from the measuring system already in memory, before
                ' MeasuringSystem is read again below. "cm" in any case gives 1 and any other
                ' value gives 0.5.
                With g_objOptions.PageLayout.Margins
                    If .MeasuringSystem = "cm" Then
                        dMargin = 1
                        dMarginMax = 5
                    Else
                        dMargin = 0.5
                        dMarginMax = 3
                    End If

                    Dim ci As New System.Globalization.CultureInfo(g_objOptions.Culture.Name)
                    .MeasuringSystem = CStr(LoadOption(sKey, "MeasuringSystem", "in"))
                    ' A Double default sends these through LoadOption's Double branch, which
                    ' parses with the saved culture; CDec then converts the result.
                    .Bottom = CDec(LoadOption(sKey, "Bottom", dMargin, CLng(dMarginMax)))
                    .Left = CDec(LoadOption(sKey, "Left", dMargin, CLng(dMarginMax)))
                    .Top = CDec(LoadOption(sKey, "Top", dMargin, CLng(dMarginMax)))
                    .Right = CDec(LoadOption(sKey, "Right", dMargin, CLng(dMarginMax)))
                End With

                ''
                '' Options/Preview
                ''
                sKey = "Options/Preview"
                With g_objOptions.Preview
                    ' The window position and size stay as one comma-separated string, defaulting
                    ' to "0,0,400,500".
                    .WindowCoordinates = CStr(LoadOption(sKey, "WindowCoordinates", "0,0,400,500"))
                    .ZoomMode = CType(LoadOption(sKey, "ZoomMode", CType(3, C1.Win.C1Preview.ZoomModeEnum), _
                                            0, 4), _
                                            C1.Win.C1Preview.ZoomModeEnum)
                End With


                ''
                '' Options/Printer
                ''
                sKey = "Options/Printer"
                With g_objOptions
                    .Printer.ColorMode = _
                        CBool(LoadOption(sKey, "ColorMode", True))

                    ' The default is a single space that Trim reduces to empty. With no saved
                    ' device, that empty name matches no installed printer and the system default
                    ' is used.
                    Dim sDevice As String = Trim(CStr(LoadOption(sKey, "Device", " ")))

                    ' A new PrintDocument's PrinterSettings start on the system default printer,
                    ' whose name is the fallback below.
                    Dim objPrinterDocument As New System.Drawing.Printing.PrintDocument()
                    Dim strSystemDefaultPrinterName As String = objPrinterDocument.PrinterSettings.PrinterName
                    Dim blnPrinterFound As Boolean = False

                    ' Check that the saved printer is still installed.
                    ' If the printer is not installed the system default printer is used

                    For Each strPrinterName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                        ' Under Option Compare Text this name comparison ignores case.
                        If strPrinterName = sDevice Then
                            ' If here, then we found the printer.
                            .Printer.Device = sDevice
                            blnPrinterFound = True
                            Exit For
                        End If
                    Next
                    ' If here, then the printer was not found, go back to the system default.
                    If Not blnPrinterFound Then
                        .Printer.Device = strSystemDefaultPrinterName
                    End If

                    ' The PaperBin values depend on the printer that has been set, so they are not restored.
                    .Printer.PaperSize = CType( _
                        LoadOption(sKey, "PaperSize", _
                                   Printing.PaperKind.A3, 0, 255), Printing.PaperKind)
                    .Printer.LineSpacing = CInt(LoadOption(sKey, "LineSpacing", 100))
                    .Printer.PrintQuality = CType(LoadOption(sKey, "PrintQuality", Printing.PrinterResolutionKind.Medium), Printing.PrinterResolutionKind)
                    .Printer.ScaleOutput = CShort(LoadOption(sKey, "ScaleOutput", 100))
                End With


                ''
                '' Options/Toolbar
                ''
                sKey = "Options/Toolbar"
                With g_objOptions.Toolbar
                    .Create = CBool(LoadOption(sKey, "Create", False))
                    ' Index falls back to 2 outside 0 to 5; Left, Position and Top accept any
                    ' integer.
                    .Index = CInt(LoadOption(sKey, "Index", 2, 0, 5))
                    .Left = CInt(LoadOption(sKey, "Left", 0, -1, -1))
                    .Position = CInt(LoadOption(sKey, "Position", 1, -1, -1))
                    .Top = CInt(LoadOption(sKey, "Top", 25, -1, -1))
                    .Visible = CBool(LoadOption(sKey, "Visible", False))
                End With

                ' In the Macros IDE only the Basic fields are set. The other languages' cached
                ' fields keep their earlier values, or zero if they were never read.
                If IsMacrosIDE() Then
                    ' The Macros IDE does not persist TextEditor indent language properties
                    ' it is probably safe to use the defaults
                    _BasicTabSize = 2
                    _BasicIndentSize = 2
                    _BasicIndentStyle = EnvDTE.vsIndentStyle.vsIndentStyleDefault
                Else
                    ' Load current IDE Options for indenting
                    ' (we do not override IDE settings with defaults
                    _CSharpTabSize = getTextEditorProperty("CSharp", "TabSize", CStr(2))
                    _CSharpIndentSize = getTextEditorProperty("CSharp", "IndentSize", CStr(2))
                    _CSharpIndentStyle = getTextEditorProperty("CSharp", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                    ' The J# fields take their values from the CSharp editor page.
                    _JSharpTabSize = getTextEditorProperty("CSharp", "TabSize", CStr(2))
                    _JSharpIndentSize = getTextEditorProperty("CSharp", "IndentSize", CStr(2))
                    _JSharpIndentStyle = getTextEditorProperty("CSharp", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                    _BasicTabSize = getTextEditorProperty("Basic", "TabSize", CStr(2))
                    _BasicIndentSize = getTextEditorProperty("Basic", "IndentSize", CStr(2))
                    _BasicIndentStyle = getTextEditorProperty("Basic", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                    _CSSTabSize = getTextEditorProperty("CSS", "TabSize", CStr(2))
                    _CSSIndentSize = getTextEditorProperty("CSS", "IndentSize", CStr(2))
                    _CSSIndentStyle = getTextEditorProperty("CSS", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                    _HTMLTabSize = getTextEditorProperty("HTML", "TabSize", CStr(2))
                    _HTMLIndentSize = getTextEditorProperty("HTML", "IndentSize", CStr(2))
                    _HTMLIndentStyle = getTextEditorProperty("HTML", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                    _XMLTabSize = getTextEditorProperty("XML", "TabSize", CStr(2))
                    _XMLIndentSize = getTextEditorProperty("XML", "IndentSize", CStr(2))
                    _XMLIndentStyle = getTextEditorProperty("XML", "IndentStyle", CStr(EnvDTE.vsIndentStyle.vsIndentStyleSmart))

                End If
            End If
            Return RetVal
        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
            Return False
        End Try

    End Function
#Region "Language Preference INdenting Options"

    ''' <summary>
    ''' Returns the cached IDE value when Basic is installed, otherwise vsIndentStyleSmart. The
    ''' setter writes to the IDE's TextEditor/Basic page without touching the cached field, so the
    ''' getter shows the new style only after LoadOptions runs again.
    ''' </summary>
    Friend Property BasicIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.Basic) Then
                Return CType(_BasicIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "Basic").Item("IndentStyle").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached Basic tab size when Basic is installed, otherwise 2. Setting it changes only the IDE
    ''' option.
    ''' </summary>
    Friend Property BasicTabSize() As Integer
        Get
            If (g_InstalledLanguages.Basic) Then
                Return CInt(_BasicTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "Basic").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached C# tab size when C# is installed, otherwise 2. The setter writes to the IDE's CSharp
    ''' page.
    ''' </summary>
    Friend Property CSharpTabSize() As Integer
        Get
            If (g_InstalledLanguages.CSharp) Then
                Return CInt(_CSharpTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "CSharp").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter targets the "Visual JSharp" page, while the getter returns the cached field that
    ''' LoadOptions fills from the CSharp page.
    ''' </summary>
    Friend Property JSharpTabSize() As Integer
        Get
            If (g_InstalledLanguages.JSharp) Then
                Return CInt(_JSharpTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "Visual JSharp").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached HTML tab size when HTML is installed, otherwise 2.
    ''' </summary>
    Friend Property HTMLTabSize() As Integer
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CInt(_HTMLTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "HTML").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached XML tab size when XML is installed, otherwise 2. The setter writes to the IDE's XML
    ''' page.
    ''' </summary>
    Friend Property XMLTabSize() As Integer
        Get
            If (g_InstalledLanguages.XML) Then
                Return CInt(_XMLTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "XML").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' CSS availability is judged by the HTML installed flag; without it the tab size is 2.
    ''' </summary>
    Friend Property CSSTabSize() As Integer
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CInt(_CSSTabSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "CSS").Item("TabSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached HTML indent size when HTML is installed, otherwise 2.
    ''' </summary>
    Friend Property HTMLIndentSize() As Integer
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CInt(_HTMLIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "HTML").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached XML indent size when XML is installed, otherwise 2.
    ''' </summary>
    Friend Property XMLIndentSize() As Integer
        Get
            If (g_InstalledLanguages.XML) Then
                Return CInt(_XMLIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "XML").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached Basic indent size when Basic is installed, otherwise 2. In the Macros IDE,
    ''' LoadOptions sets this cache to 2 directly.
    ''' </summary>
    Friend Property BasicIndentSize() As Integer
        Get
            If (g_InstalledLanguages.Basic) Then
                Return CInt(_BasicIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "Basic").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached C# indent size when C# is installed, otherwise 2.
    ''' </summary>
    Friend Property CSharpIndentSize() As Integer
        Get
            If (g_InstalledLanguages.CSharp) Then
                Return CInt(_CSharpIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "CSharp").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached C# indent style when C# is installed, otherwise vsIndentStyleSmart. The integer field
    ''' is cast back to the enum.
    ''' </summary>
    Friend Property CSharpIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.CSharp) Then
                Return CType(_CSharpIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "CSharp").Item("IndentStyle").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached J# indent size when J# is installed, otherwise 2. The setter writes to the "Visual
    ''' JSharp" page.
    ''' </summary>
    Friend Property JSharpIndentSize() As Integer
        Get
            If (g_InstalledLanguages.JSharp) Then
                Return CInt(_JSharpIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "Visual JSharp").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached J# indent style when J# is installed, otherwise vsIndentStyleSmart.
    ''' </summary>
    Friend Property JSharpIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.JSharp) Then
                Return CType(_JSharpIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "Visual JSharp").Item("IndentStyle").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached HTML indent style when HTML is installed, otherwise vsIndentStyleSmart.
    ''' </summary>
    Friend Property HTMLIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CType(_HTMLIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "HTML").Item("IndentStyle").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Cached XML indent style when XML is installed, otherwise vsIndentStyleSmart.
    ''' </summary>
    Friend Property XMLIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.XML) Then
                Return CType(_XMLIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "XML").Item("IndentStyle").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the CSS tab size, this is gated by the HTML installed flag and is 2 without it.
    ''' </summary>
    Friend Property CSSIndentSize() As Integer
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CInt(_CSSIndentSize)
            Else
                Return 2
            End If
        End Get
        Set(ByVal Value As Integer)
            g_objDTE.Properties("TextEditor", "CSS").Item("IndentSize").Value = Value
        End Set
    End Property

    ''' <summary>
    ''' CSS indent style is gated by the HTML installed flag and is vsIndentStyleSmart without it.
    ''' </summary>
    Friend Property CSSIndentStyle() As EnvDTE.vsIndentStyle
        Get
            If (g_InstalledLanguages.HTML) Then
                Return CType(_CSSIndentStyle, EnvDTE.vsIndentStyle)
            Else
                Return EnvDTE.vsIndentStyle.vsIndentStyleSmart
            End If
        End Get
        Set(ByVal Value As EnvDTE.vsIndentStyle)
            g_objDTE.Properties("TextEditor", "CSS").Item("IndentStyle").Value = Value
        End Set
    End Property

    '
    '   These values are applied from Text Editor.
    '
    Friend ReadOnly Property ShowBasicLineNumbers() As Boolean
        Get
            ' Unlike the indent properties, the line-number flags are read from the IDE on every
            ' call. When the language is not installed the answer is True.
            If (g_InstalledLanguages.Basic) Then
                Return CBool(g_objDTE.Properties("TextEditor", "Basic").Item("ShowLineNumbers").Value)
            Else
                Return True
            End If
        End Get
    End Property

    Friend ReadOnly Property ShowCSharpLineNumbers() As Boolean
        Get
            If (g_InstalledLanguages.CSharp) Then
                Return CBool(g_objDTE.Properties("TextEditor", "CSharp").Item("ShowLineNumbers").Value)
            Else
                Return True
            End If
        End Get
    End Property

    Friend ReadOnly Property ShowJSharpLineNumbers() As Boolean
        Get
            If (g_InstalledLanguages.JSharp) Then
                Return CBool(g_objDTE.Properties("TextEditor", "Visual JSharp").Item("ShowLineNumbers").Value)
            Else
                Return True
            End If
        End Get
    End Property

#End Region

#Region "Object Load Font"
    ''' <summary>
    '''     gets all the editor text properties Fontsandcolors and copies the value to the
    '''     current fonts object
    ''' </summary>
    ''' <remarks>
    '''     does not change the fonts objectname which is not available from here anyway
    ''' </remarks>
    Friend Sub LoadEditorFontsAndColors()
        ' Copies the editor's single font family and size into every local font whose name matches
        ' an editor colourable item, together with that item's foreground and bold flag; italic
        ' and underline are always cleared. The editor's "Plain Text" item is matched to the local
        ' "Text" font. Local fonts with no matching item stay as they were. A missing family or
        ' size property stops the method with a message before any font changes.
        Dim sDetailedDescription As String = ""
        If g_objDTE Is Nothing Then
            Exit Sub
        End If
        Dim oProperties As Properties = g_objDTE.Properties("FontsAndColors", "TextEditor")
        If oProperties Is Nothing Then
            MsgBox("Failure to determine Fonts and colors for the IDE Text Editor", MsgBoxStyle.Exclamation)
        Else
            Dim PropertyFontFamily As [Property] = CType(oProperties.Item("FontFamily"), [Property])
            If PropertyFontFamily Is Nothing Then
                MsgBox("Failure to determine FontFamily for the IDE Text Editor", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim PropertyFontSize As [Property] = CType(oProperties.Item("FontSize"), [Property])
            If PropertyFontSize Is Nothing Then
                MsgBox("Failure to determine FontSize for the IDE Text Editor", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Try
                g_objTrace.SetContext(COMPONENT_NAME, "LoadEditorFontsAndColors", "")
                g_objTrace.Context = "Get Property for item 'FontsAndColorsItems'"
                Dim prFontsAndColorsItems As [Property] = CType(oProperties.Item("FontsAndColorsItems"), [Property])
                If oProperties Is Nothing Then
                    MsgBox("Failure to determine Fonts and colors for the IDE Text Editor", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                g_objTrace.Context = "Get clrItems Object from the property"
                Dim clrItems As FontsAndColorsItems = CType(prFontsAndColorsItems.Object, FontsAndColorsItems)
                If clrItems Is Nothing Then
                    MsgBox("Failure to determine items of Fonts and colors for the IDE Text Editor", MsgBoxStyle.Exclamation)
                Else
                    For Each clrItem As ColorableItems In clrItems
                        If clrItem IsNot Nothing Then
                            Dim FontName As String = clrItem.Name
                            If FontName = "Plain Text" Then FontName = "Text"

                            g_objTrace.Context = "Get the Font Object for font name '" & FontName & "'"
                            Dim LocalFont As clsFont = g_objOptions.Fonts.Font(FontName)
                            ' String.Equals is ordinal and case-sensitive, so a font returned by
                            ' the lookup whose FontFor differs even in case is left unchanged.
                            If (Not LocalFont Is Nothing) AndAlso FontName.Equals(LocalFont.FontFor) Then
                                g_objTrace.Context = "  >> Set Font object for font '" & FontName & "'"
                                With LocalFont
                                    .Name = CStr(PropertyFontFamily.Value)
                                    .Size = CInt(PropertyFontSize.Value)
                                    g_objTrace.Context = "  >> Set Font foreground color"
                                    ' Foreground is kept as the text form of the IDE's colour
                                    ' value, which is the string form SaveFonts writes and
                                    ' LoadStyles passes to TranslateColor.
                                    .Foreground = CStr(clrItem.Foreground)
                                    .Bold = clrItem.Bold
                                    .Italic = False
                                    .Underline = False
                                End With
                            End If
                        End If
                    Next

                End If
            Catch ex As Exception
                ShowError(ex, sDetailedDescription)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' ToOle packs the colour with red in the low byte, then green, then blue, and no alpha.
    ''' Reinterpreting the Integer's bytes as UInt32 keeps the bits, so Color.Red gives 255 and
    ''' Color.Blue gives 16711680.
    ''' </summary>
    Public Function ColorToUint32(ByVal C As System.Drawing.Color) As UInt32
        Dim i As Integer = System.Drawing.ColorTranslator.ToOle(C)
        Dim B As Byte() = System.BitConverter.GetBytes(i)
        Return System.BitConverter.ToUInt32(B, 0)
    End Function

    ''' <summary>
    ''' Walks the editor's colourable items and converts each item's foreground text through
    ''' ColorConverter and then ColorTranslator.ToWin32.
    ''' </summary>
    Public Sub DumpFontsAndColors()

        Dim oProperties As Properties = g_objDTE.Properties("FontsAndColors", "TextEditor")

        Dim prFontsAndColorsItems As [Property] = CType(oProperties.Item("FontsAndColorsItems"), [Property])
        Dim PropertyFontFamily As [Property] = CType(oProperties.Item("FontFamily"), [Property])
        Dim PropertyFontSize As [Property] = CType(oProperties.Item("FontSize"), [Property])
        Dim PropertyFontCharacterSet As [Property] = CType(oProperties.Item("FontCharacterSet"), [Property])


        Dim clrItems As FontsAndColorsItems = CType(prFontsAndColorsItems.Object, FontsAndColorsItems)
        Dim sline As String = ""
        For Each clrItem As ColorableItems In clrItems
            Dim cls As New ColorConverter()

            Dim foreColor As System.Drawing.Color = CType( _
                        cls.ConvertFromString(clrItem.Foreground.ToString), System.Drawing.Color)
            Dim foreColor1 As String = CStr(System.Drawing.ColorTranslator.ToWin32(foreColor))
            sline &= vbNewLine
        Next
    End Sub

#End Region

#Region "Options Object Load Font"
    ''' <summary>
    ''' Rebuilds g_objOptions.Fonts from scratch from each Options/Fonts/Font element. Id and
    ''' FontSize are parsed as integers; Bold, Italic and Underline are true unless "0";
    ''' IndividuallySet is true only for "1". Every attribute read must be present. A missing one
    ''' throws, ShowError reports it, and only the fonts added before it remain, because the
    ''' collection was already emptied.
    ''' </summary>
    Friend Sub LoadFonts()
        Dim sDetailedDescription As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, "LoadFont", "")

            Dim oProperties As Properties = g_objDTE.Properties("FontsAndColors", "TextEditor")
            Dim prFontsAndColorsItems As [Property] = CType(oProperties.Item("FontsAndColorsItems"), [Property])

            '
            '   reload all fonts from config file
            '
            Dim ndeListFonts As XmlNodeList = g_xmlOptions.SelectNodes("Options/Fonts/Font")
            Dim ndeFont As XmlNode
            g_objOptions.Fonts.RemoveAll()
            For Each ndeFont In ndeListFonts

                Dim prFontsAndColorsItems1 As [Property] = g_objDTE.Properties("FontsAndColors", "TextEditor").Item("FontsAndColorsItems")
                ' Spaces in Name are replaced by underscores before Add, so a name like "Line
                ' Numbers" is stored as "Line_Numbers".
                Dim FontName As String = CStr(ndeFont.Attributes.GetNamedItem("Name").Value)
                Dim C As Integer = CInt(ndeFont.Attributes.GetNamedItem("Id").Value)
                Dim FontDisplayName As String = CStr(ndeFont.Attributes.GetNamedItem("DisplayName").Value)

                Dim FontNameText As String = CStr(ndeFont.Attributes.GetNamedItem("FontName").Value)
                Dim FontNameSize As String = CStr(ndeFont.Attributes.GetNamedItem("FontSize").Value)
                Dim _Foreground As String = CStr(ndeFont.Attributes.GetNamedItem("Foreground").Value)
                Dim _Background As String = CStr(ndeFont.Attributes.GetNamedItem("Background").Value)
                Dim Bold As String = CStr(ndeFont.Attributes.GetNamedItem("Bold").Value)
                Dim Italic As String = CStr(ndeFont.Attributes.GetNamedItem("Italic").Value)
                Dim Underline As String = CStr(ndeFont.Attributes.GetNamedItem("Underline").Value)
                Dim IndividuallySet As String = CStr(ndeFont.Attributes.GetNamedItem("IndividuallySet").Value)
                ' ASPNETFont is parsed with CBool and compared with CBool("1"), which is True, so
                ' the flag passed to Add equals the parsed value.
                Dim ASPNETFont As Boolean = CBool(ndeFont.Attributes.GetNamedItem("ASPNETFont").Value)

                g_objOptions.Fonts.Add( _
                    FontName.Replace(" ", "_"), C, FontDisplayName, FontNameText, Integer.Parse(FontNameSize), _
                    _Foreground, _Background, Bold <> "0", Italic <> "0", Underline <> "0", IndividuallySet = "1", _
                    ASPNETFont = CBool("1"))
            Next


        Catch ex As Exception
            ShowError(ex, sDetailedDescription)
        End Try
    End Sub
#End Region

End Class
