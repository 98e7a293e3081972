' The start, the host's part and no more: builds the Visual Studio stand-in over the .sln named on the command
' line, creates VSNETcodePrint2008.Connect, connects it, shows the host window until it is closed, disconnects.
Namespace VSHost

    Public Class Start
        Public Const ProgID As String = "VSNETcodePrint2008.Connect"
        Public Const Usage As String = "host <solution.sln> [/command <full command name>] [/edit <path>[:<first>[-<last>]]] [/select <name>,<name>]"

        ''' <summary>
        ''' Builds the stand-in over the .sln in Args, opens the /edit file with its line selection, selects the /select items,
        ''' and connects a new Connect at startup. Command receives the /command argument (Nothing if none); nothing runs it here.
        ''' </summary>
        Public Shared Function Load(args As String(), Optional ByRef command As String = Nothing) As Dte
            Dim sln As String = Nothing, edit As String = Nothing, sel As String = Nothing
            Dim i = 0
            Do While i < args.Length
                Dim a = args(i).ToLowerInvariant()
                If (a = "/command" OrElse a = "/edit" OrElse a = "/select") AndAlso i + 1 < args.Length Then
                    i += 1
                    If a = "/command" Then command = args(i) Else If a = "/edit" Then edit = args(i) Else sel = args(i)
                ElseIf sln Is Nothing Then
                    sln = args(i)
                Else
                    Throw New ArgumentException("Usage: " & Usage)
                End If
                i += 1
            Loop
            If sln Is Nothing Then Throw New ArgumentException("Usage: " & Usage)
            Dim dte As New Dte(sln)
            If edit IsNot Nothing Then
                Dim m = Text.RegularExpressions.Regex.Match(edit, "^(.*?)(?::(\d+)(?:-(\d+))?)?$")
                Dim first = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 1)
                Dim last = If(m.Groups(3).Success, CInt(m.Groups(3).Value), If(m.Groups(2).Success, first, 0))
                dte.OpenDocument(m.Groups(1).Value, first, last)
            End If
            If sel IsNot Nothing Then dte.SelectItems(sel.Split(","c))
            Connect(dte, New VSNETcodePrint2008.Connect())
            Return dte
        End Function

        ''' <summary>Registers the add-in object under ProgID and calls OnConnection (startup) and OnStartupComplete.</summary>
        Public Shared Sub Connect(dte As Dte, addInObject As Extensibility.IDTExtensibility2)
            Dim custom As Array = New Object() {}
            Dim addIn As New AddIn(ProgID, addInObject)
            dte.AddIns.Add(addIn)
            addInObject.OnConnection(dte, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, custom)
            addInObject.OnStartupComplete(custom)
        End Sub

        ''' <summary>Calls OnBeginShutdown and OnDisconnection (host shutdown) on every connected add-in.</summary>
        Public Shared Sub Disconnect(dte As Dte)
            Dim custom As Array = New Object() {}
            For Each a In dte.AddIns
                DirectCast(a.Object, Extensibility.IDTExtensibility2).OnBeginShutdown(custom)
                DirectCast(a.Object, Extensibility.IDTExtensibility2).OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
            Next
            dte.AddIns.Clear()
        End Sub

        <STAThread>
        Public Shared Sub Main(args As String())
            Application.EnableVisualStyles()
            Dim command As String = Nothing
            Dim dte = Load(args, command)
            Dim window As New HostWindow(dte)
            If command IsNot Nothing Then AddHandler window.Shown, Sub() dte.ExecuteCommand(command)
            Application.Run(window)
            Disconnect(dte)
        End Sub
    End Class
End Namespace
