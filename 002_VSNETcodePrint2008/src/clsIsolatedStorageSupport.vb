' Keeps XML files in per-user, per-assembly isolated storage under one root folder fixed at
' start-up. Initialse must run first: it opens the store and records the root, and every other
' method uses both. CopyFile and SaveOptions write a document into the root, and ReadOptions reads
' one back. FileExists and DeleteFile also work inside that root. All failures after start-up go
' through Main.ShowError instead of reaching the caller.
Imports System.IO
Imports System.Xml
Imports System.IO.IsolatedStorage
Imports System.Security.Permissions

Public Class clsIsolatedStorageSupport
    Dim COMPONENT_NAME As String = "clsIsolatedStorageSupport"
    ''' <summary>
    ''' Store handle. It stays Nothing until Initialse succeeds, and every later method calls
    ''' through it.
    ''' </summary>
    Dim m_isf As IsolatedStorageFile = Nothing
    ''' <summary>
    ''' Folder inside the store that holds the files. Methods build their paths by combining it with
    ''' a name, for example "Options" plus "a.xml" gives "Options\a.xml".
    ''' </summary>
    Dim m_RootPath As String
    'Initilse
    Friend Function Initialse(ByVal FilePath As String) As Boolean
        ' Demand below throws if this assembly lacks the permission, so success is only set once
        ' the store is actually opened.
        Initialse = True
        Dim perm As IsolatedStoragePermission = New IsolatedStorageFilePermission(PermissionState.Unrestricted)
        perm.UsageAllowed = IsolatedStorageContainment.AssemblyIsolationByUser
        ' The permission asks for assembly-by-user isolation with a quota of 512. A failed demand
        ' leaves m_isf and m_RootPath unset, and the caller sees False.
        perm.UserQuota = 512
        Try
            perm.Demand()
            Initialse = True
            m_isf = IsolatedStorageFile.GetUserStoreForAssembly
            m_RootPath = FilePath
        Catch ex As Exception
            Initialse = False
        End Try
    End Function
    'CreateDirectory
    Friend Sub CreateDirectory(ByVal Name As String)
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "CreateDirectory")

            ' Checking first means a folder that already exists is left alone.
            If DirectoryExists(Name) = False Then
                m_isf.CreateDirectory(Name)
            End If
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Sub
    'DirectoryExists
    Friend Function DirectoryExists(ByVal Name As String) As Boolean
        DirectoryExists = False
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "DirectoryExists")
            'Try to get directories
            Try
                ' GetDirectoryNames returns the matches for the given name, so a non-empty array
                ' means the folder is there. Any exception, such as a bad path, is read as "does
                ' not exist".
                Dim dirNames() As String = m_isf.GetDirectoryNames(Name)
                DirectoryExists = (dirNames.Length <> 0)
                Exit Try
            Catch ex As Exception
                DirectoryExists = False
            End Try

        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Function
    'FileExists
    Friend Function FileExists(ByVal Name As String) As Boolean
        Dim strErr As String = ""
        ' Preset to True. If only the trace call fails, the outer handler shows the error and this
        ' True is what the caller gets.
        FileExists = True
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "FileExists")

            'NOTE::
            'Storage FILES are stored in the root...files are effectively named using the
            'full path to ensure cross platform compatability.	Therefore, irrelevant of the path
            'specified, the file will be same.

            'in order to save getting it wrong the filepath is built incrementally...then recombined

            Try
                ' Any folders in Name are dropped and only the file name is looked up under the
                ' root. For example, "C:\work\opts.xml" with root "Options" checks
                ' "Options\opts.xml".
                Dim sNameOnly As String = System.IO.Path.GetFileName(Name)
                Dim Path As String = m_RootPath
                Path = System.IO.Path.Combine(Path, sNameOnly)
                Dim FileNames() As String = m_isf.GetFileNames(Path)
                FileExists = (FileNames.Length <> 0)
                Exit Try
            Catch ex As Exception
                FileExists = False
            End Try
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Function
    'DeleteDirectory
    Friend Sub DeleteDirectory(ByVal Name As String)
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "DeleteDirectory")
            ' A trailing backslash is added before the lookup, so "Options" and "Options\" are
            ' treated the same.
            If Name.EndsWith("\") = False Then
                Name = Name & "\"
            End If
            Dim dirNames() As String = m_isf.GetDirectoryNames(Name)
            If dirNames.Length <> 0 Then
                m_isf.DeleteDirectory(Name)
            End If
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Sub
    'DeleteFile
    Friend Sub DeleteFile(ByVal Name As String)
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "DeleteFile")
            'File deletion cannot be accomplished by passing a filespec to the DeleteFile function...
            'we need to delete each passed file from the folder for the processed filename only...not fullpath...
            Dim Path As String = System.IO.Path.Combine(m_RootPath, Name)

            Dim fileNames() As String = m_isf.GetFileNames(Path)
            ' Deleting only when the lookup finds the file keeps a missing file from raising an
            ' error.
            If fileNames.Length <> 0 Then
                m_isf.DeleteFile(Path)
            End If
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Sub
    'CopyFile
    Friend Sub CopyFile(ByVal Name As String)
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "CopyFile")

            ' The root folder is created on demand, so a first copy works on an empty store.
            If DirectoryExists(m_RootPath) = False Then
                Main.g_objTrace.LogTrace(String.Format("Create directory '{0}'", m_RootPath))
                CreateDirectory(m_RootPath)
            End If
            ' Create isFileStream for forcing data
            Dim Path As String = System.IO.Path.Combine(m_RootPath, System.IO.Path.GetFileName(Name))
            ' Create xmlDocument
            Dim xmlDoc As XmlDocument = New XmlDocument
            ' With no resolver, loading does not fetch external DTDs or entities that the source
            ' file may reference.
            xmlDoc.XmlResolver = Nothing
            Main.g_objTrace.LogTrace(String.Format("Load file into xmlDocument '{0}'", Name))
            ' Name here is a normal file-system path. The file must be well-formed XML, because it
            ' is parsed and then written back out rather than copied byte for byte.
            xmlDoc.Load(Name)            ' Load content from file
            Main.g_objTrace.LogTrace(String.Format("Create isFileStream for file '{0}'", Name))
            ' FileMode.Create overwrites any earlier copy with the same file name under the root.
            Using isFileStream As IsolatedStorageFileStream = New IsolatedStorageFileStream(Path, FileMode.Create, FileAccess.Write, m_isf)
                Main.g_objTrace.LogTrace(String.Format("Save file in IsoaltedStorage '{0}'", Name))
                xmlDoc.Save(isFileStream)   ' Save data to isolated storage
            End Using

        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Sub
    'SaveOptions
    Friend Sub SaveOptions(ByVal xmlDoc As XmlDocument, ByVal FileName As String)
        Dim strErr As String = ""
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "SaveOptions")
            Dim Path As String = System.IO.Path.Combine(m_RootPath, FileName)
            Main.g_objTrace.LogTrace(String.Format("Create IsolatedStorageFileStream for '{0}'", Path))
            ' Same as CopyFile: the file lands in the root and overwrites any earlier one, but the
            ' root folder is not created here.
            Using isFileStream As IsolatedStorageFileStream = New IsolatedStorageFileStream(Path, FileMode.Create, FileAccess.Write, m_isf)
                Main.g_objTrace.LogTrace(String.Format("Save XML file"))
                xmlDoc.Save(isFileStream)   ' Save data to isolated storage
            End Using
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Sub
    'ReadOptions
    Friend Function ReadOptions(ByVal storageFileName As String) As XmlDocument
        Dim strErr As String = ""
        ' The document is created before the Try, so a failed read returns an empty document
        ' rather than Nothing.
        ReadOptions = New XmlDocument
        ReadOptions.XmlResolver = Nothing
        Try
            Main.g_objTrace.SetContext(COMPONENT_NAME, "ReadOptions")
            Main.g_objTrace.LogTrace(String.Format("Create isFileStream for file '{0}'", storageFileName))
            ' storageFileName is opened as given, without the root prefix, so the caller must pass
            ' the full path inside the store.
            Using isFileStream As IsolatedStorageFileStream = New IsolatedStorageFileStream(storageFileName, FileMode.Open, FileAccess.Read, m_isf)
                Main.g_objTrace.LogTrace(String.Format("Load xmlDocument with options"))
                ReadOptions.Load(isFileStream)   ' Load data from isolated storage
            End Using
        Catch ex As Exception
            Main.ShowError(ex, strErr)
        End Try
    End Function
  
End Class
