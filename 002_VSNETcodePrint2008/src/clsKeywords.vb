' Looks up source-code words in per-language keyword tables, each loaded on first use from an XML
' file in the add-in's config folder. A successful isKeyword call remembers the matched entry, and
' the read-only properties then report that entry's indent and connection settings. Callers
' therefore call isKeyword first and read the properties only after it returns True. Each table
' entry is a clsKeyword built by LoadLanguageKeywords from one Keyword node.
Option Compare Text

Imports System.IO
Imports System.Xml

Friend Class clsKeywords
    Const COMPONENT_NAME As String = "Keywords"

    ''' <summary>
    ''' Keys are the trimmed keyword text and values are clsKeyword entries. Hashtable's default
    ''' string lookup is case-sensitive, and Option Compare Text does not change that.
    ''' </summary>
    Dim BasicKeywords As New Collections.Hashtable
    Dim CSharpKeywords As New Collections.Hashtable
    Dim JSharpKeywords As New Collections.Hashtable

    ''' <summary>
    ''' Holds the last entry that isKeyword matched. It is never cleared on a miss, and it is
    ''' Nothing until the first match, so reading a property before any match throws.
    ''' </summary>
    Dim m_CurrentKeyword As clsKeyword

    Public ReadOnly Property ConnectionStart() As Boolean
        Get
            ConnectionStart = m_CurrentKeyword.ConnectionStart

        End Get
    End Property

    Public ReadOnly Property ConnectionMiddle() As Boolean
        Get
            ConnectionMiddle = m_CurrentKeyword.ConnectionMiddle

        End Get
    End Property
    Public ReadOnly Property ConnectionEnd() As Boolean
        Get
            ConnectionEnd = m_CurrentKeyword.ConnectionEnd

        End Get
    End Property

    Public ReadOnly Property TwoWordKeyword() As Boolean

        Get
            TwoWordKeyword = m_CurrentKeyword.TwoWordKeyword

        End Get
    End Property
    ''' <summary>
    ''' Widens the stored Integer indent to Long.
    ''' </summary>
    Public ReadOnly Property GetIndentBefore() As Long
        Get
            GetIndentBefore = m_CurrentKeyword.IndentBefore
        End Get
    End Property
    Public ReadOnly Property GetIndentAfter() As Long
        Get
            GetIndentAfter = m_CurrentKeyword.IndentAfter
        End Get
    End Property
    ''' <summary>
    ''' Writes a debug listing to the console. The index is 1-based and follows the Hashtable's own
    ''' enumeration order, which is not insertion order.
    ''' </summary>
    Friend Sub PrintIndexAndKeysAndValues(ByVal myList As Hashtable)
        Dim i As Integer

        'Use an IDictionaryEnumerator to iterate through the Hashtable.
        Dim myEnumerator As IDictionaryEnumerator = myList.GetEnumerator()
        i = 0

        'Print the INDEX, KEY and VALUE labels.
        Console.WriteLine(ControlChars.Tab + "-INDEX-" + ControlChars.Tab + "-KEY-" + ControlChars.Tab + "-VALUE-")

        'Print the indexes, keys and values.
        While myEnumerator.MoveNext()
            i = i + 1
            Console.WriteLine(ControlChars.Tab + "[{0}]:" + ControlChars.Tab + "{1}" + ControlChars.Tab + "{2}", i, myEnumerator.Key, myEnumerator.Value)
        End While

        Console.WriteLine()

    End Sub
  
    Public ReadOnly Property ExpectOpenBracketAfter() As Boolean
        Get
            ExpectOpenBracketAfter = m_CurrentKeyword.ExpectOpenBracketAfter
        End Get
    End Property
    ''' <summary>
    ''' A table is loaded only while it is empty. If the file is missing or yields no valid entries,
    ''' the load is retried on every call. A language outside the three cases falls through and
    ''' returns False.
    ''' </summary>
    Public Function isKeyword(ByVal Token As String, ByVal Language As Main.enSupportedLanguages) As Boolean
        ' Leading and trailing spaces are trimmed, but not tabs, even though tabs are stripped
        ' from the stored keys.
        Dim strKey As String = Trim(Token)

        Select Case Language

            Case Main.enSupportedLanguages.BASIC

                'Initialise BasicKeywords HashTable
                If BasicKeywords.Count = 0 Then
                    LoadLanguageKeywords(Main.enSupportedLanguages.BASIC)
                End If
                'Check key existance in Hashtable
                If BasicKeywords.ContainsKey(strKey) Then
                    m_CurrentKeyword = CType(BasicKeywords.Item(strKey), clsKeyword)
                    Return True
                Else
                    Return False
                End If

            Case Main.enSupportedLanguages.CSHARP

                'Initialise CSharpKeywords HashTable
                If CSharpKeywords.Count = 0 Then
                    LoadLanguageKeywords(Main.enSupportedLanguages.CSHARP)
                End If
                'Check key existance in Hashtable
                If CSharpKeywords.ContainsKey(strKey) Then
                    m_CurrentKeyword = CType(CSharpKeywords.Item(strKey), clsKeyword)
                    Return True
                Else
                    Return False
                End If

            Case Main.enSupportedLanguages.JSHARP
                'Initialise JSharpKeywords HashTable
                If JSharpKeywords.Count = 0 Then
                    LoadLanguageKeywords(Main.enSupportedLanguages.JSHARP)
                End If
                'Check key existance in Hashtable
                If JSharpKeywords.ContainsKey(strKey) Then
                    m_CurrentKeyword = CType(JSharpKeywords.Item(strKey), clsKeyword)
                    Return True
                Else
                    Return False
                End If
        End Select

    End Function

    ''' <summary>
    ''' Appends entries to the table for one language. It returns True whenever the file exists,
    ''' even if every node is skipped, and returns False when the file is missing or a system
    ''' exception escapes the loop.
    ''' </summary>
    Public Function LoadLanguageKeywords(ByVal Language As Main.enSupportedLanguages) As Boolean
        Const sPROCEDURE_NAME As String = "LoadLanguageKeywords"

        Dim strErr As String = ""
        Dim xmlDoc As New XmlDocument
        Dim strKeywordFile As String
        Dim xmlNode As XmlNode
        Dim nodeList As XmlNodeList
        Dim newPair As clsKeyword

        xmlDoc.XmlResolver = Nothing

        Try

            Main.g_objTrace.SetContext(COMPONENT_NAME, sPROCEDURE_NAME)

            ' The file name is added to the add-in folder, for example
            ' "<addin>\config\CSharpKeywords.xml".
            strKeywordFile = Main.getAddinPath()
            Select Case Language
                Case Main.enSupportedLanguages.BASIC
                    strKeywordFile = strKeywordFile & "\config\BasicKeywords.xml"
                Case Main.enSupportedLanguages.CSHARP
                    strKeywordFile = strKeywordFile & "\config\CSharpKeywords.xml"
                Case Main.enSupportedLanguages.JSHARP
                    strKeywordFile = strKeywordFile & "\config\JSharpKeywords.xml"
            End Select


            If File.Exists(strKeywordFile) Then
                'load into XML Document
                xmlDoc.Load(strKeywordFile)

                'Reference each keyword note in turn
                nodeList = xmlDoc.SelectNodes("//Keyword")

                For Each xmlNode In nodeList
                    ' Each node has its own handler. A missing attribute gives a null Value
                    ' access, and a duplicate key makes Hashtable.Add throw. Either way only that
                    ' node is dropped, so for a repeated keyword the first entry wins.
                    Try
                        'Construct a ClsKeyword Class for hashtable insert
                        newPair = New clsKeyword()

                        'Extract the Keyword from the attr collection and add to hashtable
                        Dim tokenKeyword As String = xmlNode.Attributes("Name").Value
                        ' Tabs inside the name are removed and the ends are trimmed, so the stored
                        ' key matches the trimmed token that isKeyword looks up.
                        tokenKeyword = tokenKeyword.Replace(ControlChars.Tab, "")
                        tokenKeyword = tokenKeyword.Trim

                        Dim IndentString As String = Trim(xmlNode.Attributes("Indent").Value)
                        Dim connectString As String = Trim(xmlNode.Attributes("Connect").Value)
                        Dim ExpectOpenBracket As String = Trim(xmlNode.Attributes("ExpectOpenBracketAfter").Value)

                        'Extract the Indent
                        Dim ArrIndent() As String = IndentString.Split(",")
                        ' Indent must be exactly two comma-separated numbers, before and after,
                        ' such as "0,1". Any other shape skips the node.
                        If ArrIndent.Length <> 2 Then Continue For

                        Dim tokenBeforeIndent As String = Trim(ArrIndent(0))
                        Dim tokenAfterIndent As String = Trim(ArrIndent(1))

                        'Continue Request IF !Numeric
                        If IsNumeric(tokenBeforeIndent) = False Then Continue For
                        If IsNumeric(tokenAfterIndent) = False Then Continue For

                        With newPair
                            .Name = tokenKeyword
                            ' The numeric strings are converted implicitly to the Integer fields,
                            ' so "1, -1" gives IndentBefore 1 and IndentAfter -1.
                            .IndentBefore = tokenBeforeIndent
                            .IndentAfter = tokenAfterIndent
                            ' A space in the name marks a two-word keyword, for example "End If".
                            .TwoWordKeyword = (InStr(tokenKeyword, " ") > 0) 'If More than 1 word (contains Blank is a 2wordKeyword)
                        End With

                        'NEW:: Extract the IF Keyword Connector Property
                        'A Connecting keyword….
                        'A Connecting keyword is the first keyword in a statement
                        '(e.g. all show the UI…The middle keyword - do ….The End keyword End if
                        'The Start keyword test is the connecting statement which should show the statement…
                        'In NO case will the middle or end keyword test show
                        Dim ArrConnect() As String = connectString.Split(",")
                        ' Connect must hold exactly three numbers for start, middle and end.
                        ' Anything else skips the node before it is added, even though its indent
                        ' was already valid.
                        If ArrConnect.Length <> 3 Then Continue For

                        Dim tokenStartConnect As String = Trim(ArrConnect(0))
                        Dim tokenMiddleConnect As String = Trim(ArrConnect(1))
                        Dim tokenEndConnect As String = Trim(ArrConnect(2))

                        'Continue Request IF !Numeric
                        If IsNumeric(tokenStartConnect) = False Then Continue For
                        If IsNumeric(tokenMiddleConnect) = False Then Continue For
                        If IsNumeric(tokenEndConnect) = False Then Continue For

                        With newPair
                            .Name = tokenKeyword
                            .IndentBefore = tokenBeforeIndent
                            .IndentAfter = tokenAfterIndent
                            .TwoWordKeyword = (InStr(tokenKeyword, " ") > 0) 'If More than 1 word (contains Blank is a 2wordKeyword)
                            'Set the Start, Middle and End Connection BOOLs based on config NODE
                            .ConnectionStart = (tokenStartConnect = "1")
                            .ConnectionMiddle = (tokenMiddleConnect = "1")
                            .ConnectionEnd = (tokenEndConnect = "1")
                            ' The ExpectOpenBracketAfter attribute has no numeric check: "1" means
                            ' True and any other text means False.
                            .ExpectOpenBracketAfter = (ExpectOpenBracket = "1")
                        End With

                        ' The entry goes into the table for the language being loaded, which is
                        ' the one that isKeyword then searches.
                        Select Case Language
                            Case Main.enSupportedLanguages.BASIC
                                'Create the Keyword Hashtable entry
                                BasicKeywords.Add(tokenKeyword, newPair)
                            Case Main.enSupportedLanguages.CSHARP
                                'Create the Keyword Hashtable entry
                                CSharpKeywords.Add(tokenKeyword, newPair)
                            Case Main.enSupportedLanguages.JSHARP
                                'Create the Keyword Hashtable entry
                                JSharpKeywords.Add(tokenKeyword, newPair)

                        End Select
                    Catch ex As Exception
                        'we neglibally do not add it...?

                    End Try
                Next
                LoadLanguageKeywords = True
            Else
                MsgBox("Visual Basic .NET keywords file '" & strKeywordFile & "' does not exist. Reinstalling VSNETcxocePrint may fix the problem")
                LoadLanguageKeywords = False
            End If
        Catch ex As System.SystemException
            Main.ShowError(ex, strErr)
            Return False
        End Try

    End Function


    Public Sub New()
        MyBase.New()

    End Sub

End Class
    ''' <summary>
    ''' Plain data record for one keyword, filled from the Name, Indent, Connect and
    ''' ExpectOpenBracketAfter attributes of a Keyword node and read back through clsKeywords'
    ''' properties after a match.
    ''' </summary>
    Class clsKeyword
        Public Name As String
        Public IndentBefore As Integer
        Public IndentAfter As Integer
        Public TwoWordKeyword As Boolean
        Public ConnectionStart As Boolean
        Public ConnectionMiddle As Boolean
        Public ConnectionEnd As Boolean
        Public ExpectOpenBracketAfter As Boolean
    End Class
