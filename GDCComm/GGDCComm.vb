''' <summary>The commercial-services contract component: contracts with their price groups (ContractPriceGroup) in GDCComm.MDB; allowed by the company's service SGDCommContract.</summary>
Public Class GGDCComm
    Inherits GDCBlock.GDCComponent

    Public Sub New()
        MyBase.New("GDCComm", "SGDCommContract", GData.GDeclaration.EContractCUType.ECCUTCommContract)
    End Sub

    Public Overrides Function CreateContract() As GData.GAbstractGContract
        Return New GDCBlock.GDCContract(Me)
    End Function
End Class
