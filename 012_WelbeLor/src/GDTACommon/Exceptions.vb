' Defines a base exception type and two subclasses that turn an error category into a coded,
' parameterized message and pass it to GSD.MDBTable.throwErrorMessageFromCode, together with the
' bridge, section, command and optional layout that the caller supplies. Each instance is built
' with a category enum. The later call reads that stored category to pick the message, so
' construction must come before the call.
Option Strict On
Option Explicit On 

Imports System.Data.Odbc
Imports GSD.MDBTable

Namespace GDTACommon

Public Class GTorvozoException
    Inherits Exception

End Class

'' NEW CLASS
Public Class BCException
    Inherits GTorvozoException

    ''' <summary>
    ''' BCE_Undefined takes the value 0 implicitly, so a default BCEType is BCE_Undefined.
    ''' </summary>
    Enum BCEType
        BCE_Undefined
        BCE_Description = 1
        BCE_SalesAddress = 2
    End Enum

    Private mBCEType As BCEType

    Public Sub New(ByVal type As BCEType)
        mBCEType = type
    End Sub

    Public Sub throwErrorMessageFromCode(ByVal IDBridge As GBridge, ByVal sec As GSDSectionCD, ByVal command As GCmd,
        Optional ByVal fmtLayout As FormatLayout = Nothing)

        Dim msg As GRes = Nothing
        ' Only the two explicit categories build a message; any other value reaches Case Else, and
        ' msg is still Nothing when it is passed on.
        Select Case mBCEType
            Case BCEType.BCE_SalesAddress
                ' The GParam names id and text match the _id and _text placeholders in the message
                ' text.
                msg = New GRes(1005, "One or more sales addresses are missing for product '_text' in consumer category _id.",
                 New GParam("id", GType.Int), New GParam("text", GType.WStr, 128))
                msg.addConvPair(1, New GParam("bl", GType.Bool))
            Case BCEType.BCE_Description
                msg = New GRes(1006, "Description missing for product '_text' in consumer category _id.",
                 New GParam("id", GType.Int), New GParam("text", GType.WStr, 128))

            Case Else
        End Select

        ' Throw exception
        GSD.MDBTable.throwErrorMessageFromCode(msg, IDBridge, sec, command, fmtLayout)

    End Sub

End Class


Public Class SQLException
    Inherits GTorvozoException
    
    Enum SQLEType
        SQLE_UniquePriceMapKeyViolated = 1
    End Enum
    Private mSQLEType As SQLEType
    Private mArray() As Object

    Public Sub New(ByVal type As SQLEType, ParamArray arr() As Object)
        mSQLEType = type
        mArray = arr
    End Sub

    Enum SQLTables
        PRE_PRODUCT_ATTRIBUTE = 1
    End Enum

    Public Sub manageTableException(ByVal odbc As OdbcException, ByVal tableName As String, ByVal IDBridge As GBridge, ByVal sec As GSDSectionCD, ByVal command As GCmd,
        Optional ByVal fmtLayout As FormatLayout = Nothing)
        ' Dispatch is on the exact driver message text; any other OdbcException message returns
        ' without any call.
        Select Case odbc.Message
            Case "Duplicate key in the same series."
                ' Primary key already existant
                Select Case tableName
                 
                    Case "CAT_PRODUCT_ATTRIBUTE"
                        throwErrorMessageFromCode(2001, "Attribute PK already exists in table CAT_PRODUCT_ATTRIBUT. Attribute ignored",
                            IDBridge, sec, command, fmtLayout)

                    Case "PRE_PRODUCT_ATTRIBUTE"
                        ' For this table a call is made only when the instance was built with
                        ' SQLE_UniquePriceMapKeyViolated; otherwise the method returns silently.
                        Select Case mSQLEType
                            Case SQLEType.SQLE_UniquePriceMapKeyViolated
                                throwErrorMessageFromCode(3016, "Unique key violation.",
                                    IDBridge, sec, command, fmtLayout)
                        End Select

                    Case Else
                        ' Every other table name ends here, and the name is appended to the text.
                        throwErrorMessageFromCode(2002, "PK already exists in an unknown table. (" & tableName & ")",
                            IDBridge, sec, command, fmtLayout)
                End Select
        End Select
    End Sub
End Class
End Namespace
