' Typed GGenericCollection of GLimitCriteria that only adds a parameterless constructor.
Option Strict Off
Option Explicit On
Imports GBasic

Public Class GCollectionGLimitCriteria
    Inherits GBasic.GGenericCollection(Of GLimitCriteria)

    Public Sub New()
        MyBase.New()
    End Sub
End Class
