Namespace Global.TALMEBEX.Services.ObrefenEBTHost.ServiceModel

    ''' <summary>
    ''' How the calling application is connected: Online (2) stores the request as a diffgram
    ''' instead of calling the host; Offline (4) reprocesses under the disconnected session of the
    ''' settings.
    ''' </summary>
    Public Enum ConnectedTypes As Byte
        Online = 2
        Offline = 4
    End Enum

End Namespace
