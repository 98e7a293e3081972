''' <summary>
''' These tests run the add-in's custom install action against the machine's common application data
''' folder. They check that Install writes an .Addin file naming the assembly into the 8.0 and 9.0
''' Addins folders, and that Uninstall removes those files. Folders that were missing and files that
''' already existed are recorded first, so the Finally block can put the machine back as it was.
''' </summary>
Public Class InstallerTests
    ' Installs the add-in file into the host's add-in folders and uninstalls it again, as installutil does;
    ' folders and files that were not there before are removed afterwards, earlier ones restored.
    <Fact>
    Public Sub InstallCopiesAddinPointingAtAssemblyAndUninstallRemovesIt()
        Dim root = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim dirs = {"Microsoft", "Microsoft\VisualStudio", "Microsoft\VisualStudio\8.0", "Microsoft\VisualStudio\8.0\Addins",
                    "Microsoft\VisualStudio\9.0", "Microsoft\VisualStudio\9.0\Addins"}.Select(Function(d) Path.Combine(root, d)).ToArray()
        Dim files = {dirs(3), dirs(5)}.Select(Function(d) Path.Combine(d, "VSNETcodePrint2008 - To Deploy.Addin")).ToArray()
        ' Only folders missing before the test are deleted afterwards; reversing the list puts the
        ' deepest folders first.
        Dim newDirs = dirs.Where(Function(d) Not Directory.Exists(d)).Reverse().ToArray()
        Dim oldFiles = files.Where(Function(f) File.Exists(f)).ToDictionary(Function(f) f, Function(f) File.ReadAllBytes(f))
        Dim dll = GetType(VSNETcodePrint2008.clsCustomInstallAction).Assembly.Location
        Dim deploy = Path.Combine(Path.GetDirectoryName(dll), "VSNETcodePrint2008 - To Deploy.Addin")
        ' The deploy file next to the assembly is kept as bytes and written back in Finally, so
        ' any change made to it during install is undone.
        Dim deployBytes = File.ReadAllBytes(deploy)
        Try
            Dim installer As New VSNETcodePrint2008.clsCustomInstallAction
            Dim state As New Hashtable
            installer.Install(state)
            For Each f In files
                ' Install must record each file it wrote among the values of the state table,
                ' which is then passed to Uninstall.
                Assert.Contains(f, state.Values.Cast(Of String))
                Assert.Contains("<Assembly>" & dll & "</Assembly>", File.ReadAllText(f))
            Next
            installer.Uninstall(state)
            Assert.All(files, Sub(f) Assert.False(File.Exists(f)))
        Finally
            File.WriteAllBytes(deploy, deployBytes)
            For Each f In oldFiles.Keys
                File.WriteAllBytes(f, oldFiles(f))
            Next
            For Each d In newDirs
                If Directory.Exists(d) Then Directory.Delete(d, True)
            Next
        End Try
    End Sub
End Class
