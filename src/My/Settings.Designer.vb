Namespace My

    ''' <summary>
    ''' The user settings of Settings.settings. They are saved when the program closes, because
    ''' MyApplication sets SaveMySettingsOnExit.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        Private Shared addedHandler As Boolean
        Private Shared addedHandlerLockObject As New Object

        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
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

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property passwordsave() As String
            Get
                Return CType(Me("passwordsave"), String)
            End Get
            Set(ByVal value As String)
                Me("passwordsave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property servernamesave() As String
            Get
                Return CType(Me("servernamesave"), String)
            End Get
            Set(ByVal value As String)
                Me("servernamesave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property usernamesave() As String
            Get
                Return CType(Me("usernamesave"), String)
            End Get
            Set(ByVal value As String)
                Me("usernamesave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property loginsave() As Boolean
            Get
                Return CType(Me("loginsave"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("loginsave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property foldersave() As String
            Get
                Return CType(Me("foldersave"), String)
            End Get
            Set(ByVal value As String)
                Me("foldersave") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property foldersave_input() As String
            Get
                Return CType(Me("foldersave_input"), String)
            End Get
            Set(ByVal value As String)
                Me("foldersave_input") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.EMFAC2011_HD.My.MySettings
            Get
                Return Global.EMFAC2011_HD.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
