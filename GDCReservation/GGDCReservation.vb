''' <summary>The reservation contract component: contracts that hold one price group and one ticket, in GDCReservation.MDB; allowed by the company's service SGDReservationContract, which GData's service list (GServiceDef) does not define yet, so no company holds it.</summary>
Public Class GGDCReservation
    Inherits GDCBlock.GDCComponent

    Public Sub New()
        MyBase.New("GDCReservation", "SGDReservationContract", GData.GDeclaration.EContractCUType.ECCUTReservationContract)
    End Sub

    Public Overrides Function CreateContract() As GData.GAbstractGContract
        Return New GDCBlock.GDCPriceGroupContract(Me)
    End Function
End Class
