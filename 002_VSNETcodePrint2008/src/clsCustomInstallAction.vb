' Registers a Visual Studio add-in during setup and removes it on uninstall. Install rewrites the
' deploy .Addin file that sits beside this assembly so its Assembly element holds the installed
' assembly path. It then copies the file through CopyFileToFolder into the 8.0 Addins folder and
' then the 9.0 Addins folder under the common application data folder. Each copied path is stored
' in stateSaver under its own key, and Uninstall reads those keys back to delete the copies.
' Option Compare Text makes the element-name test case-insensitive.
Option Compare Text

Imports System.ComponentModel
Imports System.Configuration.Install

<RunInstaller(True)> _
Public Class clsCustomInstallAction
    Inherits System.Configuration.Install.Installer


#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not components Is Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    Private Const COMPONENT_NAME As String = "clsCustomInstallAction"
    ''' <summary>
    ''' Keys under which Install records each copied .Addin path; Uninstall must use the same keys
    ''' to find the files again.
    ''' </summary>
    Private Const STATE_SAVER_KEY_VS2005ADDIN_FILE_NAME As String = "VS2005AddinFilename"
    Private Const STATE_SAVER_KEY_VS2008ADDIN_FILE_NAME As String = "VS2008AddinFilename"

    Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Copies SourceFilename into TargetPath, creating the folder first if needed and overwriting
    ''' any file of the same name. It returns the full target path on success. If the source is
    ''' missing or any exception occurs, it shows a critical message box and returns String.Empty,
    ''' so callers test for an empty result instead of catching.
    ''' </summary>
    Private Function CopyFileToFolder(ByVal SourceFilename As String, ByVal TargetPath As String) As String
        Try
            Dim FileInfo As New System.IO.FileInfo(SourceFilename)
            Dim FileName As String = FileInfo.Name
            Dim Result As String

            If System.IO.Directory.Exists(TargetPath) = False Then
                System.IO.Directory.CreateDirectory(TargetPath)
            End If

            FileInfo = New System.IO.FileInfo(SourceFilename)
            If (FileInfo.Exists) Then
                Result = System.IO.Path.Combine(TargetPath, FileName)

                FileInfo.CopyTo(Result, True)

                Return Result
            Else
                Dim Message As String
                Message = String.Format("{0}: Failure to copy file '{1}' to folder '{2}'. Source file does not exist", _
                                        "CopyFileToFolder", _
                                        SourceFilename, _
                                        TargetPath _
                                       )
                MsgBox(Message, MsgBoxStyle.Critical)

                Return String.Empty
            End If

        Catch ex As Exception
            Dim Message As String
            Message = String.Format("{0}: Failure to copy file '{1}' to folder '{2}'. Error: '{3}'", _
                                    "CopyFileToFolder", _
                                    SourceFilename, _
                                    TargetPath, _
                                    ex.ToString _
                                   )
            MsgBox(Message, MsgBoxStyle.Critical)

            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Any failure while processing the add-in file is rethrown as an InstallException so setup
    ''' fails; the outer handler reports it and rethrows.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)
        Dim FileName As String = ""

        Try
            MyBase.Install(stateSaver)

            Dim Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim Addin As New Xml.XmlDocument
            Dim DeployFileName As String
            Dim TargetFileName As String = ""

            Dim ResultFileName As String
            Dim AssemblyFilePath As String = ""
            Dim ProductPath2005 As String
            Dim ProductPath2008 As String


            ProductPath2005 = System.IO.Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _
                "Microsoft\VisualStudio\8.0\Addins")
            ProductPath2008 = System.IO.Path.Combine( _
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), _
                "Microsoft\VisualStudio\9.0\Addins")

            ' Example: for Dir\Foo.dll the deploy file is Dir\Foo - To Deploy.Addin. It must exist
            ' beside the assembly, or Load throws and the install is aborted.
            DeployFileName = System.IO.Path.Combine( _
                System.IO.Path.GetDirectoryName(Assembly.Location), _
                System.IO.Path.GetFileNameWithoutExtension(Assembly.Location) & " - To Deploy.Addin")


            Dim TargetFileInfo As New System.IO.FileInfo(DeployFileName)

            Try
                Addin.Load(TargetFileInfo.FullName)

                ' Only the first child of Extensibility/Addin named Assembly is rewritten. If the
                ' Extensibility or Addin element is absent, Item gives Nothing, the loop throws
                ' and the install is aborted.
                For Each Node As Xml.XmlNode In Addin.Item("Extensibility").Item("Addin")
                    If Node.Name = "Assembly" Then
                        Node.InnerText = Assembly.Location
                        Exit For
                    End If
                Next

                FileName = "Save"
                ' The rewritten file is saved in place before copying, so both Addins folders
                ' receive the updated Assembly path.
                Addin.Save(TargetFileInfo.FullName)

                ResultFileName = CopyFileToFolder(TargetFileInfo.FullName, ProductPath2005)
                If (Not String.IsNullOrEmpty(ResultFileName)) Then
                    stateSaver.Add(STATE_SAVER_KEY_VS2005ADDIN_FILE_NAME, ResultFileName)

                    ' The 9.0 copy is attempted only when the 8.0 copy succeeded. A failed copy
                    ' only shows a message and records no key; the install itself carries on.
                    ResultFileName = CopyFileToFolder(TargetFileInfo.FullName, ProductPath2008)
                    If (Not String.IsNullOrEmpty(ResultFileName)) Then
                        stateSaver.Add(STATE_SAVER_KEY_VS2008ADDIN_FILE_NAME, ResultFileName)
                    End If
                End If

            Catch ex As Exception
                Throw New InstallException("Failure to process file '" & TargetFileInfo.FullName & "'. Error= " & ex.ToString & ". Installation will be aborted")
            End Try

        Catch ex As Exception
            ' Reports the error with the current trace context, then rethrows so the install still
            ' fails.
            ShowError(ex, g_objTrace.Context)
            Throw
        End Try
    End Sub


    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)
        Try
            Dim Assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim FileName As String


            ' When the key was never recorded and the lookup yields Nothing, File.Exists returns
            ' False and the delete is skipped.
            FileName = CStr(savedState.Item(STATE_SAVER_KEY_VS2005ADDIN_FILE_NAME))
            If (System.IO.File.Exists(FileName)) Then
                Try
                    ' Attributes are reset to Normal first so that a read-only copy can still be
                    ' deleted. Any delete error is ignored so that the other copy is still tried.
                    System.IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
                    System.IO.File.Delete(FileName)
                Catch ex As Exception
                End Try
            End If

            FileName = CStr(savedState.Item(STATE_SAVER_KEY_VS2008ADDIN_FILE_NAME))
            If (System.IO.File.Exists(FileName)) Then
                Try
                    System.IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
                    System.IO.File.Delete(FileName)
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            ' Errors are reported but not rethrown, so uninstall goes on.
            ShowError(ex, g_objTrace.Context)
        End Try
    End Sub
End Class
