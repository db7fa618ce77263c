''' <summary>
''' The global object of GTransmission: every part reaches the same GGTransmission through
''' GTGlobal.GT (Shared, so both GTransmission.GTGlobal.GT and an instance's GT work).
''' </summary>
Public Class GTGlobal
    Public Shared ReadOnly Property GT() As GGTransmission
        Get
            Return GGlobal.GTI
        End Get
    End Property
End Class

''' <summary>The library's own global: the one GGTransmission (GTI) that its classes use.</summary>
Public Module GGlobal
    Public ReadOnly GTI As New GGTransmission
End Module
