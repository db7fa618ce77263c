''' <summary>
''' A kind of printer or coder known to GDevice (table PrinterType of GDevice.MDB): its serial
''' settings, its picture format and the driver class (ProgId) that drives it.
''' </summary>
Public Class GPrinterType
    Public Code As GDeclaration.EPrinterType
    Public Label As String = ""
    Public PaperSource As Short
    Public Speed As Integer
    Public LongWord As Short
    Public Parity As String = ""
    Public StopBit As Short
    Public ConnectType As Byte
    Public PictureType As GDeclaration.EPictureType
    Public PictureWidth As Integer
    Public PictureHeight As Integer
    Public Driver As String = ""

    ''' <summary>
    ''' Every type of GDevice.MDB, ordered by code; WithNone puts a "None" type (EPTNone) first.
    ''' Empty when the database can't be read.
    ''' </summary>
    Public Shared Function GetAllPrinterTypes(ByVal WithNone As Boolean) As GPrinterType()
        Dim types As New List(Of GPrinterType)
        If WithNone Then types.Add(New GPrinterType With {.Code = GDeclaration.EPrinterType.EPTNone, .Label = "None"})
        Dim table As DataTable = Nothing
        If GGlobal.GDevI IsNot Nothing AndAlso GGlobal.GDevI.ConnectDB() AndAlso
           GGlobal.GDevI.MDB.ExecuteQueryWithResultNoNbr("SELECT * FROM PrinterType ORDER BY Code", table) Then
            For Each row As DataRow In table.Rows
                Dim t As New GPrinterType
                t.Code = CInt(row("Code"))
                t.Label = CStr(NullTo(row("Label"), ""))
                t.PaperSource = CShort(NullTo(row("PaperSource"), 0))
                t.Speed = CInt(NullTo(row("Speed"), 0))
                t.LongWord = CShort(NullTo(row("LongWord"), 0))
                t.Parity = CStr(NullTo(row("Parity"), ""))
                t.StopBit = CShort(NullTo(row("StopBit"), 0))
                t.ConnectType = CByte(NullTo(row("ConnectType"), 0))
                t.PictureType = CInt(NullTo(row("PictureType"), 0))
                t.PictureWidth = CInt(NullTo(row("PictureWidth"), 0))
                t.PictureHeight = CInt(NullTo(row("PictureHeight"), 0))
                t.Driver = CStr(NullTo(row("Driver"), ""))
                types.Add(t)
            Next
        End If
        Return types.ToArray()
    End Function

    Friend Shared Function NullTo(ByVal value As Object, ByVal otherwise As Object) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return otherwise
        Return value
    End Function
End Class
