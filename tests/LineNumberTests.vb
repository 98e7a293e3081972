' Output with 'print line numbers' off (Options.xml LineNumbers/@Print = 0), set through the saved options file.
Public Class LineNumberTests

    <Fact>
    Public Sub LinesWithConnectingLinesAreOutputWithoutLineNumbers()
        Dim rows As String() = Nothing
        Session.RunKeepingOptions(
            Sub(s)
                Dim off = Session.OptionsFile()
                off.SelectSingleNode("Options/LineNumbers/@Print").Value = "0"
                ' Disconnecting saves the options, so the file is written between unload and load.
                VSHost.Start.Disconnect(s.Dte)
                Session.OptionsFile(off)
                VSHost.Start.Connect(s.Dte, New VSNETcodePrint2008.Connect())
                s.Exec("Preview_CurrentProjectItem")
                rows = s.PreviewText().Split(ChrW(10))
            End Sub, "/edit", "ShapesVB/Shapes.vb")
        Assert.Contains("Namespace Geometry", rows)
        Assert.Contains("End Enum", rows)
    End Sub
End Class
