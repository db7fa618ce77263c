Imports System.Data.Odbc
Imports System.Reflection

Public Class ExceptionTests

    ''' <summary>
    ''' The same three instances are passed to every raise, so the tests can check with Assert.Same
    ''' that the error carries them.
    ''' </summary>
    Private ReadOnly bridge As New GBridge()
    Private ReadOnly sec As New GSDSectionCD()
    Private ReadOnly cmd As New GCmd()

    ' The ODBC driver builds OdbcException; its constructor is not public.
    Private Shared Function Odbc(ByVal message As String) As OdbcException
        ' Both the constructor and the empty OdbcErrorCollection are reached through non-public
        ' members. Activator is passed True so that it uses the non-public constructor.
        Dim ctor = GetType(OdbcException).GetConstructor(BindingFlags.NonPublic Or BindingFlags.Instance, Nothing,
            {GetType(String), GetType(OdbcErrorCollection)}, Nothing)
        Return DirectCast(ctor.Invoke({message, Activator.CreateInstance(GetType(OdbcErrorCollection), True)}), OdbcException)
    End Function

    ''' <summary>
    ''' Returns the GResException that manageTableException throws, or Nothing if it returns
    ''' normally. Any other exception goes to the test.
    ''' </summary>
    Private Function Raised(ByVal sqlType As SQLException.SQLEType, ByVal message As String, ByVal table As String) As GResException
        Try
            Call New SQLException(sqlType).manageTableException(Odbc(message), table, bridge, sec, cmd)
            Return Nothing
        Catch ex As GResException
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub DuplicateKeyBecomesTheCodesOwnError()
        Const dup As String = "Duplicate key in the same series."
        ' The same type and message give a different code per table: 3016 for
        ' PRE_PRODUCT_ATTRIBUTE, 2001 for CAT_PRODUCT_ATTRIBUTE, and 2002 for CAT_PRICE, whose
        ' text also names the table.
        Dim ex = Raised(SQLException.SQLEType.SQLE_UniquePriceMapKeyViolated, dup, "PRE_PRODUCT_ATTRIBUTE")
        Assert.Equal(3016, ex.Code)
        Assert.Same(bridge, ex.Bridge)
        Assert.Same(cmd, ex.Command)
        Assert.Equal(2001, Raised(SQLException.SQLEType.SQLE_UniquePriceMapKeyViolated, dup, "CAT_PRODUCT_ATTRIBUTE").Code)
        Dim other = Raised(SQLException.SQLEType.SQLE_UniquePriceMapKeyViolated, dup, "CAT_PRICE")
        Assert.Equal(2002, other.Code)
        Assert.Contains("(CAT_PRICE)", other.Res.Text)
        ' PRE_PRODUCT_ATTRIBUTE throws only for SQLE_UniquePriceMapKeyViolated; other messages never throw.
        Assert.Null(Raised(CType(0, SQLException.SQLEType), dup, "PRE_PRODUCT_ATTRIBUTE"))
        ' On CAT_PRODUCT_ATTRIBUTE, a message other than the duplicate-key one is not turned into
        ' an error.
        Assert.Null(Raised(SQLException.SQLEType.SQLE_UniquePriceMapKeyViolated, "Syntax error.", "CAT_PRODUCT_ATTRIBUTE"))
    End Sub

    <Fact>
    Public Sub BCExceptionRaisesTheMessageOfItsType()
        ' For each of the three types tried, throwErrorMessageFromCode throws instead of
        ' returning.
        Dim ex = Assert.Throws(Of GResException)(
            Sub() Call New BCException(BCException.BCEType.BCE_SalesAddress).throwErrorMessageFromCode(bridge, sec, cmd))
        Assert.Equal(1005, ex.Code)
        ' The message carries two parameters, id and text, and its second conversion pair is named
        ' bl.
        Assert.Equal({"id", "text"}, Array.ConvertAll(ex.Res.Params, Function(p) p.Name))
        Assert.Equal("bl", ex.Res.ConvPairs(1).Name)
        ' Here the section is checked; the SQL test above checks the bridge and the command.
        Assert.Same(sec, ex.Section)
        Assert.Equal(1006, Assert.Throws(Of GResException)(
            Sub() Call New BCException(BCException.BCEType.BCE_Description).throwErrorMessageFromCode(bridge, sec, cmd)).Code)
        ' BCE_Undefined has no message: the error carries none.
        Assert.Null(Assert.Throws(Of GResException)(
            Sub() Call New BCException(BCException.BCEType.BCE_Undefined).throwErrorMessageFromCode(bridge, sec, cmd)).Res)
    End Sub

End Class
