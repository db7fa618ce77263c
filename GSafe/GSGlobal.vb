''' <summary>
''' Entry object of GSafe, the suite's rights library: GSA returns the one GGSafe of the process.
''' </summary>
Public Class GSGlobal
    Private Shared ReadOnly _gsa As New GGSafe

    Public ReadOnly Property GSA() As GGSafe
        Get
            Return _gsa
        End Get
    End Property
End Class

''' <summary>Constants that the callers import from GSafe.</summary>
Public Module GConstant
    ''' <summary>Level of the errors that GData raises for a failed calculation.</summary>
    Public Const ErrorLevel As GBasic.GDeclaration.EErrorLevel = GBasic.GDeclaration.EErrorLevel.ELError
End Module
