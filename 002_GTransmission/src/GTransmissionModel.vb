Imports System.IO

''' <summary>
''' A transmission model, read from its .ini file (G7Path\Model\DataTransfer, or the user models
''' of GLocalPath\Transmission\UserModel): section [Model] with Code, Label, MenuIndex, Direction
''' (ETransmissionDirection), Hide and the 0/1 switches EnablePlanning, EnableTransDisk,
''' EnableSendNetwork, EnableReceiveNetwork, EnableIndirectTransmission, UseValidation,
''' AutoValidSendDisk, AutoValidSendNetwork; section [Files] lists the files it carries, relative
''' to the data folder GPath (wildcards allowed, %Company% is the company code). A model travels as
''' the package &lt;Code&gt;.g7data (a zip of those files), unpacked into the receiving site's GPath.
''' </summary>
Public Class GTransmissionModel
    ''' <summary>Where the model's data goes: from the master to the cash desks, from a cash desk to the master (accounting data), or from this site to any configured cash desk.</summary>
    Public Enum ETransmissionDirection
        ETSendReceiveMaster = 0
        ETSendReceiveAD = 1
        ETSendNetwork = 2
    End Enum

    Public Enum CheckReceiveStatus
        CRSNothing = 0
        CRSPending = 1
    End Enum

    Public Code As String = ""
    Public Label As String = ""
    Public MenuLabel As String = ""
    Public MenuIndex As Integer
    Public Hide As Boolean
    Public bUserModel As Boolean
    Public CodeAuthorizeSend As String = ""
    Public CodeAuthorizeRecv As String = ""
    Public Direction As ETransmissionDirection
    Public EnablePlanning As Boolean
    Public EnableTransDisk As Boolean
    Public EnableSendNetwork As Boolean
    Public EnableReceiveNetwork As Boolean
    Public EnableIndirectTransmission As Boolean
    Public UseValidation As Boolean
    Public AutoValidSendDisk As Boolean
    Public AutoValidSendNetwork As Boolean

    Private ReadOnly mvarPatterns As New List(Of String)
    Private mvarFiles As New GCollectionString
    Private mvarCompanyCode As String = ""

    Private Shared ReadOnly Property GB() As GGBasic
        Get
            Return GBGlobal.GB
        End Get
    End Property

    Public Function Init(ByVal FileName As String, ByVal CompanyCode As String) As Boolean
        mvarCompanyCode = CompanyCode
        If Not GB.FileIsAccessible(FileName) Then
            GGlobal.GTI.SetError("Transmission model not found", "GTransmissionModel.Init", FileName)
            Return False
        End If
        Dim file As New GConfig(FileName)
        Dim direction As Integer
        file.ReadString("Model", "Code", "", Code)
        If Code = "" Then
            GGlobal.GTI.SetError("The transmission model has no code", "GTransmissionModel.Init", FileName)
            Return False
        End If
        file.ReadString("Model", "Label", Code, Label)
        file.ReadLong("Model", "MenuIndex", 0, MenuIndex)
        file.ReadLong("Model", "Direction", 0, direction)
        Me.Direction = CType(direction, ETransmissionDirection)
        file.ReadBoolean("Model", "Hide", False, Hide)
        file.ReadBoolean("Model", "EnablePlanning", False, EnablePlanning)
        file.ReadBoolean("Model", "EnableTransDisk", False, EnableTransDisk)
        file.ReadBoolean("Model", "EnableSendNetwork", False, EnableSendNetwork)
        file.ReadBoolean("Model", "EnableReceiveNetwork", False, EnableReceiveNetwork)
        file.ReadBoolean("Model", "EnableIndirectTransmission", False, EnableIndirectTransmission)
        file.ReadBoolean("Model", "UseValidation", False, UseValidation)
        file.ReadBoolean("Model", "AutoValidSendDisk", False, AutoValidSendDisk)
        file.ReadBoolean("Model", "AutoValidSendNetwork", False, AutoValidSendNetwork)
        MenuLabel = Label
        Dim count As Short
        Dim keys() As String = Nothing, values() As String = Nothing
        mvarPatterns.Clear()
        If file.ReadSection("Files", count, keys, values) Then
            For i As Integer = 0 To count - 1
                mvarPatterns.Add(values(i).Replace("%Company%", CompanyCode))
            Next
        End If
        Return True
    End Function

    ''' <summary>The package of the model: &lt;Code&gt;.g7data.</summary>
    Private ReadOnly Property PackageName() As String
        Get
            Return Code & ".g7data"
        End Get
    End Property

    ''' <summary>The validated package waiting in this site's WorkTrans\Package folder.</summary>
    Private ReadOnly Property LocalPackage() As String
        Get
            Return GB.ConcatDirectoryFile(GGlobal.GTI.GetLocalWorkTrans(), "Package\" & PackageName)
        End Get
    End Property

    ''' <summary>Finds the files of [Files] in GPath; none found is an error (nothing to send).</summary>
    Public Function SearchLocalFiles() As Boolean
        Dim root As String = GGTransmission.LocalPath(GB.GPath)
        mvarFiles = New GCollectionString
        For Each pattern As String In mvarPatterns
            Dim relative As String = GGTransmission.LocalPath(pattern)
            Dim folder As String = Path.Combine(root, If(Path.GetDirectoryName(relative), ""))
            If Directory.Exists(folder) Then
                For Each f As String In Directory.GetFiles(folder, Path.GetFileName(relative))
                    mvarFiles.Add(f)
                Next
            End If
        Next
        If mvarFiles.Count > 0 Then Return True
        GGlobal.GTI.SetError("Nothing to send", "SearchLocalFiles", Code)
        Return False
    End Function

    Private Function Pack(ByVal ZipFile As String) As Boolean
        If GB.ZIPFiles(GB.GPath, mvarFiles, ZipFile) Then Return True
        GGlobal.GTI.SetError(GB.Error.message.Message, "Pack", ZipFile)
        Return False
    End Function

    Private Function Unpack(ByVal ZipFile As String) As Boolean
        If Not GB.FileIsAccessible(ZipFile) Then
            GGlobal.GTI.SetError("Nothing to receive", "Unpack", ZipFile)
            Return False
        End If
        If GB.UnZIPFiles(ZipFile, GB.GPath, "*.*") Then Return True
        GGlobal.GTI.SetError(GB.Error.message.Message, "Unpack", ZipFile)
        Return False
    End Function

    ''' <summary>Makes the validated package in WorkTrans\Package, from which it is sent (indirect transmission, disk) or fetched by the cash desks. Search: look for the files first.</summary>
    Public Function PrepareIndirect(ByVal Search As Boolean) As Boolean
        If Search AndAlso Not SearchLocalFiles() Then Return False
        Return Pack(LocalPackage)
    End Function

    ''' <summary>Packs the files found and sends the package to the destination's WorkTrans folder.</summary>
    Public Function SendNetwork() As Boolean
        Dim zip As String = GB.ConcatDirectoryFile(GB.Temp, PackageName)
        Dim ok As Boolean = Pack(zip) AndAlso SendPackage(zip)
        File.Delete(GGTransmission.LocalPath(zip))
        Return ok
    End Function

    ''' <summary>Sends the validated package to the destination's WorkTrans folder.</summary>
    Public Function SendNetworkIndirect() As Boolean
        Return SendPackage(LocalPackage)
    End Function

    Private Function SendPackage(ByVal ZipFile As String) As Boolean
        Dim net As GTransNet = GGlobal.GTI.TransNet
        Return net.IsDestinationOK(GDeclaration.EPathType.EPTWorkTrans, "", "") AndAlso net.SendFile(GDeclaration.EPathType.EPTWorkTrans, ZipFile, PackageName, GTransNet.ECheckCopy.ECCNone, True)
    End Function

    ''' <summary>Writes the package to the removable drive (the validated one when the model validates on disk sends).</summary>
    Public Function SendDisk() As Boolean
        Dim target As String = GB.ConcatDirectoryFile(GB.Drive, PackageName)
        If UseValidation AndAlso AutoValidSendDisk Then
            If GB.CopyFile(LocalPackage, target, True) Then Return True
            GGlobal.GTI.SetError(GB.Error.message.Message, "SendDisk", target)
            Return False
        End If
        Return SearchLocalFiles() AndAlso Pack(target)
    End Function

    Public Function ReceiveDisk() As Boolean
        Return Unpack(GB.ConcatDirectoryFile(GB.Drive, PackageName))
    End Function

    ''' <summary>Unpacks ZipFile, or the package in the local WorkTrans folder, into GPath; the package of WorkTrans is deleted once received.</summary>
    Public Function ReceiveLocal(ByVal ZipFile As String, ByVal BatchMode As Boolean) As Boolean
        If String.IsNullOrEmpty(ZipFile) Then
            ZipFile = GB.ConcatDirectoryFile(GGlobal.GTI.GetLocalWorkTrans(), PackageName)
            If Not Unpack(ZipFile) Then Return False
            File.Delete(GGTransmission.LocalPath(ZipFile))
            Return True
        End If
        Return Unpack(ZipFile)
    End Function

    ''' <summary>Fetches the master's validated package (the destination selected in TransNet) into the local WorkTrans folder and receives it.</summary>
    Public Function ReceiveNetwork(ByVal BatchMode As Boolean) As Boolean
        Dim local As String = GB.ConcatDirectoryFile(GGlobal.GTI.GetLocalWorkTrans(), PackageName)
        Return GGlobal.GTI.TransNet.ReceiveFile(GDeclaration.EPathType.PTPackage, PackageName, local) AndAlso ReceiveLocal(Nothing, BatchMode)
    End Function

    ''' <summary>Whether the master (the destination selected in TransNet) holds a package of this model.</summary>
    Public Function CheckReceive() As CheckReceiveStatus
        Dim probe As String = GB.ConcatDirectoryFile(GB.Temp, "check-" & PackageName)
        If Not GGlobal.GTI.TransNet.ReceiveFile(GDeclaration.EPathType.PTPackage, PackageName, probe) Then Return CheckReceiveStatus.CRSNothing
        File.Delete(GGTransmission.LocalPath(probe))
        Return CheckReceiveStatus.CRSPending
    End Function
End Class

Public Class GCollectionGTransmissionModel
    Inherits GGenericCollection(Of GTransmissionModel)
End Class
