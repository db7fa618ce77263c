Imports System.IO
Imports System.Net

''' <summary>
''' The destination of a transmission, chosen from a transmission configuration: a network share
''' (a folder), an FTP server (NetworkPath host[:port][/folder], login UserModem and Password), or a
''' mail address (NetworkPath, sent through the SMTP server of GT.ConfigMail with GUI's
''' SendToEMail). Paths on the destination are relative to its data folder. The modem was dropped
''' by the suite itself.
''' </summary>
Public Class GTransNet
    ''' <summary>What SendFile checks after a copy: nothing.</summary>
    Public Enum ECheckCopy
        ECCNone = 0
    End Enum

    Private mvarConfig As GTransmissionConfig

    Private Shared ReadOnly Property GT() As GGTransmission
        Get
            Return GGlobal.GTI
        End Get
    End Property

    ''' <summary>Selects and tests the destination of Config (CashDesk is the sending desk): the folder must exist, the FTP server must answer.</summary>
    Public Function SelectDestination(ByVal Config As GTransmissionConfig, ByVal CashDesk As GData.GCashDesk) As Boolean
        CloseSession()
        Select Case Config.Current
            Case GDeclaration.ECurrentTransmission.ENetworkPath
                If Config.UseFTP.Value Then
                    Try
                        Using Request(Config, "", WebRequestMethods.Ftp.ListDirectory).GetResponse()
                        End Using
                    Catch ex As WebException
                        GT.SetError(ex.Message, "SelectDestination", Config.NetworkPath.Value)
                        Return False
                    End Try
                ElseIf Not GBGlobal.GB.DirIsAccessible(Config.NetworkPath.Value) Then
                    GT.SetError("Destination not accessible", "SelectDestination", Config.NetworkPath.Value)
                    Return False
                End If
            Case GDeclaration.ECurrentTransmission.EMessageExchange
                If Config.NetworkPath.Value = "" OrElse Not GT.ConfigMail.Load(Config.CompanyCode.Value) OrElse Not GT.ConfigMail.IsValid() Then
                    GT.SetError("No mail address or mail server", "SelectDestination", Config.NetworkPath.Value)
                    Return False
                End If
            Case GDeclaration.ECurrentTransmission.CTModem
                GT.SetError("Modem connections are no longer supported", "SelectDestination", Config.CashDeskCode.Value)
                Return False
            Case Else
                GT.SetError("No means of transmission", "SelectDestination", Config.CashDeskCode.Value)
                Return False
        End Select
        mvarConfig = Config
        Return True
    End Function

    Public Sub CloseSession()
        mvarConfig = Nothing
    End Sub

    Private ReadOnly Property IsFolder() As Boolean
        Get
            Return mvarConfig.Current = GDeclaration.ECurrentTransmission.ENetworkPath AndAlso Not mvarConfig.UseFTP.Value
        End Get
    End Property

    Private ReadOnly Property IsMail() As Boolean
        Get
            Return mvarConfig.Current = GDeclaration.ECurrentTransmission.EMessageExchange
        End Get
    End Property

    ''' <summary>
    ''' A destination folder must hold the same season ([Season] Code of its INI\GSeason.ini) as
    ''' this site; Strict also refuses a folder without it. FTP and mail carry no season.
    ''' </summary>
    Public Function TestSeason(ByVal Strict As Boolean) As Boolean
        If mvarConfig Is Nothing OrElse Not IsFolder Then Return True
        Dim file As String = GBGlobal.GB.ConcatDirectoryFile(mvarConfig.NetworkPath.Value, "INI\GSeason.ini")
        Dim code As String = ""
        If GBGlobal.GB.FileIsAccessible(file) Then
            Call New GConfig(file).ReadString("Season", "Code", "", code)
        ElseIf Not Strict Then
            Return True
        End If
        If code = GBGlobal.GB.ActiveSeasonCode Then Return True
        GT.SetError("The destination is in another season", "TestSeason", code)
        Return False
    End Function

    ''' <summary>A destination folder must not be this site's own data folder.</summary>
    Public Function TestPathNotEqualGPath() As Boolean
        If mvarConfig Is Nothing OrElse Not IsFolder Then Return True
        If Not String.Equals(Path.GetFullPath(GGTransmission.LocalPath(mvarConfig.NetworkPath.Value)).TrimEnd("/"c, "\"c), Path.GetFullPath(GGTransmission.LocalPath(GBGlobal.GB.GPath)).TrimEnd("/"c, "\"c), StringComparison.OrdinalIgnoreCase) Then Return True
        GT.SetError("The destination is this site's own data folder", "TestPathNotEqualGPath", mvarConfig.NetworkPath.Value)
        Return False
    End Function

    ''' <summary>Makes sure the folder Base\RelDir of PathType exists on the destination (mail has no folders).</summary>
    Public Function IsDestinationOK(ByVal PathType As GDeclaration.EPathType, ByVal Base As String, ByVal RelDir As String) As Boolean
        If mvarConfig Is Nothing Then
            GT.SetError("No destination selected", "IsDestinationOK")
            Return False
        End If
        Dim folder As String = RemotePath(PathType, Join(Base, RelDir))
        If IsMail Then Return True
        If IsFolder Then
            If GBGlobal.GB.MakeDirectory(GBGlobal.GB.ConcatDirectoryFile(mvarConfig.NetworkPath.Value, folder)) Then Return True
            GT.SetError(GBGlobal.GB.Error.message.Message, "IsDestinationOK", folder)
            Return False
        End If
        ' FTP: each folder of the path is made; one that exists already answers with an error.
        Dim made As String = ""
        For Each part As String In folder.Split(New Char() {"\"c}, StringSplitOptions.RemoveEmptyEntries)
            made = Join(made, part)
            Try
                Using Request(mvarConfig, made, WebRequestMethods.Ftp.MakeDirectory).GetResponse()
                End Using
            Catch ex As WebException
            End Try
        Next
        Return True
    End Function

    ''' <summary>Sends the local file LocalFile to RemoteFile (relative to the folder of PathType), or mails it.</summary>
    Public Function SendFile(ByVal PathType As GDeclaration.EPathType, ByVal LocalFile As String, ByVal RemoteFile As String, ByVal CheckCopy As ECheckCopy, ByVal BatchMode As Boolean) As Boolean
        If mvarConfig Is Nothing Then
            GT.SetError("No destination selected", "SendFile", RemoteFile)
            Return False
        End If
        Dim target As String = RemotePath(PathType, RemoteFile)
        If IsFolder Then
            If GBGlobal.GB.CopyFile(LocalFile, GBGlobal.GB.ConcatDirectoryFile(mvarConfig.NetworkPath.Value, target), True) Then Return True
            GT.SetError(GBGlobal.GB.Error.message.Message, "SendFile", target)
            Return False
        ElseIf IsMail Then
            Dim mail As New GUI.MSMailParam
            With GT.ConfigMail
                mail.MSMail_Server = .SmtpServer : mail.MSMail_Port = .SmtpPort : mail.MSMail_SSL = .UseSSL
                mail.MSMail_User = .SmtpLogin : mail.MSMail_Password = .SmtpPassword : mail.MSMail_From = .Sender
            End With
            mail.MSMail_ToList = mvarConfig.NetworkPath.Value
            mail.MSMail_Subject = target
            mail.MSMail_AttachmentName = GGTransmission.LocalPath(LocalFile)
            If GUI.GGUI.SendToEMail(mail) Then Return True
            GT.SetError(GBGlobal.GB.Error.message.Message, "SendFile", mvarConfig.NetworkPath.Value)
            Return False
        End If
        Try
            Using client As New WebClient
                client.Credentials = New NetworkCredential(mvarConfig.UserModem.Value, mvarConfig.Password.Value)
                client.UploadFile(Uri(mvarConfig, target), WebRequestMethods.Ftp.UploadFile, GGTransmission.LocalPath(LocalFile))
            End Using
            Return True
        Catch ex As WebException
            GT.SetError(ex.Message, "SendFile", target)
            Return False
        End Try
    End Function

    ''' <summary>Fetches RemoteFile (relative to the folder of PathType) from a folder or FTP destination into LocalFile.</summary>
    Friend Function ReceiveFile(ByVal PathType As GDeclaration.EPathType, ByVal RemoteFile As String, ByVal LocalFile As String) As Boolean
        Dim source As String = RemotePath(PathType, RemoteFile)
        If IsFolder Then
            If GBGlobal.GB.CopyFile(GBGlobal.GB.ConcatDirectoryFile(mvarConfig.NetworkPath.Value, source), LocalFile, True) Then Return True
            GT.SetError(GBGlobal.GB.Error.message.Message, "ReceiveFile", source)
            Return False
        ElseIf IsMail Then
            GT.SetError("A mail destination cannot be read", "ReceiveFile", source)
            Return False
        End If
        Try
            Using client As New WebClient
                client.Credentials = New NetworkCredential(mvarConfig.UserModem.Value, mvarConfig.Password.Value)
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(GGTransmission.LocalPath(LocalFile))))
                client.DownloadFile(Uri(mvarConfig, source), GGTransmission.LocalPath(LocalFile))
            End Using
            Return True
        Catch ex As WebException
            GT.SetError(ex.Message, "ReceiveFile", source)
            Return False
        End Try
    End Function

    Private Shared Function RemotePath(ByVal PathType As GDeclaration.EPathType, ByVal Name As String) As String
        Select Case PathType
            Case GDeclaration.EPathType.EPTWorkTrans
                Return Join("WorkTrans", Name)
            Case GDeclaration.EPathType.PTPackage
                Return Join("WorkTrans\Package", Name)
            Case Else
                Return If(Name, "")
        End Select
    End Function

    Private Shared Function Join(ByVal Folder As String, ByVal Name As String) As String
        If String.IsNullOrEmpty(Folder) Then Return If(Name, "").Trim("\"c)
        If String.IsNullOrEmpty(Name) Then Return Folder.Trim("\"c)
        Return Folder.Trim("\"c) & "\" & Name.Trim("\"c)
    End Function

    ''' <summary>The FTP address of a path on the server of Config: ftp://NetworkPath/path, each name of path escaped.</summary>
    Private Shared Function Uri(ByVal Config As GTransmissionConfig, ByVal RemotePath As String) As Uri
        Dim root As String = Config.NetworkPath.Value.Replace("\"c, "/"c).TrimEnd("/"c)
        If Not root.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then root = "ftp://" & root
        Return New Uri(root & "/" & String.Join("/", Array.ConvertAll(RemotePath.Split("\"c, "/"c), AddressOf System.Uri.EscapeDataString)))
    End Function

    Private Shared Function Request(ByVal Config As GTransmissionConfig, ByVal RemotePath As String, ByVal Method As String) As FtpWebRequest
        Dim r As FtpWebRequest = CType(WebRequest.Create(Uri(Config, RemotePath)), FtpWebRequest)
        r.Method = Method
        r.Credentials = New NetworkCredential(Config.UserModem.Value, Config.Password.Value)
        Return r
    End Function
End Class
