''' <summary>The ride (pay-per-use) contract component: contracts with their price groups (ContractPriceGroup, and the linked pairs of ContractPriceGroupLink) in GDCRide.MDB; allowed by the company's service SGDRideContract.</summary>
Public Class GGDCRide
    Inherits GDCBlock.GDCComponent

    Public Sub New()
        MyBase.New("GDCRide", "SGDRideContract", GData.GDeclaration.EContractCUType.ECCUTRideContract)
    End Sub

    Public Overrides Function CreateContract() As GData.GAbstractGContract
        Return New GContract(Me)
    End Function
End Class
