Option Strict Off
Option Explicit On
Imports GBasic

''' <summary>
''' Typed collection of GSOOrder. All of its behaviour comes from GGenericCollection.
''' </summary>
Public Class GCollectionGSOOrder
    Inherits GBasic.GGenericCollection(Of GSOOrder)

    Public Sub New()
        MyBase.New()
    End Sub
End Class
