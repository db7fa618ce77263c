''' <summary>A rights profile (table Profile) and the services it is allowed (CServices, keyed by service code).</summary>
Public Class GProfile
    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate
    Private _services As New Collection

    Public Property CServices() As Collection
        Get
            Return _services
        End Get
        Set(ByVal Value As Collection)
            _services = Value
        End Set
    End Property

    Private Shared ReadOnly Property GSA() As GGSafe
        Get
            Return New GSGlobal().GSA
        End Get
    End Property

    ''' <summary>Whether the profile holds the service ServiceCode.</summary>
    Public Function Allow(ByVal ServiceCode As String) As Boolean
        Return Not String.IsNullOrEmpty(ServiceCode) AndAlso _services.Contains(ServiceCode)
    End Function

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        If InsertDate.DateTimeIsNull() Then InsertDate.Value = Now
        If UpdateDate.DateTimeIsNull() Then UpdateDate.Value = Now
        Return GSA.Execute(GCommit, "INSERT INTO Profile (CompanyCode, Code, Label, InsertDate, UpdateDate) VALUES (@p0, @p1, @p2, @p3, @p4)", CompanyCode, Code, Label, InsertDate, UpdateDate)
    End Function

    ''' <summary>Allows the service to the profile.</summary>
    Public Function LinkAutorisation(ByVal Service As GService, ByVal GCommit As Boolean) As Boolean
        If Allow(Service.Code.Value) Then Return True
        If Not GSA.Execute(GCommit, "INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code) VALUES (@p0, @p1, @p2)", CompanyCode, Code, Service.Code) Then Return False
        _services.Add(Service, Service.Code.Value)
        Return True
    End Function

    ''' <summary>Allows every service of Services (a collection of GService) to the profile.</summary>
    Public Function AddAllAutorisations(ByVal Services As Collection, ByVal GCommit As Boolean) As Boolean
        If GCommit Then GSA.BeginTransaction()
        Dim ok As Boolean = True
        If Services IsNot Nothing Then
            For Each service As GService In Services
                ok = LinkAutorisation(service, False)
                If Not ok Then Exit For
            Next
        End If
        If GCommit Then GSA.EndTransaction(ok)
        Return ok
    End Function

    ''' <summary>The cashier leaves: the rights held in memory are dropped.</summary>
    Public Sub Disconnect()
        _services = New Collection
    End Sub
End Class
