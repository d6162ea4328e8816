''' <summary>
''' The program's settings (My.MySettings), read from its .exe.config.
''' </summary>
Friend Module AppConfig
    Friend ReadOnly Property Current As My.MySettings
        Get
            Return My.MySettings.GetInstance()
        End Get
    End Property

    Friend ReadOnly Property rl As My.MySettings
        Get
            Return My.MySettings.GetInstance()
        End Get
    End Property
End Module
