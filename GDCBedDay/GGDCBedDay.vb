''' <summary>The bed-day contract component: contracts that hold one price group and one ticket, in GDCBedDay.MDB; allowed by the company's service SGDBedDayContract.</summary>
Public Class GGDCBedDay
    Inherits GDCBlock.GDCComponent

    Public Sub New()
        MyBase.New("GDCBedDay", "SGDBedDayContract", GData.GDeclaration.EContractCUType.ECCUTBedDayContract)
    End Sub

    Public Overrides Function CreateContract() As GData.GAbstractGContract
        Return New GDCBlock.GDCPriceGroupContract(Me)
    End Function
End Class
