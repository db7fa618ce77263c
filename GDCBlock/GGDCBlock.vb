''' <summary>The block contract component: contracts with their price groups (ContractPriceGroup) in GDCBlock.MDB; allowed by the company's service SGDBlockContract.</summary>
Public Class GGDCBlock
    Inherits GDCComponent

    Public Sub New()
        MyBase.New("GDCBlock", "SGDBlockContract", GData.GDeclaration.EContractCUType.ECCUTBlockContract)
    End Sub

    Public Overrides Function CreateContract() As GData.GAbstractGContract
        Return New GDCContract(Me)
    End Function
End Class
