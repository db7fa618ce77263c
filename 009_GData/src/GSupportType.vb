''' <summary>
''' Holds a support type (codes, label, media kind, erase length) and delegates each operation to
''' GGlobal.MPrinting with no local validation. Add and update pass an array of GCoderHeating
''' entries along with the type. The heating lookups key on this type's Code and CompanyCode.
''' </summary>
Public Class GSupportType
    Public CompanyCode As String
    Public Code As String
    Public Label As String
    Public Kind As GDevice.MediaKind
    Public EraseLength As Integer

    Public Function AddNew(ByVal coderHeatings As GCoderHeating(), ByVal GCommit As Boolean) As Boolean
        AddNew = GGlobal.MPrinting.AddNewSupportType(Me, coderHeatings, GCommit)
    End Function
    Public Function Update(ByVal coderHeatings As GCoderHeating(), ByVal GCommit As Boolean) As Boolean
        Update = GGlobal.MPrinting.UpdateSupportType(Me, coderHeatings, GCommit)
    End Function
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Delete = GGlobal.MPrinting.DeleteSupportType(Me, GCommit)
    End Function
    Public Function FindAllCoderHeatings() As GCoderHeating()
        FindAllCoderHeatings = GGlobal.MPrinting.FindAllCoderHeating(CompanyCode, Code)
    End Function
    Public Function FindCoderHeating(ByVal CoderFamily As GDevice.CoderFamily, ByVal cashDesk As GBasic.GCodeAndCompany) As GCoderHeating
        ' Builds the key as (Code, CompanyCode), in that order, for GCodeAndCompany, then narrows
        ' the lookup by coder family and cash desk.
        FindCoderHeating = GGlobal.MPrinting.FindCoderHeating(New GBasic.GCodeAndCompany(Code, CompanyCode), CoderFamily, cashDesk)
    End Function
    Public Shared Function Find(ByVal CompanyCode As String, ByVal Code As String) As GSupportType
        Return GGlobal.MPrinting.FindSupportType(CompanyCode, Code)
    End Function

    ''' <summary>
    ''' This overload, looking up by kind, returns a collection, unlike the single-record lookup by
    ''' code.
    ''' </summary>
    Public Shared Function Find(ByVal CompanyCode As String, ByVal Kind As GDevice.MediaKind) As GBasic.GGenericCollection(Of GSupportType)
        Return GGlobal.MPrinting.FindSupportTypeByKind(CompanyCode, Kind)
    End Function

    Public Shared Function MakeItemList(Company As GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        ' Delegates to the shared item-list builder with the table name SupportType.
        Return GGData.MakeDefaultItemList("SupportType", Company, WithSuppliers)
    End Function
End Class
