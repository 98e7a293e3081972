Option Compare Text
Option Strict Off
Option Explicit On

Imports VSNETcodePrint2008.Main
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Imports System.Security.Cryptography
''' <summary>
''' Keys take the form "Sheet.ID", for example "Common.M12", and each value is a Message. Option
''' Compare Text makes string comparisons and Select Case here ignore case, but dictionary key
''' lookup still matches case exactly.
''' </summary>
Friend Class clsLanguageSupport
    Inherits System.Collections.DictionaryBase
    ' Each element of the class is a Message in different languages
    Friend Structure Message
        Dim ID As String          'Message ID
        Dim English As String          'English message
        Dim French As String           'French message
        Dim German As String           'German message
        Dim Italian As String          'Italian message
    End Structure
    Private COMPONENT_NAME As String = "clsLanguageSupport"
    Dim m_cnn As OleDbConnection
    Dim m_CommonLoaded As Boolean
    Dim m_culture As String
    Public Sub New()
        MyBase.New
    End Sub
    Public Function Contains(ByVal ID As String) As Boolean
        ' When the key is absent the function returns its default value, False.
        If Me.Dictionary.Contains(ID) Then
            Return Me.Dictionary.Contains(ID)
        End If
    End Function

    ''' <summary>
    ''' Common messages are keyed "Common.M" followed by the enum's integer value.
    ''' </summary>
    Friend Function getCommonMessageText(ByVal id As enCommonMessages, ByVal ParamArray args() As Object) As String
        ' Translate the enumerated common message constant into a string
        ' and call the common message retrieval function. Arguments are 
        ' sent on the call as required by each message.
        Dim msg As String = getMessage("Common.M" & CInt(id), m_culture)
        ' An empty argument list gives UBound -1, so the loop is skipped. The 1-based "%n" and
        ' 0-based "{n}" placeholders take the same argument: args(0) fills both "%1" and "{0}".
        For i As Integer = 0 To UBound(args)
            Dim stArg As String
            If IsNumeric(args(i)) Then
                ' Numbers, including numeric strings, lose grouping and decimals and are rounded,
                ' so 1234.6 becomes "1235".
                stArg = Format(args(i), "#########0") 'force the number to a string that fits our needs
            Else
                stArg = args(i)
            End If
            msg = Replace(msg, "%" & (i + 1), stArg, , , CompareMethod.Text)
            msg = Replace(msg, "{" & i & "}", stArg, , , CompareMethod.Text) 'Support .Net's parameter format of {0} {1} etc.. 
        Next
        ' Only a "\n" with a space on each side becomes a line break.
        msg = Replace(msg, " \n ", vbCrLf)
        Return msg.Trim
    End Function

    Public Function getCommonMessageText(ByVal ID As String) As String
        Return getMessage("Common." & ID, m_culture)
    End Function

    Public Function getMessageForControl(ByVal ControlName As String, ByVal ID As String) As String
        ' Only ID is trimmed, not ControlName.
        Return getMessage(ControlName & "." & ID.Trim, m_culture)
    End Function

    Public Function getMessage(ByVal ID As String) As String
        Return getMessage("Common." & ID.Trim, m_culture)
    End Function

    ' return a message with the languageID specified 
    Public Function getMessage(ByVal ID As String, ByVal CultureName As String) As String
        Const COMPONENT_METHOD As String = "getMessage" 'compnt & v_sMethodName
        Dim sReturnMsg As String = ""
        Dim msg As Message
        Dim procname As String = "" 'SharedComponents
        Try
            g_objTrace.SetContext(COMPONENT_NAME, COMPONENT_METHOD, "")
            If (Contains(ID.Trim)) Then
                g_objTrace.LogTrace("get stMessage")
                msg = CType(Me.Dictionary(ID.Trim), Message)
                ' Only the first two letters of a regional name are used, so "fr-CA" selects
                ' French. Any code not listed falls back to English.
                If (CultureName.IndexOf("-") > 0) Then
                    CultureName = CultureName.Substring(0, 2)
                End If
                Select Case CultureName
                    Case "fr"
                        sReturnMsg = msg.French
                    Case "en"
                        sReturnMsg = msg.English
                    Case "gr", "de"
                        sReturnMsg = msg.German
                    Case "it"
                        sReturnMsg = msg.Italian
                    Case Else
                        sReturnMsg = msg.English
                End Select
                g_objTrace.LogTrace("check if message is blank")
                ' A translation left empty in the sheet falls back to English.
                If sReturnMsg.Equals("") Then
                    sReturnMsg = msg.English
                End If
            Else
                ' An unknown ID is written to the sheet named by the text before the first dot.
                ' English is set to "???" and the other languages to blanks, so the ID shows up
                ' for translation. Only the text between the first and second dot is stored as the
                ' ID. The caller receives a single space, which trims to empty.
                Dim cmd As New OleDb.OleDbCommand
                g_objTrace.LogTrace("Add message to file")
                Dim sFile As String = IO.Path.Combine(My.Application.Info.DirectoryPath, "config\LanguageTexts.xls")
                'Create the data connection
                m_cnn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile & ";Extended Properties=""Excel 8.0;HDR=YES;""")
                Try
                    m_cnn.Open()
                    Dim parts As String() = ID.Split(".")
                    ' isLoaded is only probed by LoadMessages and is never inserted. A sheet
                    ' counts as loaded only when it holds an isLoaded row with non-blank text.
                    If (parts(1) <> "isLoaded") Then
                        cmd.Connection = m_cnn
                        cmd.CommandText = "INSERT INTO [" & parts(0).Trim & "$] (ID, English,German,French,Italian) values (?, '???',' ',' ',' ')"
                        cmd.Parameters.AddWithValue("ID", parts(1).Trim)
                        cmd.ExecuteNonQuery()
                        m_cnn.Close()
                    End If
                Catch ex As Exception
                    MsgBox("Failure to open mesage text file. Please contact support at www.vendor-support.example" & vbCrLf & " Error: " & ex.Message, MsgBoxStyle.Critical)
                    sReturnMsg = "^Abort^"
                    g_fCancelPrinting = True
                Finally
                    m_cnn.Close()
                End Try
                sReturnMsg = " "
            End If
            g_objTrace.LogTrace("exit get stMessage")
        Catch excError As Exception
            ShowError(excError, procname)
        End Try
        Return sReturnMsg
    End Function
    Public Function Keys() As System.Collections.ICollection
        Return (Me.Dictionary.Keys)
    End Function

    ''' <summary>
    '''  This function sets up the controls messages for 
    ''' this control. All high level messages say like 
    ''' "Printing Message" are also loaded in the common language
    ''' .hmsg file. If Control Code tracking is turned on then this 
    ''' will also dump all of the controls messages.
    ''' </summary>
    ''' <param name="Name"></param>
    ''' <param name="ctlLoad"></param>
    ''' <param name="Recursing"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' 1. The OptionText attribute is setup to turn on text compare for the 
    '''    this class. It will be set back to default for all other files.
    ''' </remarks>
    ''' <history>
    ''' 3/29/2006	Created
    ''' </history>
    Friend Function LoadFormControls(ByVal Name As String, ByVal ctlLoad As System.Windows.Forms.Control, Optional ByVal Recursing As Boolean = False) As Boolean
        Const COMPONENT_METHOD As String = "LoadFormControls" 'compnt & v_sMethodName
        Dim ctl As Control
        Dim ControlText As String
        Dim sControl As String = ""
        Dim sText As String = ""
        Dim procname As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, COMPONENT_METHOD, "")
            ' Child containers are walked with Recursing set, so the sheet is not reloaded for
            ' each of them.
            If Not Recursing Then
                LoadMessages(Name)
            End If
            If g_fCancelPrinting Then
                Return False
            End If
            For Each ctl In ctlLoad.Controls
                'Labels for Duplicate Printout Does Not translate and Remove System Variable Does not show properly.
                sControl = ctl.Name
                Dim bDontReplace As Boolean = False
                ' Controls without a name are skipped together with their children.
                If sControl <> "" Then
                    ControlText = ""
                    Select Case VB.TypeName(ctl)
                        ' These types get no lookup and keep their current text.
                        Case "AxVSPrinter", "CheckedListBox", "ColorPicker", "ComboBox", "ctrlDecimal", "ListBox", "ToolBar"
                            bDontReplace = True
                        Case "NumericUpDown", "PictureBox", "SplitterPanel", "TreeView", "TabControl", "SplitContainer", "StatusBar"
                            bDontReplace = True
                        Case Else

                    End Select
                    If Not bDontReplace Then 'Screen does not open if message looks like a date or number.
                        ' A named control with no row in the sheet gets one added under its name
                        ' and receives a single space.
                        ControlText = getMessageForControl(Name, sControl)
                    End If
                    'Add support to load text into the screen controls
                    Try
                        ' A failure while setting Text is swallowed so that one control cannot
                        ' stop the rest.
                        g_objTrace.LogTrace(Name & "." & ctl.Name & "=" & ControlText)
                        If Not bDontReplace Then ctl.Text = ControlText
                    Catch ex1 As Exception

                    End Try
                    If ctl.Controls.Count > 0 Then
                        LoadFormControls(Name, ctl, True)
                    End If
                End If
            Next
        Catch excError As Exception
            ShowError(excError, sText)
        End Try
        ' The result is False only when printing was cancelled. Other errors are reported and
        ' still return True.
        Return (True)
    End Function

    ''' <summary>
    ''' Load all messages from a give table
    ''' from the excel sheet
    ''' </summary>
    ''' <param name="thisTable"></param>
    ''' <returns></returns>
    Private Function LoadMessagesUsingTable(ByVal thisTable As System.Data.DataTable) As Boolean
        Const COMPONENT_METHOD As String = "LoadMessagesUsingTable" 'compnt & v_sMethodName
        Dim ID As String = ""
        Dim sMsg As String = ""
        Dim myRow As System.Data.DataRow
        Dim English As String
        Dim FrenchText As String
        Dim GermanText As String
        Dim ItalianText As String
        Dim procname As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, COMPONENT_METHOD, "")
            For Each myRow In thisTable.Rows
                ' Rows with no ID are ignored. The first row for a key wins, and later ones are
                ' only logged.
                If Not IsDBNull(myRow("ID")) Then
                    ID = myRow("ID").trim
                    sMsg = thisTable.TableName & "." & ID
                    If Contains(sMsg) Then
                        g_objTrace.LogTrace("Duplicate message Control='" & thisTable.TableName & "' ID=" & ID & "'")
                    Else 'add if
                        If IsDBNull(myRow("English")) Then
                            English = ""
                        Else
                            English = TranslateIndirectMessage(thisTable, myRow("English").ToString.Trim)
                        End If
                        ' A missing translation cell takes the English text. A missing English
                        ' cell becomes an empty string.
                        If IsDBNull(myRow("French")) Then
                            FrenchText = English
                        Else
                            FrenchText = TranslateIndirectMessage(thisTable, myRow("French").ToString.Trim)
                        End If
                        If IsDBNull(myRow("German")) Then
                            GermanText = English
                        Else
                            GermanText = TranslateIndirectMessage(thisTable, myRow("German").ToString.Trim)
                        End If
                        If IsDBNull(myRow("Italian")) Then
                            ItalianText = English
                        Else
                            ItalianText = TranslateIndirectMessage(thisTable, myRow("Italian").ToString.Trim)
                        End If
                        Try
                            Add(sMsg, English, FrenchText, GermanText, ItalianText)
                            System.Console.WriteLine(Now & " Add message: " & sMsg & " En=" & English)
                        Catch exDuplicate As Exception
                            ' duplicate keys means this is not a problem
                            System.Console.WriteLine(Now & "Duplicate message: " & sMsg & " En=" & English)
                        End Try
                    End If
                End If
            Next
        Catch excError As Exception
            ShowError(excError, procname)
        End Try
    End Function

    ''' <summary>
    ''' Make sure that the message is not a
    ''' message that looks like [message_id]
    ''' In this case we need to find the id
    ''' in the common table and replace the 
    ''' incoming message.
    ''' </summary>
    ''' <param name="thisTable"></param>
    ''' <param name="msg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TranslateIndirectMessage(ByVal thisTable As System.Data.DataTable, ByVal msg As String) As String
        Dim ReplaceID As String
        Dim ReturnMsg As String = msg
        ' References resolve at load time in the current Culture. A bracketed entry in any
        ' language column therefore receives the common text of the current culture, not of that
        ' column's language. Within the Common sheet, only rows above the current one can be
        ' referenced.
        If msg.StartsWith("[") And msg.EndsWith("]") Then
            ReplaceID = msg.Replace("[", "").Replace("]", "")
            ' The Contains check stops getCommonMessageText from writing an unknown ID into the
            ' sheet. Brackets are removed anywhere in msg, not only at the ends.
            If Contains("Common." & ReplaceID) Then
                ReturnMsg = getCommonMessageText(ReplaceID)
            Else
                ReturnMsg = "??? " & ReplaceID & " Not found"

            End If
        End If
        Return ReturnMsg
    End Function

    ''' <summary>
    ''' Add a new message for each control, shortcut for existing
    ''' Add(stMessage as Message)
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <param name="English"></param>
    ''' <param name="French"></param>
    ''' <param name="German"></param>
    ''' <param name="Italian"></param>
    ''' <remarks></remarks>
    Friend Sub Add(ByVal ID As String, ByVal English As String, ByVal French As String, ByVal German As String, ByVal Italian As String)
        Const COMPONENT_METHOD As String = "Add" 'compnt & v_sMethodName
        Dim msg As Message
        Dim sText As String = ""
        Try
            g_objTrace.SetContext(COMPONENT_NAME, COMPONENT_METHOD, "")
            ID = ID.Trim
            ' Duplicates are silently ignored here, whereas Add(Message) lets the dictionary raise
            ' on a duplicate key.
            If Not Contains(ID) Then
                msg.ID = ID
                msg.English = English
                msg.German = German
                msg.Italian = Italian
                msg.French = French
                Me.Dictionary.Add(msg.ID, msg)
            End If
        Catch excError As Exception
            ShowError(excError, sText)
        End Try
    End Sub
    Friend Sub Add(ByVal stMessage As Message)
        Me.Dictionary.Add(stMessage.ID, stMessage)
    End Sub

    Friend Sub DumpMessages()
        Dim x As System.Collections.IDictionaryEnumerator
        x = Keys.GetEnumerator
        Console.WriteLine("*************************************************************")
        While x.MoveNext
            g_objTrace.LogTrace(x.Key & "English[" & getMessage(x.Key, "en") & "]  " & "French[" & getMessage(x.Key, "fr") & "]  " & "German[" & getMessage(x.Key, "gr") & "]  " & "Italian[" & getMessage(x.Key, "it") & "]  ")
            Console.WriteLine(x.Key & " English[" & getMessage(x.Key, "en") & "]  " & "French[" & getMessage(x.Key, "fr") & "]  " & "German[" & getMessage(x.Key, "gr") & "]  " & "Italian[" & getMessage(x.Key, "it") & "]  ")
        End While
    End Sub

    Friend Function LoadMessages(ByVal MessagesFor As String) As Boolean 'Improve performance on language text load.

        Const COMPONENT_METHOD As String = "LoadAllMessages" 'compnt & v_sMethodName
        Dim cmd As OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim sFile As String = ""
        Dim sMsg As String = ""
        Dim ControlDotID As String = ""
        Dim ds As DataSet   'Used to receive data from excel table
        Dim myTable As Data.DataTable
        Dim procname As String = ""
        LoadMessages = True
        Try
            g_objTrace.SetContext(COMPONENT_NAME, COMPONENT_METHOD, "")
            If g_fCancelPrinting Then
                Return False
            End If
            ' A sheet without isLoaded text is reread on every call. Rows already present are then
            ' skipped as duplicates.
            If getMessageForControl(MessagesFor, "isLoaded").Trim <> "" Then
                Exit Function
            End If
            ' The isLoaded probe can open the workbook to insert a row. If that open fails it sets
            ' the cancel flag, so the flag is checked again here.
            If g_fCancelPrinting Then
                Return False
            End If
            sFile = IO.Path.Combine(My.Application.Info.DirectoryPath, "config\LanguageTexts.xls")
            ' HDR=YES makes the first sheet row supply the column names ID, English, French,
            ' German and Italian that the loader reads.
            m_cnn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile & ";Extended Properties=""Excel 8.0;HDR=YES;""")
            ds = New DataSet
            ds.Clear()
            ' Common, OutputLayout and OptionsPreview are loaded once, until RemoveAll. Common
            ' comes first so that [id] references in later sheets can resolve. A sheet that fails
            ' shows a message and sets the cancel flag, but the remaining sheets are still tried.
            If m_CommonLoaded = False Then 'First time through load the common messges
                cmd = New OleDbCommand("Select * from [" & "Common" & "$]", m_cnn)
                da.SelectCommand = cmd
                Try
                    da.Fill(ds, "Common")
                    myTable = ds.Tables(0)
                    LoadMessagesUsingTable(myTable)
                    m_CommonLoaded = True
                Catch exOpen As Exception
                    MsgBox("Failure to open message text file. Please contact support at www.vendor-support.example" & vbCrLf & " Error: " & exOpen.Message, MsgBoxStyle.Critical)
                    g_fCancelPrinting = True
                End Try
                cmd = New OleDbCommand("Select * from [" & "OutputLayout" & "$]", m_cnn)
                da.SelectCommand = cmd
                Try
                    ds = New DataSet
                    ds.Clear()
                    da.Fill(ds, "OutputLayout")
                    myTable = ds.Tables(0)
                    LoadMessagesUsingTable(myTable)
                    m_CommonLoaded = True
                Catch exOpen As Exception
                    MsgBox("Failure to open message text file. Please contact support at www.vendor-support.example" & vbCrLf & " Error: " & exOpen.Message, MsgBoxStyle.Critical)
                    g_fCancelPrinting = True
                End Try
                cmd = New OleDbCommand("Select * from [" & "OptionsPreview" & "$]", m_cnn)
                da.SelectCommand = cmd
                Try
                    ds = New DataSet
                    ds.Clear()
                    da.Fill(ds, "OptionsPreview")
                    myTable = ds.Tables(0)
                    LoadMessagesUsingTable(myTable)
                    m_CommonLoaded = True
                Catch exOpen As Exception
                    MsgBox("Failure to open message text file. Please contact support at www.vendor-support.example" & vbCrLf & " Error: " & exOpen.Message, MsgBoxStyle.Critical)
                    g_fCancelPrinting = True
                End Try
            End If
            ' Once any load has cancelled printing, the requested sheet is not read.
            If g_fCancelPrinting = False Then 'Proceed if we don't have Error on previous commands
                cmd = New OleDbCommand("Select * from [" & MessagesFor & "$]", m_cnn)
                da.SelectCommand = cmd
                ds = New DataSet
                ds.Clear()
                da.Fill(ds, MessagesFor)
                myTable = ds.Tables(0)
                LoadMessagesUsingTable(myTable)
                m_cnn.Close()
            End If
        Catch excError As Exception
            ShowError(excError, sMsg)
            Return False
        Finally
            m_cnn.Close()
        End Try

    End Function
    '---------------------------------------------------------------------------------------
    '
    ' Routine: RemoveAll
    '
    ' Abstract: Remove all of the entries in the Message Table
    '
    '---------------------------------------------------------------------------------------
    Friend Sub RemoveAll()
        ' Clearing the flag makes the next LoadMessages reread the shared sheets.
        Me.Dictionary.Clear()
        m_CommonLoaded = False

    End Sub
    Friend Property Culture() As String
        Get
            Return m_culture
        End Get
        Set(ByVal Value As String)
            m_culture = Value
        End Set
    End Property

End Class
