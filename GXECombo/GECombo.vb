''' <summary>
''' A GComboBox of the texts of one domain of a message database (GM*.mdb, table Message: Domain,
''' Code, Message, as GBasic's GMMessage reads it; opened by its path through GBasic's GMDBDAO):
''' each message is an item, its number the code. CodeLimit (a condition on Code, e.g.
''' "Code IN (2,4)") keeps only some of them; EmptyAllowed puts an empty choice first. BoundText is
''' the chosen message's number. The list is read when first needed after DatabaseName, Domain,
''' CodeLimit or EmptyAllowed changed. The message file holds one text per message, so Language
''' chooses nothing here.
''' </summary>
Public Class GECombo
    Inherits GXComboBox.GComboBox

    Private mvarDatabaseName As String = ""
    Private mvarDomain As String = ""
    Private mvarCodeLimit As String = ""
    Private mvarEmptyAllowed As Boolean
    Private mvarStale As Boolean
    Private mvarDB As GBasic.GMDBDAO

    Public Sub New()
        VisibleText = False
    End Sub

    Public Property Language() As String

    Public Property DatabaseName() As String
        Get
            Return mvarDatabaseName
        End Get
        Set(ByVal Value As String)
            mvarDatabaseName = If(Value, "")
            GConnectClose()
            mvarStale = True
        End Set
    End Property

    Public Property Domain() As String
        Get
            Return mvarDomain
        End Get
        Set(ByVal Value As String)
            mvarDomain = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property CodeLimit() As String
        Get
            Return mvarCodeLimit
        End Get
        Set(ByVal Value As String)
            mvarCodeLimit = If(Value, "")
            mvarStale = True
        End Set
    End Property

    Public Property EmptyAllowed() As Boolean
        Get
            Return mvarEmptyAllowed
        End Get
        Set(ByVal Value As Boolean)
            mvarEmptyAllowed = Value
            mvarStale = True
        End Set
    End Property

    Public Sub GConnectClose()
        If mvarDB IsNot Nothing Then mvarDB.Dispose()
        mvarDB = Nothing
    End Sub

    Protected Overrides Sub EnsureItems()
        If Not mvarStale OrElse mvarDatabaseName = "" OrElse Not IsNumeric(mvarDomain) Then Return
        mvarStale = False
        Dim items As New GBasic.GItemList(False)
        If mvarEmptyAllowed Then items.Add(New GBasic.GItem("", "", ""))
        If mvarDB Is Nothing Then
            mvarDB = New GBasic.GMDBDAO
            If Not mvarDB.Init(mvarDatabaseName) Then GConnectClose()
        End If
        Dim rows As DAO.Recordset = Nothing
        Dim count As Integer
        ' The domain is compared here, so the query holds no value but the caller's CodeLimit.
        If mvarDB IsNot Nothing AndAlso mvarDB.ExecuteQueryWithResult("SELECT Domain, Code, Message FROM Message" & If(mvarCodeLimit = "", "", " WHERE " & mvarCodeLimit) & " ORDER BY Code", rows, count) Then
            Do While Not rows.EOF
                If CInt(rows.Fields("Domain").Value) = CInt(mvarDomain) Then
                    items.Add(New GBasic.GItem(CStr(rows.Fields("Code").Value), "", If(IsDBNull(rows.Fields("Message").Value), "", CStr(rows.Fields("Message").Value))))
                End If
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
