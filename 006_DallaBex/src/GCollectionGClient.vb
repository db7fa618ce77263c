' Typed GGenericCollection of GClient that only adds a parameterless constructor.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GCollectionGClient
    Inherits GBasic.GGenericCollection(Of GClient)

    Public Sub New()
        MyBase.New()
    End Sub
End Class
