<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GACSki370")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GACPermission")>

''' <summary>
''' The library's entry, as the parts create it (New GSDGlobal): GGSDC, GGSD370 and GGSDHS2 are
''' one instance each for the whole program.
''' </summary>
Public Class GSDGlobal
    Private Shared ReadOnly mvarGGSDC As New GGSDControl
    Private Shared ReadOnly mvarGGSD370 As New GGSD370
    Private Shared ReadOnly mvarGGSDHS2 As New GGSDHS2

    Public ReadOnly Property GGSDC() As GGSDControl
        Get
            Return mvarGGSDC
        End Get
    End Property

    Public ReadOnly Property GGSD370() As GGSD370
        Get
            Return mvarGGSD370
        End Get
    End Property

    Public ReadOnly Property GGSDHS2() As GGSDHS2
        Get
            Return mvarGGSDHS2
        End Get
    End Property
End Class

''' <summary>
''' The access control of the workstation: GPath\ini\GSDControl.ini names its kind ([AccessControl]
''' Type) and its database ([Database] SD370, a DSN made an Access DSN to GPath\DB\SD370.MDB when
''' missing; the database is created from SD370.sql). Init makes GAccessControl.CurrentAccessControl.
''' </summary>
Public Class GGSDControl
    Friend Config As GConfig
    Friend DSN As String = ""
    Friend MDB As GMDB

    ''' <summary>True when the workstation has an access control (Init found one).</summary>
    Public bSDControl As Boolean

    Public Function Init() As Boolean
        Dim GB As GGBasic = GBGlobal.GB
        Dim controlType As Integer
        Config = New GConfig(GB.ConcatDirectoryFile(GB.GPath, "ini\GSDControl.ini"))
        Config.ReadLong("AccessControl", "Type", 0, controlType)
        bSDControl = controlType <> GAccessControl.AccessControlTypeEnum.NONE
        GAccessControl.CurrentAccessControlType = CType(controlType, GAccessControl.AccessControlTypeEnum)
        GAccessControl.CurrentAccessControl = Nothing
        If Not bSDControl Then Return True

        Config.ReadString("Database", "SD370", "SD370", DSN)
        Dim source As New GDsn
        If Not source.Find(DSN) Then
            source.InitAccess(DSN, GB.ConcatDirectoryFile(GB.GPath, "DB\" & DSN & ".MDB"))
            If Not source.AddNew(False) Then Return False
        End If
        If Not ConnectDB() Then Return False
        GAccessControl.CurrentAccessControl = New GAccessControl
        Return True
    End Function

    Public Function ConnectDB() As Boolean
        If Not bSDControl Then Return True
        DisconnectDB()
        MDB = New GMDB
        Return MDB.Init(DSN)
    End Function

    Public Sub DisconnectDB()
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing
    End Sub

    ''' <summary>
    ''' The permission serial number of a permission id "ctnr_vct_skt" (leading zeros dropped),
    ''' preceded by the chip id of the card's serial number ("chip-serial") when it has one:
    ''' "12_0345_6" on "3-0012345678" gives "3-12-345-6". Nothing when the id is not of that form.
    ''' </summary>
    Public Function MakePSNR(ByVal PermissionId As String, ByVal CardSerialNumber As String) As String
        Dim parts() As String = If(PermissionId, "").Split("_"c)
        Dim numbers(2) As Integer
        If parts.Length <> 3 Then Return Nothing
        For i As Integer = 0 To 2
            If Not Integer.TryParse(parts(i), numbers(i)) Then Return Nothing
        Next
        Dim psnr As String = String.Join("-", numbers)
        Dim dash As Integer = InStr(CardSerialNumber, "-")
        If dash > 1 Then psnr = Left(CardSerialNumber, dash - 1).Trim() & "-" & psnr
        Return psnr
    End Function

    ''' <summary>Runs a query on the access-control database.</summary>
    Friend Function Query(ByVal Sql As String, ByRef Result As GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Dim count As Integer
        If MDB Is Nothing AndAlso Not ConnectDB() Then Return False
        Return MDB.ExecuteQueryWithParameters(Sql, Result, count, Values)
    End Function
End Class

''' <summary>
''' The connection to the SD370 server's database for one company (the database of the
''' access control, through GSDControl.ini's DSN).
''' </summary>
Public Class GGSD370
    Private mvarMDB As GMDB
    Private mvarCompanyCode As String = ""

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mvarMDB IsNot Nothing AndAlso mvarMDB.TestConnection()
        End Get
    End Property

    ''' <summary>Connects for the company; False when the workstation has no access control.</summary>
    Public Function InitSD370(ByVal CompanyCode As String) As Boolean
        mvarCompanyCode = CompanyCode
        Return ConnectSD370()
    End Function

    Public Function ConnectSD370() As Boolean
        Dim control As GGSDControl = New GSDGlobal().GGSDC
        If Not control.bSDControl Then
            GBGlobal.GB.Error.InitWithString("No access control for company " & mvarCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GGSD370", "ConnectSD370")
            Return False
        End If
        If mvarMDB IsNot Nothing Then mvarMDB.Dispose()
        mvarMDB = New GMDB
        If mvarMDB.Init(control.DSN) Then Return True
        mvarMDB = Nothing
        Return False
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        If mvarMDB Is Nothing AndAlso Not ConnectSD370() Then Return False
        Return mvarMDB.ExecuteQueryWithResultNoNbr(Query, Result)
    End Function
End Class

''' <summary>
''' The HS2 handshake with the access-control server (013_GHandShake), on the [HS2] settings of
''' GSDControl.ini; off when TransmitType is 0.
''' </summary>
Public Class GGSDHS2
    Friend ReadOnly Property IsOn() As Boolean
        Get
            Dim config As GConfig = New GSDGlobal().GGSDC.Config
            Dim transmitType As Integer
            Return config IsNot Nothing AndAlso config.ReadLong("HS2", "TransmitType", 0, transmitType) AndAlso transmitType <> 0
        End Get
    End Property

    ''' <summary>Sends the request made by Fill; Nothing when HS2 is off.</summary>
    Friend Function Send(ByVal Fill As Action(Of GHandShake.GRequest)) As GHandShake.GResponseView
        If Not IsOn Then Return Nothing
        Dim config As GConfig = New GSDGlobal().GGSDC.Config
        Dim request As New GHandShake.GRequest(config.HS2IssuerID, config.HS2ReceiverID)
        Fill(request)
        Return request.Send(config)
    End Function
End Class
