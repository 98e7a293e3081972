' Test helper: runs the start on the sample solution on an STA thread, answers modal windows as a user would
' (closing them and keeping what they said), and reads the preview window's pages.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Session
    Public Const Prefix As String = "VSNETcodePrint2008.Connect.VSNETcodePrint2008_"
    Public Shared ReadOnly Sample As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "sample", "Sample.sln"))
    Public ReadOnly Dialogs As New List(Of String)
    Public Dte As VSHost.Dte
    ''' <summary>Answers a modal window (returns True when it did, e.g. filled a file dialog and pressed Save); others are closed.</summary>
    Public Answer As Func(Of Form, Boolean)

    Public Shared Sub Run(body As Action(Of Session), ParamArray args As String())
        Dim failure As Exception = Nothing
        Dim s As New Session
        Dim t As New Threading.Thread(
            Sub()
                Try
                    s.Dte = VSHost.Start.Load(New String() {Sample}.Concat(args).ToArray())
                    body(s)
                Catch ex As Exception
                    failure = ex
                Finally
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        f.Close()
                    Next
                    If s.Dte IsNot Nothing Then VSHost.Start.Disconnect(s.Dte)
                End Try
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA) : t.IsBackground = True
        t.Start()
        ' A window nobody answers would hold the run for ever: it fails instead, naming the windows met.
        If Not t.Join(TimeSpan.FromMinutes(2)) Then t.Abort() : Throw New TimeoutException(String.Join(" | ", s.Dialogs))
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Runs a command as a click would; modal windows met on the way are read and closed.</summary>
    Public Sub Exec(command As String)
        Click(Sub() Dte.ExecuteCommand(If(command.Contains("."), command, Prefix & command)))
    End Sub

    ''' <summary>Runs a click in an open window; modal windows met on the way are answered as in Exec.</summary>
    Public Sub Click(action As Action)
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub() AnswerModal()
            timer.Start()
            action()
        End Using
    End Sub

    Private Sub AnswerModal()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal Then Continue For
            Dim said As String = f.GetType().Name & ": " & f.Text
            Dim msg = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If msg IsNot Nothing Then said &= " " & CStr(msg.GetValue(f))
            For Each c As Control In AllControls(f)
                If TypeOf c Is Label OrElse TypeOf c Is TextBoxBase Then said &= " " & c.Text
            Next
            Dialogs.Add(said)
            If Answer Is Nothing OrElse Not Answer(f) Then f.DialogResult = DialogResult.Cancel : f.Close()
        Next
    End Sub

    Public Shared Function AllControls(root As Control) As IEnumerable(Of Control)
        Return root.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The text of every page of the open preview window.</summary>
    Public Function PreviewText() As String
        Dim preview = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmPreview")
        Dim doc = AllControls(preview).OfType(Of S1PrintPreviewControl.S1PrintPreviewControl).First().Document
        Return String.Join(vbLf, Enumerable.Range(0, doc.Pages.Count).SelectMany(Function(i) doc.PageText(i)))
    End Function
    ''' <summary>Runs the start and puts the user's options file back afterwards.</summary>
    Public Shared Sub RunKeepingOptions(body As Action(Of Session), ParamArray args As String())
        Dim saved As Xml.XmlDocument = Nothing
        Try
            Run(Sub(s)
                    saved = OptionsFile()
                    body(s)
                End Sub, args)
        Finally
            If saved IsNot Nothing Then OptionsFile(saved)
        End Try
    End Sub

    ''' <summary>Reads (no Doc) or writes the add-in's options file through its own isolated-storage class.</summary>
    Public Shared Function OptionsFile(Optional doc As Xml.XmlDocument = Nothing) As Xml.XmlDocument
        Const F = BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
        Dim name = CStr(GetType(VSNETcodePrint2008.Connect).Assembly.GetType("VSNETcodePrint2008.Main").GetMethod("getOptionsFileNameInIsolatedStorage", F).Invoke(Nothing, Nothing))
        Dim store As New VSNETcodePrint2008.clsIsolatedStorageSupport
        store.GetType().GetMethod("Initialse", F).Invoke(store, {Path.GetDirectoryName(name)})
        If doc Is Nothing Then Return DirectCast(store.GetType().GetMethod("ReadOptions", F).Invoke(store, {name}), Xml.XmlDocument)
        store.GetType().GetMethod("SaveOptions", F).Invoke(store, {doc, Path.GetFileName(name)})
        Return doc
    End Function
End Class
