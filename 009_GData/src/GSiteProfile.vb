''' <summary>
''' Holds a site profile (code, label, two paths and a list of per-descriptor items) and forwards
''' add, update, delete and find to GGlobal.MSiteProfile, passing itself and the commit flag
''' unchanged. FindItem picks one entry from Items by descriptor. FindProfileOfCurrentCashDesk
''' resolves the profile named by the current cash desk, but only on its first call.
''' </summary>
Public Class GSiteProfile
    Public Code As String
    Public Label As String

    Public CRMPhotoPath As String
    Public SharedDataPath As String

    Public Items As List(Of GSiteProfileItem) = New List(Of GSiteProfileItem)

    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = GGlobal.MSiteProfile.AddNewSiteProfile(Me, GCommit)
    End Function
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = GGlobal.MSiteProfile.UpdateSiteProfile(Me, GCommit)
    End Function
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MSiteProfile.DeleteSiteProfile(Me, GCommit)
    End Function
    Public Shared Function Find(ByVal Code As String) As GSiteProfile
        Find = GGlobal.MSiteProfile.FindSiteProfile(Code)
    End Function

    Public Function FindItem(ByVal itemType As GDeclaration.EDatabaseDescriptor) As GSiteProfileItem
        Dim item As GSiteProfileItem

        ' A Nothing list behaves like an empty one: no entry can match, so Nothing is returned.
        If Items Is Nothing Then Return Nothing

        ' Linear scan in list order; if several items share a descriptor, the first one wins.
        For Each item In Items
            If item.ItemType = itemType Then Return item
        Next

        Return Nothing
    End Function
    Public Shared Function MakeItemList() As GBasic.GItemList
        Return GBasic.GItemList.MakeListCodeOnly(GGlobal.MDB, "Select Code, Label FROM SiteProfile ORDER BY Code", "Code", "Label", GBasic.GDeclaration.ESortOrder.ESOAsc)
    End Function
    Public Shared Function FindProfileOfCurrentCashDesk() As GSiteProfile
        ' Static locals keep the result across calls. Once init is set, later calls return the
        ' same profile, or Nothing, without reading the cash desk again, even if it has changed
        ' since.
        Static TheProfile As GSiteProfile
        Static init As Boolean = False

        If Not init Then
            init = True

            If GCashDesk.GetCurrentCashDesk IsNot Nothing Then
                If Not String.IsNullOrEmpty(GCashDesk.GetCurrentCashDesk().SiteProfileCode.Value) Then
                    ' Cas normal
                    TheProfile = GSiteProfile.Find(GCashDesk.GetCurrentCashDesk().SiteProfileCode.Value)
                End If
            End If
        End If

        Return TheProfile
    End Function
End Class
