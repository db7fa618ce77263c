' Typed GGenericCollection of GOrder that only adds a parameterless constructor.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GCollectionGOrder
    Inherits GBasic.GGenericCollection(Of GOrder)

    Public Sub New()
        MyBase.New()
    End Sub
End Class
