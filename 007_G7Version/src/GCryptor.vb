''' <summary>
''' Encrypts and decrypts strings with one of three modes chosen at construction: pass-through, a
''' reversible character shift, or RSA. The constructor always opens an RSA provider on a named key
''' container, so separate instances share the key pair held in that container. RSA output is stored
''' as text of decimal byte values separated by |. Failures come back as an empty string on
''' decryption, or Nothing on encryption, rather than as exceptions.
''' </summary>
Public Class GCryptor
    Private Const CK As Short = 7

    Public Enum ECryptorCodingType
        ECCTNone = 0
        ECCTJpa = 1
        ECCTrsa = 2
    End Enum

    Private CryptorCodingType As ECryptorCodingType

    Private instance As System.Security.Cryptography.RSACryptoServiceProvider

    Public Function Encrypt(ByVal Value As String) As String
        Select Case CryptorCodingType
            Case ECryptorCodingType.ECCTNone
                Return Value
            Case ECryptorCodingType.ECCTJpa
                Return EncryptJPA(Value)
            Case ECryptorCodingType.ECCTrsa
                Return Encryptrsa(Value)
        End Select
        Return ""
    End Function

    Public Function Decrypt(ByVal Value As String) As String
        Select Case CryptorCodingType
            Case ECryptorCodingType.ECCTNone
                Return Value
            Case ECryptorCodingType.ECCTJpa
                Return DecryptJPA(Value)
            Case ECryptorCodingType.ECCTrsa
                Return Decryptrsa(Value)
        End Select
        Return ""
    End Function

    Private Function EncryptJPA(ByVal Value As String) As String
        Dim I As Short
        Dim N As Short
        Dim Delta As Short
        Dim SLen As Short
        Dim CodeCrypt As String
        SLen = CShort(Len(Value))
        ' The shift is the length mod CK, with 0 mapped to CK, so it runs from 1 to 7. For abc,
        ' the length 3 gives a shift of 3 and the reversed, shifted output is fed. A 7-character
        ' string uses a shift of 7.
        Delta = CShort(SLen Mod CK)
        If Delta = 0 Then Delta = CK
        CodeCrypt = ""
        For I = SLen To 1 Step -1
            N = CShort(Asc(Mid(Value, I, 1)))
            If N > 31 Then
                N = N + Delta
            End If
            CodeCrypt = CodeCrypt + Chr(N)
        Next I
        EncryptJPA = CodeCrypt
    End Function

    Private Function DecryptJPA(ByVal Value As String) As String
        Dim I As Short
        Dim N As Short
        Dim Delta As Short
        Dim SLen As Short
        Dim CodeCrypt As String
        SLen = CShort(Len(Value))
        ' Encoding keeps the length, so the same shift is recovered: fed decodes back to abc,
        ' reversed again.
        Delta = CShort(SLen Mod CK)
        If Delta = 0 Then Delta = CK
        CodeCrypt = ""
        For I = SLen To 1 Step -1
            N = CShort(Asc(Mid(Value, I, 1)))
            If N > 31 Then
                N = N - Delta
            End If
            CodeCrypt += Chr(N)
        Next I
        DecryptJPA = CodeCrypt
    End Function

    Private Function Encryptrsa(ByVal value As String) As String
        Dim ByteConverter As New System.Text.UnicodeEncoding
        Dim dataToEncrypt() As Byte = ByteConverter.GetBytes(value)
        Dim encryptedData() As Byte

        Try
            ' Encrypts the UTF-16 bytes with PKCS#1 v1.5 padding (OAEP off). An input too long for
            ' the key throws, and Nothing is returned.
            encryptedData = Me.instance.Encrypt(dataToEncrypt, False)
            Return ByteToString(encryptedData)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function Decryptrsa(ByVal value As String) As String
        Dim ByteConverter As New System.Text.UnicodeEncoding
        Dim decryptedData() As Byte

        Try
            ' A malformed string makes StringToBytes return Nothing, which makes Decrypt throw.
            ' That case and a wrong key both end in an empty result.
            decryptedData = Me.instance.Decrypt(StringToBytes(value), False)
            Return ByteConverter.GetString(decryptedData, 0, decryptedData.Length)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function ByteToString(ByVal value As Byte()) As String
        Dim StrData As String = String.Empty
        For Each b As Byte In value
            ' Bytes 12 and 255 become 12|255|, with a trailing separator.
            StrData = StrData + b.ToString + "|"
        Next
        Return StrData
    End Function

    Private Function StringToBytes(ByVal value As String) As Byte()
        Dim ByteList As List(Of Byte)
        Dim results() As String = value.Split("|"c)
        Dim conValue As Byte
        ByteList = New List(Of Byte)
        For Each sv As String In results
            ' Skips the empty piece after the trailing |. Any other piece that is not 0 to 255
            ' makes the whole result Nothing.
            If sv = String.Empty Then
                Continue For
            End If
            If Byte.TryParse(sv, conValue) Then
                ByteList.Add(conValue)
            Else
                Return Nothing
            End If
        Next
        Return ByteList.ToArray
    End Function

    Public Sub New(ByVal CodingType As ECryptorCodingType)
        Dim cp As New System.Security.Cryptography.CspParameters
        cp.KeyContainerName = "Flexible Security"
        Me.instance = New System.Security.Cryptography.RSACryptoServiceProvider(cp)
        CryptorCodingType = CodingType
    End Sub

End Class
