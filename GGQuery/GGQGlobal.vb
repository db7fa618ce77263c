''' <summary>Entry point of the deferred-query library: the one GGGQuery.</summary>
Public Class GGQGlobal
    Private Shared ReadOnly _ggq As New GGGQuery

    Public ReadOnly Property GGQ() As GGGQuery
        Get
            Return _ggq
        End Get
    End Property
End Class

''' <summary>
''' The store of deferred writes: the DSN GGQuery, made when missing an Access DSN to
''' GPath/DB/GGQuery.MDB (through GBasic a missing database is created from GGQuery.sql).
''' A program in "by query" mode hands each write to a GQuery instead of running it.
''' </summary>
Public Class GGGQuery
    Public Const DSNName As String = "GGQuery"

    ''' <summary>Makes sure the DSN exists and its database opens; GBasic must be initialised.</summary>
    Public Function Init() As Boolean
        Dim dsn As New GBasic.GDsn
        If Not dsn.Find(DSNName) Then
            Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
            dsn.InitAccess(DSNName, gb.ConcatDirectoryFile(gb.GPath, "DB\GGQuery.MDB"))
            If Not dsn.AddNew(False) Then Return False
        End If
        Using db As New GBasic.GMDB
            Return db.Init(DSNName)
        End Using
    End Function
End Class

''' <summary>One deferred write: the SQL (Query) meant for the database of DSN.</summary>
Public Class GQuery
    Public DSN As New GBasic.GBString
    Public Query As New GBasic.GBString

    ''' <summary>Stores the write in the Query table of GGQuery's database; it is not run.</summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        Using db As New GBasic.GMDB
            If Not db.Init(GGGQuery.DSNName) Then Return False
            If GCommit AndAlso Not db.BeginTransaction() Then Return False
            Dim result As Boolean = db.ExecuteQueryWithParameters("INSERT INTO Query (InternalRef, DSN, Query, InsertDate) VALUES (@p0, @p1, @p2, @p3)", GBasic.GBGlobal.GB.InternalRef(), DSN.Value, Query.Value, Now)
            If GCommit Then db.EndTransaction(result)
            Return result
        End Using
    End Function
End Class
