' Output with 'print line numbers' off (Options.xml LineNumbers/@Print = 0), set through the saved options file.
Public Class LineNumberTests

    <Fact>
    Public Sub LinesWithConnectingLinesAreOutputWithoutLineNumbers()
        Dim rows As String() = Nothing, saved As Xml.XmlDocument = Nothing
        Try
            Session.Run(Sub(s)
                            saved = OptionsFile()
                            Dim off = DirectCast(saved.Clone(), Xml.XmlDocument)
                            off.SelectSingleNode("Options/LineNumbers/@Print").Value = "0"
                            ' Disconnecting saves the options, so the file is written between unload and load.
                            VSHost.Start.Disconnect(s.Dte)
                            OptionsFile(off)
                            VSHost.Start.Connect(s.Dte, New VSNETcodePrint2008.Connect())
                            s.Exec("Preview_CurrentProjectItem")
                            rows = s.PreviewText().Split(ChrW(10))
                        End Sub, "/edit", "ShapesVB/Shapes.vb")
        Finally
            If saved IsNot Nothing Then OptionsFile(saved)
        End Try
        Assert.Contains("Namespace Geometry", rows)
        Assert.Contains("End Enum", rows)
    End Sub

    ''' <summary>Reads (no Doc) or writes the add-in's options file through its own isolated-storage class.</summary>
    Private Shared Function OptionsFile(Optional doc As Xml.XmlDocument = Nothing) As Xml.XmlDocument
        Const F = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
        Dim name = CStr(GetType(VSNETcodePrint2008.Connect).Assembly.GetType("VSNETcodePrint2008.Main").GetMethod("getOptionsFileNameInIsolatedStorage", F).Invoke(Nothing, Nothing))
        Dim store As New VSNETcodePrint2008.clsIsolatedStorageSupport
        store.GetType().GetMethod("Initialse", F).Invoke(store, {Path.GetDirectoryName(name)})
        If doc Is Nothing Then Return DirectCast(store.GetType().GetMethod("ReadOptions", F).Invoke(store, {name}), Xml.XmlDocument)
        store.GetType().GetMethod("SaveOptions", F).Invoke(store, {doc, Path.GetFileName(name)})
        Return doc
    End Function
End Class
