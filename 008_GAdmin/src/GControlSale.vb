''' <summary>
''' The cash desk's closing database, GLocalPath\LocalDB\GControlSale.MDB (CCashState, model of
''' 007), behind DSN GControlSale: MDBCS is opened on first use.
''' </summary>
Public Class GControlSale
    Private mvarMDBCS As GMDB

    Public ReadOnly Property MDBCS() As GMDB
        Get
            If mvarMDBCS Is Nothing Then
                GDsn.MakeDsnAccess("GControlSale", GB.GLocalPath & "\LocalDB\GControlSale.MDB").Save(False)
                mvarMDBCS = New GMDB
                mvarMDBCS.Init("GControlSale")
            End If
            Return mvarMDBCS
        End Get
    End Property
End Class
