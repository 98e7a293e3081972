' Serves the add-in's user-interface text from language XML documents, each laid out as
' Language/Components/Component[@ID] with Resources/Resource and ListItems/ListItem children. The
' English document is filled by LoadMessages and must be loaded before any lookup; until then
' every lookup falls back to a "not found" marker, an empty string or Nothing. The translated
' document is read and edited through the Translated flag of several methods and written out by
' Save, which stores it as XML and then encrypts that file into a .lang file. LoadLanguages lists
' those .lang files against a Languages.xml catalogue in a ListView. Lookups build XPath strings
' by concatenation and mostly swallow failures after a debugger break rather than throwing to
' callers.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Windows.Forms

Friend Class clsMessages
    ''' <summary>
    ''' Passed as the component part of the trace context in LoadFormControls.
    ''' </summary>
    Private COMPONENT_NAME As String = "clsMessages"


    Private m_CommonLoaded As Boolean
    Private m_culture As String = "en-GB"
    ''' <summary>
    ''' Filled by LoadMessages. It is the only source for getMessage, getTooltip, getComponent,
    ''' getComponents and getListItemsAsSortedList, and the source for the other lookups when
    ''' Translated is False.
    ''' </summary>
    Private m_xmlEnglishLanguageDocument As New XmlDocument
    Private m_xmlLanguagesDocument As New XmlDocument
    ''' <summary>
    ''' Target of lookups and updates called with Translated True, and the document that Save writes
    ''' to disk.
    ''' </summary>
    Private m_xmlTranslatedLanguageDocument As New XmlDocument
    ''' <summary>
    ''' The 32-byte key and the 16-byte IV below are handed to EncryptOrDecryptFile when Save
    ''' produces the .lang file.
    ''' </summary>
    Private EncryptKey() As Byte = New Byte(31) {}
    Private EncryptIV() As Byte = {242, 104, 179, 21, 187, 143, 72, 149, 13, 32, 101, 75, 25, 7, 40, 3}
    ''' <summary>
    ''' Returns the live instance, so edits a caller makes through it show up in later lookups and
    ''' in Save.
    ''' </summary>
    Public ReadOnly Property EnglishLanguagelDocument() As XmlDocument
        Get
            Return m_xmlEnglishLanguageDocument
        End Get
    End Property
    Public ReadOnly Property TranslatedLanguageDocument() As XmlDocument
        Get
            Return m_xmlTranslatedLanguageDocument
        End Get
    End Property
    ''' <summary>
    ''' Unlike getMessage(ID), this does not trim the ID before looking it up in the Common
    ''' component.
    ''' </summary>
    Public Function getCommonMessageText(ByVal ID As String) As String
        Return getMessage("Common", ID)
    End Function
    ''' <summary>
    ''' Matches on ControlName alone in the English document and returns Nothing when there is no
    ''' such component. A name containing a double quote breaks the XPath, and that error is caught.
    ''' </summary>
    Public Function getComponent(ByVal ControlName As String, ByVal ID As String) As XmlElement
        Dim component As XmlElement = Nothing
        Try
            component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return component

    End Function
    ''' <summary>
    ''' Returns every Component element of the English document, in document order.
    ''' </summary>
    Public Function getComponents() As XmlNodeList
        Dim components As XmlNodeList = Nothing
        Try
            components = m_xmlEnglishLanguageDocument.SelectNodes("Language/Components/Component")
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return components
    End Function
    Public Function getListItem(ByVal [ControlName] As String, ByVal ItemsID As String, ByVal ID As String, ByVal translated As Boolean) As String
        Dim message As String = ""
        Try
            Dim component As XmlElement
            If translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then
                System.Diagnostics.Debugger.Break()
                Return message
            End If

            Dim listitems As XmlElement = CType(component.SelectSingleNode("ListItems[@ID=""" & ItemsID & """]"), XmlElement)
            If listitems Is Nothing Then
                Debugger.Break()
            Else
                Dim listitem As XmlElement = CType(listitems.SelectSingleNode("ListItem[@ID=""" & ID & """]"), XmlElement)
                If listitem Is Nothing Then
                    Debugger.Break()
                Else
                    message = listitem.GetAttribute("Text")
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return message
    End Function
    ''' <summary>
    ''' Returns the ListItems group elements themselves, not their ListItem children.
    ''' </summary>
    Public Function getListItemsList(ByVal [ControlName] As String, ByVal Translated As Boolean) As XmlNodeList
        Dim message As String = ""
        Dim component As XmlElement
        Dim listitems As XmlNodeList = Nothing
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then
                System.Diagnostics.Debugger.Break()
                ' Exit Function returns the function's default value, so a missing component
                ' yields Nothing.
                Exit Function
            End If
            listitems = component.SelectNodes("ListItems")
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return listitems
    End Function
    ''' <summary>
    ''' Returns the ListItem children of the group with the given ID. A missing group gives an empty
    ''' list, but a missing component gives Nothing.
    ''' </summary>
    Public Function getListItemsForID(ByVal [ControlName] As String, ByVal ID As String, ByVal Translated As Boolean) As XmlNodeList

        Dim listitems As XmlNodeList = Nothing
        Dim component As XmlElement
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then
                Debugger.Break()
                Exit Function
            End If

            listitems = component.SelectNodes("ListItems[@ID=""" & ID & """]/ListItem")

        Catch ex As Exception
            Debugger.Break()
        End Try
        Return listitems
    End Function

    ''' <summary>
    ''' Works on the English document only. Keys are ListItem IDs compared as strings, so "10" sorts
    ''' before "2". A duplicate ID makes Add throw, and the Catch then returns only the items added
    ''' so far.
    ''' </summary>
    Public Function getListItemsAsSortedList(ByVal ControlName As String, _
                                             ByVal ID As String) As SortedList
        Dim message As String = ""
        Dim SortedListItems As New SortedList
        Try
            Dim component As XmlElement = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            If component Is Nothing Then
                Debugger.Break()
                Return SortedListItems
            End If

            Dim listitems As XmlElement = CType(component.SelectSingleNode("ListItems[@ID=""" & ID & """]"), XmlElement)
            If listitems Is Nothing Then
                Debugger.Break()
            Else
                Dim listItemsNodes As XmlNodeList = listitems.SelectNodes("ListItem")
                If listItemsNodes Is Nothing Then Return SortedListItems
                For Each listItem As XmlElement In listItemsNodes
                    Dim key As String
                    key = listItem.GetAttribute("ID")
                    message = listItem.GetAttribute("Text")
                    SortedListItems.Add(key, message)
                Next
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return SortedListItems
    End Function

    ''' <summary>
    ''' The "Control.ID not found" marker is set first, so it survives when the component or
    ''' resource is missing. A literal backslash-n in the Text attribute becomes CRLF, so
    ''' "Line1\nLine2" comes back as two lines. A resource without Text gives "".
    ''' </summary>
    Public Function getMessage(ControlName As String, ID As String) As String
        Dim message As String = ""
        Try
            message = ControlName & "." & ID & " not found"
            Dim component As XmlElement = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            If component Is Nothing Then
                Return message
            End If

            Dim resource As XmlElement = CType(component.SelectSingleNode("Resources/Resource[@ID=""" & ID & """]"), XmlElement)
            ' The empty branch keeps the not-found marker.
            If resource Is Nothing Then
            Else
                message = resource.GetAttribute("Text").Replace("\n", vbCrLf)
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return message
    End Function
    ''' <summary>
    ''' Same lookup as getMessage but reads the Tooltip attribute. A resource that exists without a
    ''' Tooltip attribute gives "", not the marker.
    ''' </summary>
    Public Function getTooltip(ControlName As String, ID As String) As String
        Dim message As String = ""
        Try
            message = ControlName & "." & ID & " not found"
            Dim component As XmlElement = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            If component Is Nothing Then
                Return message
            End If

            Dim resource As XmlElement = CType(component.SelectSingleNode("Resources/Resource[@ID=""" & ID & """]"), XmlElement)
            If resource Is Nothing Then
            Else
                message = resource.GetAttribute("Tooltip").Replace("\n", vbCrLf)
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return message
    End Function
    ''' <summary>
    ''' Trims the ID and looks it up in the Common component, so " Saved " and "Saved" find the same
    ''' resource.
    ''' </summary>
    Public Function getMessage(ID As String) As String
        Return getMessage("Common", ID.Trim)
    End Function


    ''' <summary>
    ''' Only the ID is trimmed; ControlName must match exactly.
    ''' </summary>
    Public Function getTooltipForControl(ControlName As String, ID As String) As String
        Return getTooltip(ControlName, ID.Trim)
    End Function
    Public Function getMessageForControl(ControlName As String, ID As String) As String
        Return getMessage(ControlName, ID.Trim)
    End Function
    ''' <summary>
    ''' Returns the element itself so callers can read or change its attributes in place.
    ''' </summary>
    Public Function getResource(ByVal [ControlName] As String, ByVal ID As String, ByVal Translated As Boolean) As XmlElement
        Dim component As XmlElement
        Dim resource As XmlElement = Nothing
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            ' Leaving here returns Nothing, because resource has not been assigned yet.
            If component Is Nothing Then Exit Function


            resource = CType(component.SelectSingleNode("Resources/Resource[@ID=""" & ID & """]"), XmlElement)
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return resource
    End Function
    ''' <summary>
    ''' Only changes an existing Resource and never creates one. If the resource is absent, the call
    ''' on Nothing raises, the Catch absorbs it, and nothing changes. The text is stored raw;
    ''' backslash-n is converted only when getMessage reads it. Changes stay in memory until Save.
    ''' </summary>
    Public Sub updateResource(ByVal ControlName As String, ByVal ID As String, ByVal Text As String, ByVal Translated As Boolean)
        Dim component As XmlElement
        Dim resource As XmlElement = Nothing
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then Exit Sub

            resource = CType(component.SelectSingleNode("Resources/Resource[@ID=""" & ID & """]"), XmlElement)
            resource.SetAttribute("Text", Text)
        Catch ex As Exception
            Debugger.Break()
        End Try

    End Sub
    ''' <summary>
    ''' Same as updateResource, but writes the Tooltip attribute.
    ''' </summary>
    Public Sub updateResourceTooltip(ByVal ControlName As String, ByVal ID As String, ByVal Text As String, ByVal Translated As Boolean)
        Dim component As XmlElement
        Dim resource As XmlElement = Nothing
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then Exit Sub

            resource = CType(component.SelectSingleNode("Resources/Resource[@ID=""" & ID & """]"), XmlElement)
            resource.SetAttribute("Tooltip", Text)
        Catch ex As Exception
            Debugger.Break()
        End Try

    End Sub
    ''' <summary>
    ''' Returns all Resource elements of the component, or Nothing when the component is missing.
    ''' </summary>
    Public Function getResources(ByVal [ControlName] As String, ByVal Translated As Boolean) As XmlNodeList
        Dim component As XmlElement
        Dim resources As XmlNodeList = Nothing
        Try
            If Translated Then
                component = CType(m_xmlTranslatedLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            Else
                component = CType(m_xmlEnglishLanguageDocument.SelectSingleNode("Language/Components/Component[@ID=""" & ControlName & """]"), XmlElement)
            End If
            If component Is Nothing Then
                Debugger.Break()
                Exit Function
            End If
            resources = component.SelectNodes("Resources/Resource")
        Catch ex As Exception
            Debugger.Break()
        End Try
        Return resources
    End Function
    ''' <summary>
    ''' Sets the trace context to this component and procedure. success starts True and is never
    ''' changed, so the result is True whether or not SetContext throws. An exception is shown
    ''' through ShowError with an empty caption.
    ''' </summary>
    Friend Function LoadFormControls(ByVal Name As String, ByVal ctlLoad As Control, Optional ByVal Recursing As Boolean = False) As Boolean
        Dim success As Boolean = True
        Dim strCaption As String = ""
        Const Procedure As String = "LoadFormControls"

        Try
            g_objTrace.SetContext(COMPONENT_NAME, Procedure, "")
        Catch ex As Exception
            ShowError(ex, strCaption)
            Return success
        End Try
        Return success

    End Function
    ''' <summary>
    ''' Opens, appends one line and closes the file on every call. The Finally block closes the
    ''' writer even when the write fails.
    ''' </summary>
    Friend Sub Log(ByVal msg As String)
        Dim sw As StreamWriter = Nothing
        Try
            sw = File.AppendText("c:\vsnetcodeprint.txt")
            sw.WriteLine(msg)
            sw.Flush()

        Catch ex As Exception
            MsgBox("File could not be opened or written to." & vbCrLf & "Please verify that the filename is correct, and that you have read permissions for the desired directory." & vbCrLf & vbCrLf & "Exception: " & ex.Message)
        Finally
            If Not sw Is Nothing Then
                sw.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Always loads config\en-GB.xml from the add-in path, replacing earlier content. It returns
    ''' False after a critical message box if the file is missing or cannot be parsed, and True once
    ''' it is loaded.
    ''' </summary>
    Friend Function LoadMessages(ByVal Culture As String, ByVal Translated As Boolean) As Boolean
        Dim FileName As String = ""
        Try
            FileName = Path.Combine(getAddinPath(), "config\en-GB.xml")
            If File.Exists(FileName) Then
                m_xmlEnglishLanguageDocument.Load(FileName)
            Else
                MsgBox("Message text file '" & FileName & "' does not exist.", MsgBoxStyle.Critical)
                Return False
            End If

        Catch ex As Exception
            MsgBox("Failure to load message text file '" & FileName & "'. Error: " & Err.Description, MsgBoxStyle.Critical)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' A message wrapped in square brackets is treated as a Common resource key; anything else is
    ''' returned unchanged. "[Saved]" looks up Saved. Every bracket is removed, so "[a[b]]" looks up
    ''' "ab".
    ''' </summary>
    Friend Function TranslateIndirectMessage(ByVal msg As String) As String
        Dim retMsg As String = msg
        If msg.StartsWith("[") And msg.EndsWith("]") Then

            Dim key As String = msg.Replace("[", "").Replace("]", "")
            retMsg = getCommonMessageText(key)

        End If
        Return retMsg
    End Function
    ''' <summary>
    ''' The translated document is first saved as Config\Language\&lt;Culture&gt;.xml next to the
    ''' application. That file is then encrypted into &lt;Culture&gt;.lang, so the XML must be
    ''' written first because the encryption reads from it. The .lang files are what LoadLanguages
    ''' lists.
    ''' </summary>
    Friend Sub Save(ByVal Culture As String)
        Dim FileName As String = ""
        Dim KeyFileName As String = ""
        Try
            FileName = Path.Combine(My.Application.Info.DirectoryPath & "\Config\Language", Culture & ".lang")
            KeyFileName = Path.Combine(My.Application.Info.DirectoryPath & "\Config\Language", Culture & ".xml")

            m_xmlTranslatedLanguageDocument.Save(KeyFileName)

            EncryptOrDecryptFile(KeyFileName, FileName, EncryptKey, EncryptIV, CryptoAction.ActionEncrypt)
        Catch ex As Exception
            MsgBox("Failure to read message text file '" & FileName & "'. Error: " & Err.Description, MsgBoxStyle.Critical)
        End Try

    End Sub
    ''' <summary>
    ''' Collects, sorted by culture, the catalogue entries that have a matching .lang file. With All
    ''' False, the ListView gets exactly those. With All True, it gets every catalogue language
    ''' without a .lang file. For example, with fr-FR.lang and de-DE.lang on disk and a catalogue of
    ''' fr-FR, de-DE and es-ES, False lists de-DE then fr-FR, and True lists only es-ES.
    ''' </summary>
    Friend Sub LoadLanguages(ByVal lvwLanguages As ListView, ByVal All As Boolean)
        Dim Path As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath & "\Config", "Language")
        Dim d As New DirectoryInfo(Path)
        Dim li As ListViewItem
        Dim sl As New SortedList
        Try
            m_xmlLanguagesDocument.Load(System.IO.Path.Combine(Path, "Languages.xml"))
            For Each f As FileInfo In d.GetFiles("*.lang")
                ' With Option Compare Text, Like is case-insensitive, so NAME.LANG also matches.
                If f.Name Like ("*.lang") Then
                    Dim fileCulture As String = f.Name
                    ' "fr-FR.lang" becomes "fr-FR". Files whose culture is not in the catalogue
                    ' are skipped.
                    fileCulture = fileCulture.Replace(f.Extension, "").Trim
                    Dim language As XmlElement = CType(m_xmlLanguagesDocument.SelectSingleNode("Languages/Language[@Culture=""" & fileCulture & """]"), XmlElement)
                    If Not language Is Nothing Then
                        ' Two files resolving to the same culture make Add throw, which ends the
                        ' whole method through the outer Catch.
                        sl.Add(language.GetAttribute("Culture"), language)
                    End If
                End If
            Next
            If All Then

                Dim cnt As Integer = 1
                For Each language As XmlElement In m_xmlLanguagesDocument.SelectNodes("Languages/Language")

                    Dim fileCulture As String = language.GetAttribute("Culture")
                    System.Console.WriteLine(String.Format("{0} {1} {2}", language.GetAttribute("Culuture"), fileCulture, language.GetAttribute("Name")))

                    If Not sl.ContainsKey(language.GetAttribute("Culture")) Then
                        Dim flagKey As String = language.GetAttribute("FlagKey")
                        ' The inner Try lets one failing Add be reported on the console without
                        ' stopping the remaining languages.
                        Try
                            li = lvwLanguages.Items.Add(language.GetAttribute("Culture"), language.GetAttribute("Name"), flagKey)
                        Catch ex As Exception
                            System.Console.WriteLine(flagKey & " not found")
                        End Try
                    End If
                    cnt += 1
                Next
            Else

                ' SortedList enumerates keys in sorted order, so installed languages appear
                ' alphabetically by culture. The third argument of Items.Add is the image key for
                ' the flag.
                For Each Key As String In sl.Keys
                    Dim language As XmlElement = CType(sl.Item(Key), XmlElement)
                    Dim flagKey As String = language.GetAttribute("FlagKey")
                    li = lvwLanguages.Items.Add(Key, language.GetAttribute("Name"), flagKey)

                Next

            End If

        Catch ex As Exception
            ' A missing Languages.xml or language folder lands here, leaving the ListView with
            ' whatever was added before the failure.
            Debugger.Break()
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Only stored and returned here; Save and LoadMessages take their culture from a parameter
    ''' instead.
    ''' </summary>
    Friend Property Culture() As String
        Get
            Return m_culture
        End Get
        Set(ByVal value As String)
            m_culture = value
        End Set
    End Property


End Class
