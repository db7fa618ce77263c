Imports GBasic.GImage

Module Convert_05_04_00

    Public Sub Conversion_05_04_00()
        Dim VConfig As GBasic.GConfig
        Dim VNomSDBase As String
        Dim VNomSDBaseLocal As String
        Dim VOk As Boolean

        VConfig = New GBasic.GConfig

        'Lecture des bases locale et serveur
        VNomSDBase = ""
        VNomSDBaseLocal = ""
        VConfig.Init(GLocalPath & "\LocalINI\DallaBex.INI")
        ' A missing server name defaults to DallaBex, which is then copied into the local section.
        VConfig.ReadString("Database", "DallaBex", "DallaBex", VNomSDBase)
        VConfig.ReadString("LocalDatabase", "DallaBexLocal", "", VNomSDBaseLocal)

        'Mise à jour du nom de la base locale si vide
        If VNomSDBaseLocal = "" Then
            ' Only an empty local name triggers both writes, so an existing local database name is
            ' kept.
            VOk = VConfig.WriteString("LocalDatabase", "DallaBexLocal", "DallaBexLocal")
            VOk = VConfig.WriteString("LocalDatabase", "DallaBex", VNomSDBase)
        End If

        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
    End Sub

    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        'On boucle sur les groupes de produits du pos 180,20,167,99
        Dim VLobGroupProduct() As String = Nothing
        Dim VNumberOfGroupProduct As Short
        Dim VCompteur As Integer
        Dim VPrintingQuality As Short

        'Lecture des groupes de produits
        VConfig.ReadSectionNames(VLobGroupProduct, VNumberOfGroupProduct)

        'Boucle sur tous les groupes
        If VNumberOfGroupProduct > 0 Then
            For VCompteur = LBound(VLobGroupProduct) To UBound(VLobGroupProduct)
                Select Case VLobGroupProduct(VCompteur)
                    Case "180", "20", "167", "99"
                        'Si c'est un des groupes on met a jour la qualite de l'image 
                        VConfig.ReadInteger("Invoicing", "PrintingQuality", CShort(-1), VPrintingQuality)
                        If VPrintingQuality = 0 Then
                            VConfig.WriteInteger("Invoicing", "PrintingQuality", CShort(2))
                        End If
                        Exit For

                End Select
            Next
        End If
        ' Written whatever groups are present.
        VConfig.WriteString("Tape", "CreateMultiCards", "(2,89)")
    End Sub
End Module
