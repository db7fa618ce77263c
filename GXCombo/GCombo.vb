''' <summary>
''' A GComboBox filled from a database: the rows of SQL on the DSN (through GBasic's GMDB, so an
''' Access DSN or a SQL Server one), BoundColumn giving each row's code and ListField its label.
''' The rows are read when the list is first needed after DSN, SQL, BoundColumn or ListField
''' changed (all four set); the connection stays open until GConnectClose. BoundText is the chosen row's code, and
''' setting it chooses the row of that code; defText is the chosen row's label.
''' </summary>
Public Class GCombo
    Inherits GXComboBox.GComboBox

    Private mvarDSN As String = ""
    Private mvarSQL As String = ""
    Private mvarBoundColumn As String = ""
    Private mvarListField As String = ""
    Private mvarStale As Boolean
    Private mvarDB As GBasic.GMDB
    Private mvarDBDsn As String

    Public Property DSN() As String
        Get
            Return mvarDSN
        End Get
        Set(ByVal Value As String)
            mvarDSN = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return mvarSQL
        End Get
        Set(ByVal Value As String)
            mvarSQL = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property BoundColumn() As String
        Get
            Return mvarBoundColumn
        End Get
        Set(ByVal Value As String)
            mvarBoundColumn = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property ListField() As String
        Get
            Return mvarListField
        End Get
        Set(ByVal Value As String)
            mvarListField = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public ReadOnly Property defText() As String
        Get
            Dim item As GBasic.GItem = TryCast(SelectedItem, GBasic.GItem)
            Return If(item Is Nothing, "", item.Label)
        End Get
    End Property

    Public Sub GConnectClose()
        If mvarDB IsNot Nothing Then mvarDB.Dispose()
        mvarDB = Nothing
    End Sub

    Protected Overrides Sub EnsureItems()
        If Not mvarStale OrElse mvarDSN = "" OrElse mvarSQL = "" OrElse mvarBoundColumn = "" OrElse mvarListField = "" Then Return
        mvarStale = False
        Dim items As New GBasic.GItemList(False)
        If mvarDB Is Nothing OrElse mvarDBDsn <> mvarDSN Then
            GConnectClose()
            mvarDB = New GBasic.GMDB
            mvarDBDsn = mvarDSN
            If Not mvarDB.Init(mvarDSN) Then GConnectClose()
        End If
        Dim rows As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        If mvarDB IsNot Nothing AndAlso mvarDB.ExecuteQueryWithResult(mvarSQL, rows, count) Then
            Do While Not rows.EOF
                items.Add(New GBasic.GItem(GBasic.GBString.ConvertFromSQL(rows.rdoColumns(mvarBoundColumn).Value), "", GBasic.GBString.ConvertFromSQL(rows.rdoColumns(mvarListField).Value)))
                rows.MoveNext()
            Loop
            rows.Close()
        End If
        SetItemList(items)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then GConnectClose()
        MyBase.Dispose(disposing)
    End Sub
End Class
