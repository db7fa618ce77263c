''' <summary>
''' When MySeasonCode is set, adds a nullable varchar(128) Comment column to the CCashState table of
''' that season's GControlSale database. A missing file or a failed Init ends the step without
''' changes.
''' </summary>
Module Convert_15_00_00

    Sub Conversion_15_00_00()
        If Not String.IsNullOrEmpty(MySeasonCode) Then UpdateGContolSale(MySeasonCode)
    End Sub

    Private Sub UpdateGContolSale(ByVal code As String)
        Dim xMDBFile As String
        If code = "" Then
            xMDBFile = GLocalPath & "\LOCALDB\GControlSale.MDB"
        Else
            xMDBFile = GLocalPath & "\LOCALDB\" & code + "\GControlSale.MDB"
        End If

        If Not (System.IO.File.Exists(xMDBFile)) Then
            Exit Sub
        End If

        Dim xDao As New GVMDBDAO
        If Not (xDao.Init(xMDBFile)) Then
            Exit Sub
        End If

        xDao.AddColumn("CCashState", "Comment", "varchar(128) null", Nothing, Nothing)
        xDao.Dispose()
    End Sub
End Module
