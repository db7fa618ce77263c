' Typed GGenericCollection of GPaymentOrder that only adds a parameterless constructor.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GCollectionGPaymentOrder
    Inherits GBasic.GGenericCollection(Of GPaymentOrder)

    Public Sub New()
        MyBase.New()
    End Sub
End Class
