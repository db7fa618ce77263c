' Exposes the shared GGlobal.GDI data object to COM clients, creating it when the first GDGlobal
' instance is constructed.
Imports System.Runtime.InteropServices
Imports GSafe

<ProgId("GDGlobal_NET.GDGlobal")> _
Public Class GDGlobal
    Public ReadOnly Property GD() As GGData
        Get
            Return GGlobal.GDI
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        ' Both statements after Then belong to the If, so InitOK is reset only when GDI is
        ' created, not on later constructions.
        If GGlobal.GDI Is Nothing Then GGlobal.GDI = New GGData : GGlobal.InitOK = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
