''' <summary>Entry point of the suite's sales library (its callers construct it; later parts add its members).</summary>
Public Class GSLGlobal
    Private Shared ReadOnly mvarGSL As New GGSale

    ''' <summary>The one GGSale of the process.</summary>
    Public ReadOnly Property GSL() As GGSale
        Get
            Return mvarGSL
        End Get
    End Property
End Class
