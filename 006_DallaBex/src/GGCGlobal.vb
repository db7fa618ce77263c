' Exposes the shared GGCI object through GGC. The first construction that finds GGCI as Nothing
' creates it and sets InitOk to False.
Option Strict Off
Option Explicit On

Imports GBasic
Public Class GGCGlobal
    'Accessor on the company code, user code 
    Public ReadOnly Property GGC() As GDallaBex
        Get
            GGC = GGCI
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        If GGCI Is Nothing Then
            GGCI = New GDallaBex
            InitOk = False
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
