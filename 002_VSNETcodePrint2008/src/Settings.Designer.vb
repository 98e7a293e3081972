Option Strict On
Option Explicit On


<Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Friend NotInheritable Class Settings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared FileName As String
    Private Shared dsSettings As New DataSet()
    Private Shared defaultInstance As Settings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New Settings), Settings)

    Public Shared ReadOnly Property [Default]() As Settings
        Get
            Return defaultInstance
        End Get
    End Property

    Public Sub New()
        FileName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\settings.xml"
        If System.IO.File.Exists(FileName) Then
            dsSettings.ReadXml(FileName, XmlReadMode.Auto)
        Else
            dsSettings.Tables.Add("Settings")
            dsSettings.Tables(0).Columns.Add("!!Default", GetType(String))
            dsSettings.Tables(0).Rows.Add(New Object() {""})
        End If
    End Sub

    Public Shared Function GetSetting(ByVal SettingName As String, ByVal DefaultValue As String) As String
        'get the datatable
        With dsSettings.Tables(0)
            'does the field exist ?
            If Not .Columns.Contains(SettingName) Then
                'create the setting and store the default value 
                SaveSetting(SettingName, DefaultValue)
                Return DefaultValue
            End If
            'return the value 
            Return .Rows(0)(SettingName).ToString
        End With
    End Function

    Public Shared Sub SaveSetting(ByVal SettingName As String, ByVal Value As String)
        'get the datatable
        With dsSettings.Tables(0)
            ' doesn't exists 
            If Not .Columns.Contains(SettingName) Then
                .Columns.Add(SettingName, GetType(String))
            End If
            'change the value 
            .Rows(0)(SettingName) = Value
        End With
    End Sub

End Class

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.VSNETcodePrint2008.Settings
            Get
                Return Global.VSNETcodePrint2008.Settings.Default
            End Get
        End Property
    End Module
End Namespace
