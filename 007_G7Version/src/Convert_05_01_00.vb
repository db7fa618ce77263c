' Adds a UseFtp column to the TransmissionConfig table, set to false, in the base GTransmission
' database and, when a season code is set, in the season one. It then sets View CutKeyDisplay
' through UpdateAllGuiSaleIni and deletes GuiAutomat.ini.
Imports GBasic.GDatabase

Module Convert_05_01_00

    Public Sub Conversion_05_01_00()

        UpdateGTransmission("")
        If MySeasonCode <> "" Then
            UpdateGTransmission(MySeasonCode)
        End If

        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)

        'Test si le fichier guiautomat.ini n'existe pas ==> existe plus
        On Error Resume Next
        ' Resume Next keeps a missing file from stopping the conversion.
        Kill(GLocalPath & "\LOCALINI\GuiAutomat.ini")
        ' Normal error handling is restored after the delete.
        On Error GoTo 0
    End Sub

    'Mise à jour de la base GTransmission
    Private Sub UpdateGTransmission(ByVal code As String)
        Dim VDbName As String
        Dim VSql As String
        Dim VRetour As Boolean
        Dim VDatabase As GVMDBDAO

        ' An empty code selects the base LOCALDB database, not a season folder.
        If code = "" Then
            VDbName = GLocalPath & "\LOCALDB\GTransmission.MDB"
        Else
            VDbName = GLocalPath & "\LOCALDB\" & code & "\GTransmission.MDB"
        End If
        VDatabase = New GVMDBDAO
        ' A database that cannot be opened is skipped without error.
        If VDatabase.Init(VDbName) = False Then
            Exit Sub
        End If
        VSql = "ALTER TABLE TransmissionConfig ADD COLUMN UseFtp bit not null "
        VRetour = VDatabase.ExecuteQuery(VSql)
        VSql = "UPDATE TransmissionConfig SET UseFtp=FALSE "
        ' The update runs whatever the ALTER returned, so existing rows get FALSE even when the
        ' column was already there.
        VRetour = VDatabase.ExecuteQuery(VSql)

        VDatabase.Dispose()
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        VConfig.WriteString("View", "CutKeyDisplay", "1")
    End Sub
End Module
