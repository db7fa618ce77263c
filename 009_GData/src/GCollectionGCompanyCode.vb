''' <summary>
''' Turns a collection of company codes into the right-hand side of a SQL comparison. With two or
''' more codes it builds an IN or NOT IN list from each item's VBtoSQL text. With exactly one, it
''' uses that item's own equality or inequality form. When the collection is empty, it uses the form
''' of a new blank GBString.
''' </summary>
Public Class GCollectionGCompanyCode
    Inherits GBasic.GGenericCollection(Of GBasic.GBString)

    ''' <summary>
    ''' Converti la collaction en contenu de SQL In
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function VBToSQLEgal() As String
        Dim res As String
        res = ""
        If Me.Count > 1 Then
            res = " IN ("
            ' Items are read from index 1 to Count, so the collection is one-based here; a comma
            ' follows every item except the last.
            For i As Integer = 1 To Me.Count
                res &= Me.Item(i).VBtoSQL()
                If i < Me.Count Then
                    res &= ","
                End If
            Next
            res &= ")"

        ElseIf Me.Count = 0 Then

            With New GBasic.GBString
                res = .VBtoSQLEgal()
            End With


        Else
            res = Me.Item(1).VBtoSQLEgal()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Converti la collaction en contenu de SQL Not In 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function VBToSQLDiff() As String
        Dim res As String
        res = ""
        If Me.Count > 1 Then
            res = " NOT IN ("
            For i As Integer = 1 To Me.Count
                res &= Me.Item(i).VBtoSQL()
                If i < Me.Count Then
                    res &= ","
                End If
            Next
            res &= ")"

        ElseIf Me.Count = 0 Then

            With New GBasic.GBString
                res = .VBtoSQLDiff()
            End With

        Else
            res = Me.Item(1).VBtoSQLDiff()
        End If
        Return res
    End Function

End Class
