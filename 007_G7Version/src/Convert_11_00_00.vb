Imports System.IO
Imports GBasic

Module Convert_11_00_00

    ''' <summary>
    ''' Order matters here. The shared GTransmission database is extended first, then the season INI
    ''' and season database, which are skipped when MySeasonCode is empty. The sale, device and
    ''' admin INIs follow.
    ''' </summary>
    Sub Conversion_11_00_00()
        UpdateGTransmission(String.Empty)
        UpdateGTransmissionIni()
        If Not String.IsNullOrEmpty(MySeasonCode) Then
            UpdateGTransmission(MySeasonCode)
        End If
        UpdateAllGuiSaleIni(AddressOf UpdateGuiSaleIni)
        UpdateGDeviceIni()
        UpdateGUIAdminIni()
    End Sub

    Private Sub UpdateGUIAdminIni()
        Dim xGUIAdmin As New GConfig
        Dim xValue As String = ""
        xGUIAdmin.Init(GLocalPath + "\Admin\GUIAdmin.ini")
        ' Moves Parameters/SavePath to Backup/Path, but only when the read succeeds and the value
        ' is not empty. Otherwise the old key is left in place.
        If xGUIAdmin.ReadString("Parameters", "SavePath", "", xValue) And (Not String.IsNullOrEmpty(xValue)) Then
            xGUIAdmin.WriteString("Backup", "Path", xValue)
            xGUIAdmin.DeleteKey("Parameters", "SavePath")
        End If
    End Sub


    Private Sub UpdateGTransmissionIni()
        ' The INI lives under the season folder, so without a season code there is nothing to
        ' convert.
        If (MySeasonCode = String.Empty) Then
            Exit Sub
        End If

        Dim xFile As String = GLocalPath + "\LOCALINI\" + MySeasonCode + "\GTransmission.ini"
        Dim xSectionName As String = String.Empty
        Dim xKeyName As String = "SmtpPassword"
        Dim xValue As String = String.Empty

        Try
            ' Reads the file as UTF-16 text to find the first section header starting with
            ' [ConfigMail_. Any failure, such as a missing file, ends the conversion silently.
            Dim xStreamReader As New StreamReader(xFile, System.Text.Encoding.Unicode)
            Do While Not xStreamReader.EndOfStream
                xFile = xStreamReader.ReadLine
                If xFile.StartsWith("[ConfigMail_") Then
                    ' Strips the brackets, so [ConfigMail_2] becomes ConfigMail_2. This assumes
                    ' the header line ends with the closing bracket.
                    xSectionName = xFile.Substring(1, xFile.Length - 2)
                    Exit Do
                End If
            Loop
            xStreamReader.Close()
        Catch ex As Exception
            Exit Sub
        End Try

        If (xSectionName <> String.Empty) Then
            Dim xGTransmission As New GConfig
            xGTransmission.Init(GLocalPath + "\LOCALINI\" + MySeasonCode + "\GTransmission.ini")
            Dim xCrypt As GCryptor
            Dim xClearValue As String
            Dim xMailConfigSectionExist As Boolean = xGTransmission.ReadExtendedString(xSectionName, xKeyName, "", xValue)
            If xMailConfigSectionExist Then
                xCrypt = New GCryptor(GCryptor.ECryptorCodingType.ECCTrsa)
                ' An empty result means RSA decryption failed or yielded nothing.
                ' UpdateCryptedString then reads the raw line and decodes it with the JPA scheme.
                xClearValue = xCrypt.Decrypt(xValue)
                If (xClearValue = String.Empty) Then
                    xClearValue = UpdateCryptedString(xGTransmission.Filename, xSectionName, xKeyName)
                    If (xClearValue <> String.Empty) Then
                        ' Re-encrypts the recovered clear text with RSA, so the stored value is
                        ' now in the format the RSA check above reads.
                        xGTransmission.WriteString(xSectionName, xKeyName, xCrypt.Encrypt(xClearValue))
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub UpdateGuiSaleIni(ByVal VConfig As GBasic.GConfig)
        Dim xValue As String = String.Empty
        'Start section -> AutoLogon key		
        If VConfig.ReadExtendedString("Start", "AutoLogon", "", xValue) Then
            ' Follows the same pattern as the SmtpPassword migration. An AutoLogon value that RSA
            ' can decrypt is kept; otherwise the raw line is JPA-decoded and stored RSA-encrypted.
            ' Nothing is written if both yield an empty string.
            Dim xCrypt As New GCryptor(GCryptor.ECryptorCodingType.ECCTrsa)
            Dim xClearValue As String
            xClearValue = xCrypt.Decrypt(xValue)
            If (xClearValue = String.Empty) Then
                xClearValue = UpdateCryptedString(VConfig.Filename, "Start", "AutoLogon")
                If (xClearValue <> String.Empty) Then
                    VConfig.WriteString("Start", "AutoLogon", xCrypt.Encrypt(xClearValue))
                End If
            End If
        End If

        Dim xPrintingQuality As Short = 0
        If VConfig.ReadInteger("Invoicing", "PrintingQuality", 0, xPrintingQuality) Then
            ' Only 1 survives. Any other stored quality, such as 2, is reset to 0.
            If xPrintingQuality <> 1 Then
                VConfig.WriteInteger("Invoicing", "PrintingQuality", CShort(0))
            End If
        End If

        'ValidityStartDate section -> AutoReturn key		
        Dim xAutoReturn As String = String.Empty
        ' AutoReturn and Hour are copied into ValidityStartDate before the whole SaleTomorrow
        ' section is deleted below.
        If VConfig.ReadString("SaleTomorrow", "AutoReturn", "0", xAutoReturn) Then
            VConfig.WriteString("ValidityStartDate", "AutoReturn", xAutoReturn)
        End If
        'SaleTomorrow section -> DayChangePreference key
        Dim xHour As String = String.Empty
        If VConfig.ReadString("SaleTomorrow", "Hour", "00:00:00", xHour) Then
            ' Both 23:59:59 and 00:00:00 give preference 0, with Hour normalised to 00:00:00. Any
            ' other time, such as 04:00:00, gives preference 1 and keeps that time.
            If (xHour = "23:59:59") OrElse (xHour = "00:00:00") Then
                VConfig.WriteInteger("ValidityStartDate", "DayChangePreference", CShort(0))
                VConfig.WriteString("ValidityStartDate", "Hour", "00:00:00")
            Else
                VConfig.WriteInteger("ValidityStartDate", "DayChangePreference", CShort(1))
                VConfig.WriteString("ValidityStartDate", "Hour", xHour)
            End If
        End If
        VConfig.DeleteSection("SaleTomorrow")

        ' These twelve flags are set to 0 unconditionally, overwriting whatever was stored.
        VConfig.WriteInteger("Invoicing", "CorporateName", CShort(0))
        VConfig.WriteInteger("Invoicing", "CompanyLogo", CShort(0))
        VConfig.WriteInteger("Invoicing", "CompanyAddress", CShort(0))
        VConfig.WriteInteger("Invoicing", "CompanySIRET", CShort(0))
        VConfig.WriteInteger("Invoicing", "TaxId", CShort(0))
        VConfig.WriteInteger("Invoicing", "Addressee", CShort(0))
        VConfig.WriteInteger("Invoicing", "SCorporateName", CShort(0))
        VConfig.WriteInteger("Invoicing", "SCompanyLogo", CShort(0))
        VConfig.WriteInteger("Invoicing", "SCompanyAddress", CShort(0))
        VConfig.WriteInteger("Invoicing", "SCompanySIRET", CShort(0))
        VConfig.WriteInteger("Invoicing", "STaxId", CShort(0))
        VConfig.WriteInteger("Invoicing", "SAddressee", CShort(0))

        Dim xInt As Integer = 0
        ' Copies five Invoicing values into S-prefixed keys, each only when its read succeeds. The
        ' same xInt buffer is reused, and a failed read writes nothing.
        If VConfig.ReadInteger("Invoicing", "Automatic", CShort(0), xInt) Then
            VConfig.WriteInteger("Invoicing", "SAutomatic", xInt)
        End If
        If VConfig.ReadInteger("Invoicing", "PrintDirect", CShort(0), xInt) Then
            VConfig.WriteInteger("Invoicing", "SPrintDirect", xInt)
        End If
        If VConfig.ReadInteger("Invoicing", "InvoicingWithKCNum", CShort(0), xInt) Then
            VConfig.WriteInteger("Invoicing", "SInvoicingWithKCNum", xInt)
        End If
        If VConfig.ReadInteger("Invoicing", "NumberOfCopies", CShort(0), xInt) Then
            VConfig.WriteInteger("Invoicing", "SNumberOfCopies", xInt)
        End If
        If VConfig.ReadInteger("Invoicing", "ShowOnCreditInformation", CShort(0), xInt) Then
            VConfig.WriteInteger("Invoicing", "SShowOnCreditInformation", xInt)
        End If

    End Sub

    Private Sub UpdateGDeviceIni()
        Dim xGBasicIni As New GConfig
        Dim xLanguage As String = String.Empty
        Dim xGDeviceIni As New GConfig
        Dim xMessage As String = String.Empty

        ' The language comes from GBasic.ini under GPath, not GLocalPath. An unrecognised language
        ' or a failed read leaves the message empty, and that empty string is still written.
        xGBasicIni.Init(GPath + "\INI\GBasic.ini")
        If xGBasicIni.ReadString("Database", "Language", "French", xLanguage) Then
            If xLanguage = "French" Then xMessage = "Merci et à bientôt"
            If xLanguage = "English" Then xMessage = "Thank you and see you soon"
            If xLanguage = "Spanish" Then xMessage = "Gracias y hasta pronto"
            If xLanguage = "German" Then xMessage = "Einen schönen Tag!"
        End If

        xGDeviceIni.Init(GLocalPath + "\LocalIni\GDevice.ini")
        xGDeviceIni.WriteString("Display", "Message", xMessage)
        xGDeviceIni = Nothing

        ' The season copy of GDevice.ini gets the same message when a season code is set.
        If Not String.IsNullOrEmpty(MySeasonCode) Then
            xGDeviceIni = New GConfig
            xGDeviceIni.Init(GLocalPath + "\LocalIni\" & MySeasonCode & "\GDevice.ini")
            xGDeviceIni.WriteString("Display", "Message", xMessage)
        End If
    End Sub

    Private Sub UpdateGTransmission(ByVal code As String)
        Dim xMDBFile As String
        ' An empty code selects the shared database in LOCALDB; otherwise the file sits in the
        ' season subfolder.
        If code = "" Then
            xMDBFile = GLocalPath & "\LOCALDB\GTransmission.MDB"
        Else
            xMDBFile = GLocalPath & "\LOCALDB\" & code + "\GTransmission.MDB"
        End If

        ' A missing file or a failed Init skips the change instead of raising an error.
        If Not (File.Exists(xMDBFile)) Then
            Exit Sub
        End If

        Dim xDao As New GVMDBDAO
        If Not (xDao.Init(xMDBFile)) Then
            Exit Sub
        End If

        ' Calls ExtendColumn for TransmissionConfig.NetworkPath with a nullable varchar(128)
        ' definition, then releases the GVMDBDAO.
        xDao.ExtendColumn("TransmissionConfig", "NetworkPath", "varchar(128) null")
        xDao.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the raw INI text with VB file-number I/O and finds the exact [section] header line. It
    ''' then returns the JPA-decoded text after the first = of the next line starting with key. It
    ''' returns an empty string when the header is missing or is the last line, or when no such line
    ''' follows.
    ''' </summary>
    Private Function UpdateCryptedString(ByVal filename As String, ByVal section As String, ByVal key As String) As String
        Dim xNumFile As Integer = FreeFile()
        Dim xLine As String
        FileOpen(xNumFile, filename, OpenMode.Input)
        Dim xSection As String = "[" + section + "]"
        Do Until EOF(xNumFile)
            xLine = LineInput(xNumFile)
            If xLine = xSection Then
                Exit Do
            End If
        Loop

        If EOF(xNumFile) Then
            FileClose(xNumFile)
            Return ""
        End If

        Dim xIndexOf As Integer
        Dim xCryptor As GCryptor
        Do Until EOF(xNumFile)
            xLine = LineInput(xNumFile)
            If xLine.StartsWith(key) Then
                FileClose(xNumFile)
                xIndexOf = xLine.IndexOf("="c)
                If xIndexOf > 0 Then
                    xSection = xLine.Substring(xIndexOf + 1)
                    xCryptor = New GCryptor(GCryptor.ECryptorCodingType.ECCTJpa)
                    Return xCryptor.Decrypt(xSection)
                End If
            End If
        Loop
        FileClose(xNumFile)
        Return ""
    End Function
End Module
