Module Convert_04_04_00

    Public Sub Conversion_04_04_00()
        Dim VRetour As Boolean

        CopyModelLocal("LOCALINI", "GDrvPReader.Ini")

        'Suppression de section qui peut poser probleme lors de la validation
        Dim VConfig As New GBasic.GConfig
        VConfig.Init(GLocalPath & "\LOCALINI\DALLABEX.INI")
        VRetour = VConfig.DeleteSection("ClientList")
        VConfig = Nothing

        'Configuration du fichier création de modèle des rapports
        VConfig = New GBasic.GConfig
        ' SYDELOR.INI is a separate file from DALLABEX.INI above, so the ClientList section
        ' deleted there is not recreated here.
        VConfig.Init(GLocalPath & "\LOCALINI\SYDELOR.INI")
        ' Report paths are stored relative, under DesignReport.
        VRetour = VConfig.WriteString("ClientList", "Report", "DesignReport\Client.rpt")
        VRetour = VConfig.WriteString("ClientList", "ReportList", "DesignReport\ClientList.rpt")
        VRetour = VConfig.WriteString("ClientList", "ReportListDet", "DesignReport\ClientListDet.rpt")
        VRetour = VConfig.WriteString("FamilyList", "Report", "DesignReport\Family.rpt")
        VRetour = VConfig.WriteString("FamilyList", "ReportList", "DesignReport\FamilyList.rpt")
        VConfig = Nothing

        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        ' Stored as the string "2", as other steps do for numbers.
        VConfig.WriteString("Sale", "NumOperationByClient", "2")
    End Sub
End Module
