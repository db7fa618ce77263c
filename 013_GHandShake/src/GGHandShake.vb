' Runs one-time startup: initialises the shared GB object, then reads socket timeouts and a
' socket-time logging switch from LocalIni\GHandshake.ini under the local path.
Imports GBasic

Public Class GGHandShake

    Private Shared InitOK As Boolean

    Public Shared Function Init() As Boolean

        If InitOK Then Return True

        With GBasicGBGlobal_definst.GB
            Init = .Init()
        End With

        With New GConfig
            Call .Init(IO.Path.Combine(GBasicGBGlobal_definst.GB.GLocalPath, "LocalIni\GHandshake.ini"))

            ' Defaults apply when a key is absent: 2000 and 20000 for the timeouts, False for
            ' logging.
            Call .ReadLong("Param", "SocketSendTimeOut", 2000, SocketSendTimeOut)
            Call .ReadLong("Param", "SocketReadTimeOut", 20000, SocketReadTimeOut)

            Call .ReadBoolean("Param", "LogSocketTime", False, bLogSocketTime)

        End With

        InitOK = True

    End Function

End Class
