''' <summary>
''' A planning of transmissions (the batch switch BATCH:file): an ini file with [Planning] Lines=n
''' and, for each line i, [Line&lt;i&gt;] Model (the model code), Direction (ETransDir) and
''' CashDesks (codes separated by commas; none for the model's own destinations).
''' </summary>
Public Class GPlanning
    Private mvarFileName As String = ""
    Public ReadOnly PlanningLines As New GGenericCollection(Of GPlanningLine)

    Public Sub Init(ByVal FileName As String)
        mvarFileName = FileName
    End Sub

    Public Function Read() As Boolean
        If Not GBGlobal.GB.FileIsAccessible(mvarFileName) Then
            GGlobal.GTI.SetError("Planning file not found", "GPlanning.Read", mvarFileName)
            Return False
        End If
        Dim file As New GConfig(mvarFileName)
        Dim count As Short
        file.ReadInteger("Planning", "Lines", 0, count)
        For i As Integer = 1 To count
            Dim line As New GPlanningLine
            Dim direction As Short
            Dim desks As String = ""
            file.ReadString("Line" & i, "Model", "", line.strModel)
            file.ReadInteger("Line" & i, "Direction", 0, direction)
            line.nDir = CType(direction, GDeclaration.ETransDir)
            file.ReadString("Line" & i, "CashDesks", "", desks)
            For Each code As String In desks.Split(","c)
                If code.Trim() <> "" Then line.CashDesks.Add(code.Trim())
            Next
            PlanningLines.Add(line)
        Next
        Return True
    End Function
End Class

Public Class GPlanningLine
    Public strModel As String = ""
    Public nDir As GDeclaration.ETransDir
    Public CashDesks As New GCollectionString
End Class
