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

    ''' <summary>Adds the lines in their order (024 frmOrderList: the orders to print).</summary>
    Public Sub AddRange(ByVal Items As IEnumerable(Of GSOOrder))
        For Each item As GSOOrder In Items
            Add(item)
        Next
    End Sub
End Class
