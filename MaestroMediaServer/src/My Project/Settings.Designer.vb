Namespace My

    'The program's settings, as Settings.settings declares them. hservs is a Hashtable, which
    'XmlSerializer refuses, so it is kept in binary form.
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        ' With SaveMySettingsOnExit (Application.myapp) the settings are saved when the program
        ' shuts down.
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                ' Mono's provider writes a value only once it has been set: set each to itself.
                For Each p As Global.System.Configuration.SettingsProperty In My.Settings.Properties
                    My.Settings(p.Name) = My.Settings(p.Name)
                Next
                My.Settings.Save()
            End If
        End Sub

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")> _
        Public Property ipaddress() As String
            Get
                Return CType(Me("ipaddress"), String)
            End Get
            Set(ByVal value As String)
                Me("ipaddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("8080")> _
        Public Property ipaddy() As String
            Get
                Return CType(Me("ipaddy"), String)
            End Get
            Set(ByVal value As String)
                Me("ipaddy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("itunes")> _
        Public Property player() As String
            Get
                Return CType(Me("player"), String)
            End Get
            Set(ByVal value As String)
                Me("player") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property servername() As String
            Get
                Return CType(Me("servername"), String)
            End Get
            Set(ByVal value As String)
                Me("servername") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("browser")> _
        Public Property browsertype() As String
            Get
                Return CType(Me("browsertype"), String)
            End Get
            Set(ByVal value As String)
                Me("browsertype") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property firstrun() As Boolean
            Get
                Return CType(Me("firstrun"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("firstrun") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property servers() As Global.System.Collections.ArrayList
            Get
                Return CType(Me("servers"), Global.System.Collections.ArrayList)
            End Get
            Set(ByVal value As Global.System.Collections.ArrayList)
                Me("servers") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.SettingsSerializeAsAttribute(Global.System.Configuration.SettingsSerializeAs.Binary)> _
        Public Property hservs() As Global.System.Collections.Hashtable
            Get
                Return CType(Me("hservs"), Global.System.Collections.Hashtable)
            End Get
            Set(ByVal value As Global.System.Collections.Hashtable)
                Me("hservs") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property bcast() As Boolean
            Get
                Return CType(Me("bcast"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("bcast") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")> _
        Public Property showupdate() As Boolean
            Get
                Return CType(Me("showupdate"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("showupdate") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("000000")> _
        Public Property minicolor() As String
            Get
                Return CType(Me("minicolor"), String)
            End Get
            Set(ByVal value As String)
                Me("minicolor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("http://www.updates.example/Downloads/_updateinfo/mms.txt")> _
        Public Property updateaddress() As String
            Get
                Return CType(Me("updateaddress"), String)
            End Get
            Set(ByVal value As String)
                Me("updateaddress") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Maestro_Media_Server.My.MySettings
            Get
                Return Global.Maestro_Media_Server.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
