Namespace My

    ''' <summary>
    ''' Each property reads and writes the base class's string-keyed store, so the key passed to
    ''' Me(...) must match the property's name.
    ''' </summary>
    Friend NotInheritable Class MySettings
        Inherits ApplicationSettingsBase

        ''' <summary>
        ''' A single synchronized wrapper is shared by every caller, so reads and writes from
        ''' different threads go through the base class's locking.
        ''' </summary>
        Friend Shared ReadOnly DefaultInstance As MySettings = CType(Synchronized(New MySettings()), MySettings)

        ''' <summary>
        ''' Saves the settings when My.Application shuts down, as SaveMySettingsOnExit asks.
        ''' </summary>
        Shared Sub New()
            AddHandler My.Application.Shutdown, Sub() If My.Application.SaveMySettingsOnExit Then DefaultInstance.Save()
        End Sub

        ''' <summary>
        ''' The setting is user-scoped, so a saved change goes to the per-user config file; until
        ''' then the default string parses to a 640 by 480 size.
        ''' </summary>
        <UserScopedSetting(), DefaultSettingValue("640, 480")>
        Public Property MainFormSize As System.Drawing.Size
            Get
                Return Me("MainFormSize")
            End Get
            Set(ByVal value As System.Drawing.Size)
                Me("MainFormSize") = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' With HideModuleName, callers write My.Settings rather than naming this module.
    ''' </summary>
    <HideModuleName()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings As MySettings
            Get
                Return MySettings.DefaultInstance
            End Get
        End Property

    End Module

End Namespace
