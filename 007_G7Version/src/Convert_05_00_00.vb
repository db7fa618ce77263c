' Converts the device configuration in GDevice.INI, first the base copy under LOCALINI and then,
' when a season code is set, the season folder copy. CreateReaders adds one reader per supported
' label printer and remaps each company's printer positions onto those readers through ViewCompany
' sections. LinkTC42ViewSupport runs only on the season file, after CreateReaders. It ties the
' first client-type reader to a GTC42 entry in each ViewCompany section.
Imports GBasic.GDatabase

Module Convert_05_00_00
    'Mise à jour des 
    Public Sub Conversion_05_00_00()
        Dim VDeviceFile As String

        VDeviceFile = GLocalPath & "\LOCALINI\GDevice.INI"
        ' The base file is always converted, whatever the season code.
        CreateReaders(VDeviceFile)

        ' With an empty season code, only the base file is touched and no GTC42 link is written
        ' anywhere.
        If MySeasonCode <> "" Then
            VDeviceFile = GLocalPath & "\LOCALINI\" & MySeasonCode & "\GDevice.INI"
            CreateReaders(VDeviceFile)

            VDeviceFile = GLocalPath & "\LOCALINI\" & MySeasonCode & "\GDevice.INI"
            ' This runs after CreateReaders on the same file, so the NumberOfReader it reads
            ' already counts any readers just added.
            LinkTC42ViewSupport(VDeviceFile)
        End If
    End Sub

    'Création des lecteurs associés aux imprimantes TC42
    Private Sub CreateReaders(ByRef DevicesFile As String)
        Dim VPrinterConfig As GBasic.GConfig
        Dim VRetour As Boolean
        Dim VCompteurCompany As Short
        Dim VNumberOfCompany As Short
        Dim VCode As Short
        Dim VLibelle As String = ""
        Dim i As Short
        Dim j As Short
        Dim VLoop As Short
        Dim VNbReader As Short
        Dim VNbPrinter As Short
        Dim VCurrentReader As Short
        Dim VCurrentPrinter As Short
        Dim VType As Short
        Dim VPrinterType As Short
        Dim VPrinter As Short
        Dim VReader As Short
        ' ReadSection fills VSection with key names and VValue with the matching values, indexed
        ' together.
        Dim VSection() As String = Nothing
        Dim VValue() As String = Nothing

        'Lecture des valeurs de config actuelle
        VPrinterConfig = New GBasic.GConfig
        VPrinterConfig.Init(DevicesFile)

        'Lecture des lecteurs
        VRetour = VPrinterConfig.ReadInteger("Device", "NumberOfReader", CShort(0), VNbReader)
        ' Creation happens only when the NumberOfReader read succeeds.
        If VRetour Then
            For VCurrentReader = 1 To VNbReader
                ' A missing Type counts as a client reader. Any reader already of type eGPrinter
                ' sets VRetour False, so a file that already holds a printer reader gets no new
                ' ones.
                VRetour = VPrinterConfig.ReadInteger("Reader" & VCurrentReader, "Type", CShort(eReaderType.eGClient), VType)
                If VType = eReaderType.eGPrinter Then
                    VRetour = False
                    Exit For
                End If
            Next
        End If

        ' VRetour is the result of the last reader Type read, or of the NumberOfReader read when
        ' there are no readers.
        If VRetour Then
            'Si pas de lecteurs imprimantes
            'Lecture du nombre d'imprimantes
            VRetour = VPrinterConfig.ReadInteger("Device", "NumberOfPrinter", CShort(0), VNbPrinter)

            'Creation des lecteurs associé aux imprimantes TC42
            VCurrentReader = VNbReader
            For VCurrentPrinter = 1 To VNbPrinter
                ' A missing printer Type defaults to eLayaout, which is not among the cases below,
                ' so that printer is skipped.
                VRetour = VPrinterConfig.ReadInteger("Printer" & VCurrentPrinter, "Type", CShort(ePrinterType.eLayaout), VPrinterType)
                Select Case VPrinterType
                    Case ePrinterType.ePrinterTC42, ePrinterType.ePrinterTC39, ePrinterType.ePrinterG36, ePrinterType.ePrinterG36N, _
                         ePrinterType.ePrinterG38
                        VCurrentReader += 1
                        'creation du lecteur
                        VRetour = VPrinterConfig.WriteInteger("Reader" & VCurrentReader, "Type", CShort(eReaderType.eGPrinter))
                        ' The reader takes the printer's Name, or the printer number as text when
                        ' no name is set.
                        VRetour = VPrinterConfig.ReadString("Printer" & VCurrentPrinter, "Name", CStr(VCurrentPrinter), VLibelle)
                        VRetour = VPrinterConfig.WriteString("Reader" & VCurrentReader, "Name", VLibelle)
                        ' Param ties the reader to the printer by its index, for example
                        ' PRINTER,4.
                        VRetour = VPrinterConfig.WriteString("Reader" & VCurrentReader, "Param", "PRINTER," & VCurrentPrinter)
                        VRetour = VPrinterConfig.WriteInteger("Reader" & VCurrentReader, "TimeOut", CShort(10))
                        VRetour = VPrinterConfig.WriteInteger("Reader" & VCurrentReader, "CardSupport", CShort(0))
                        VRetour = VPrinterConfig.WriteInteger("Reader" & VCurrentReader, "Swalling", CShort(0))

                        'liaison entre le bureau d'enregistrement et l'imprimante TC42
                        VRetour = VPrinterConfig.ReadInteger("Device", "NumberOfCompany", CShort(0), VNumberOfCompany)
                        For VCompteurCompany = 1 To VNumberOfCompany
                            VRetour = VPrinterConfig.ReadInteger("Company" & VCompteurCompany, "Company", CShort(0), VCode)
                            ' The company code is copied to the view section only when it was read
                            ' successfully.
                            If VRetour Then
                                VRetour = VPrinterConfig.WriteInteger("ViewCompany" & VCompteurCompany, "Company", VCode)
                            End If

                            'Lecture des valeurs de la section company
                            VRetour = VPrinterConfig.ReadSection("Company" & VCompteurCompany, VLoop, VSection, VValue)

                            If VRetour Then
                                ' Every key other than Company is expected to hold a value of the
                                ' form printer,position.
                                For i = LBound(VSection) To UBound(VSection)
                                    If VSection(i) <> "Company" Then
                                        'Lecture du numéro d'ordre de l'imprimante
                                        j = InStr(VValue(i), ",")
                                        ' For the value 2,5 the comma is at position 2, so Left
                                        ' takes 2 as the printer and Mid below takes 5 as the
                                        ' position.
                                        VPrinter = CShort(Left(VValue(i), j - 1))

                                        'Si c'est la variable de la position
                                        If VPrinter = VCurrentPrinter Then
                                            'Lecture du numéro d'ordre de l'imprimante
                                            VReader = CShort(Mid(VValue(i), j + 1))
                                            ' The same key is written in ViewCompany with the new
                                            ' reader in place of the printer. For example, 2,5
                                            ' becomes 6,5 when printer 2 got reader 6.
                                            VRetour = VPrinterConfig.WriteString("ViewCompany" & VCompteurCompany, VSection(i), VCurrentReader & "," & VReader)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                End Select
            Next
            ' The reader count is rewritten only when at least one reader was added.
            If VNbReader <> VCurrentReader Then
                'Mise à jour du nombre de lecteur dans fichier config
                VRetour = VPrinterConfig.WriteInteger("Device", "NumberOfReader", VCurrentReader)
            End If
        End If

        VPrinterConfig = Nothing
    End Sub

    'Liaison du support de vue au lecteur TC42
    Private Sub LinkTC42ViewSupport(ByRef DevicesFile As String)
        Dim VPrinterConfig As GBasic.GConfig
        Dim VRetour As Boolean
        Dim VCompteurCompany As Short
        Dim VNumberOfCompany As Short
        Dim VNbReader As Short
        Dim VReader As Short
        Dim VType As Short

        'Lecture des valeurs de config actuelle
        VPrinterConfig = New GBasic.GConfig
        VPrinterConfig.Init(DevicesFile)

        'Lecture des lecteurs
        VRetour = VPrinterConfig.ReadInteger("Device", "NumberOfReader", CShort(0), VNbReader)

        ' Nothing is linked when NumberOfReader cannot be read.
        If VRetour Then
            'Creation du viewSupport lié au lecteur TC42
            For VReader = 1 To VNbReader
                ' A missing Type counts as eGClient, so such a reader can be the one linked.
                VRetour = VPrinterConfig.ReadInteger("Reader" & VReader, "Type", CShort(eReaderType.eGClient), VType)
                If VType = eReaderType.eGClient Then
                    ' With no NumberOfCompany set, the default 0 leaves the inner loop empty.
                    VRetour = VPrinterConfig.ReadInteger("Device", "NumberOfCompany", CShort(0), VNumberOfCompany)
                    'liaison entre le bureau d'enregistrement et l'imprimante TC42
                    For VCompteurCompany = 1 To VNumberOfCompany
                        ' The GTC42 value pairs the reader with position 0. For example, reader 1
                        ' gives 1,0 in every ViewCompany1 to ViewCompanyN section.
                        VRetour = VPrinterConfig.WriteString("ViewCompany" & VCompteurCompany, "GTC42", VReader & ",0")
                    Next
                    ' Only the first client reader found is linked.
                    Exit For
                End If
            Next
        End If
    End Sub
End Module
