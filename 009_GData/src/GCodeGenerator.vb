Imports System.Collections.Generic
Imports GBasic
Imports GSafe

''' <summary>
''' Classe d'outils permettant de récupérer des codes unique en fonction des éléments à inserer dans la base.
''' cette classe est autonome.
''' Fonctionnement :
'''   - à l'entré de chaque fonction GetNextXXXXCode, la première étape instancie la table de hash pour l'élément suivant, 
'''     si cette table existe déjà alors on ignore l'instanciation
'''   - on cherche le prochain code disponible en fonction du format souhaité pour l'élément courant
'''   - si un code est trouvé alors : 
'''       - on ajoute l'élément à la table de hash
'''       - on place le code dans la variable retournée
'''       - on retourne le codegénéré
'''   - si aucun code n'est trouvé : 
'''       - on déclecnhe une erreur
'''       - on retourne false
'''   ****************** Attention, cette classe est partagée ******************
'''   ****************** Attention, cette classe est partagée ******************
''' </summary>
''' <remarks>
''' </remarks>
Public Class GCodeGenerator

#Region "Fields"

    ''' <summary>
    ''' Each table caches the codes already used for one kind of record, keyed by code. It is loaded
    ''' from the item list on first use and then only grows in memory, so a code handed out but not
    ''' yet saved is never handed out again. All these tables are Shared, so every caller in the
    ''' process sees the same ones until Reset.
    ''' </summary>
    Private Shared htCustomerType As Hashtable
    Private Shared htProductType As Hashtable
    Private Shared htUnit As Hashtable
    Private Shared htMoreInfo As Hashtable
    Private Shared htCalendar As Hashtable
    Private Shared htTax As Hashtable
    Private Shared htPriceGroup As Hashtable
    Private Shared htInfoList As Hashtable
    Private Shared htPrintingFormat As Hashtable
    Private Shared htSupport As Hashtable
    Private Shared htInfoListItem As Hashtable
    Private Shared htCurrency As Hashtable
    Private Shared htGroup As Hashtable
    Private Shared htCashDeskModel As Hashtable
    Private Shared htTickets As Hashtable
    Private Shared htSupportType As Hashtable

    ''' <summary>
    ''' One cached table per info list code, because item codes only have to be unique within their
    ''' own list.
    ''' </summary>
    Private Shared iliHashtables As New Hashtable()
    ''' <summary>
    ''' One cached table per calendar code and calendar type pair, keyed as CalendarCode &amp; "-"
    ''' &amp; CalendarType.
    ''' </summary>
    Private Shared ptHashtables As New Hashtable()
    ''' <summary>
    ''' One cached table per group type, because group codes only have to be unique within their
    ''' own type.
    ''' </summary>
    Private Shared grHashtables As New Hashtable()

    ''' <summary>
    ''' Maps a product, consumer and validity combination key to the ticket code already given for
    ''' that combination.
    ''' </summary>
    Private Shared Dim3Ticket As New Hashtable

#End Region

#Region "Code generator"

    ''' <summary>
    ''' Donne le prochain code de modèle de caisse disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextCashDeskModelCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        ' Loaded only on the first call. Later calls reuse the same table until Reset.
        If GCodeGenerator.htCashDeskModel Is Nothing Then
            GCodeGenerator.htCashDeskModel = GetHashTable(GCashDeskModel.MakeItemList(Company))
        End If

        ' GetNextCodeFiveDigits also adds the code to the table, so two calls in a row return
        ' different codes.
        If GetNextCodeFiveDigits(Company, GCodeGenerator.htCashDeskModel, code) Then
            Return True
        End If

        ' Reached only when all 100000 codes from 00000 to 99999 are taken. The EError_Code value
        ' tells which generator failed.
        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ECashDeskModel, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False

    End Function

    ''' <summary>
    ''' Donne le prochain code de regroupment disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="GroupType">Type de regroupement</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextGroupCode(ByVal Company As GCompany, ByVal GroupType As GDeclaration.EGroupTypeCode, ByRef code As String) As Boolean
        If Not GCodeGenerator.grHashtables.ContainsKey(GroupType) Then
            GCodeGenerator.grHashtables.Add(GroupType, GetHashTable(GGroup.MakeItemList(Company, GroupType)))
        End If
        GCodeGenerator.htGroup = DirectCast(GCodeGenerator.grHashtables(GroupType), Hashtable)

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htGroup, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EGroup, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de devise disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextCurrencyCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htCurrency Is Nothing Then
            GCodeGenerator.htCurrency = GetHashTable(GCurrency.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htCurrency, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ECurrency, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code d'information complémentaire disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextMoreInfoCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htMoreInfo Is Nothing Then
            GCodeGenerator.htMoreInfo = GetHashTable(GMoreInfo.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htMoreInfo, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EMoreInfo, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de calendrier disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextCalendarCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htCalendar Is Nothing Then
            GCodeGenerator.htCalendar = GetHashTable(GCalendar.MakeItemList(Company, GDeclaration.ECalendarType.ECATPrice))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htCalendar, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ECalendar, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de taxe disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextTaxCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htTax Is Nothing Then
            GCodeGenerator.htTax = GetHashTable(GTax.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htTax, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ETax, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de groupe de prix disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    '''  </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextPriceGroupCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htPriceGroup Is Nothing Then
            GCodeGenerator.htPriceGroup = GetHashTable(GPriceGroup.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htPriceGroup, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EPriceGroup, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de liste d'information disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextInfoListCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htInfoList Is Nothing Then
            GCodeGenerator.htInfoList = GetHashTable(GInfoList.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htInfoList, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EInfoList, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function


    ''' <summary>
    ''' Donne le prochain code d'item de liste d'informations disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="InfoListCode">la liste d'information auquel il est rattaché</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextInfoListItemCode(ByVal Company As GCompany, ByVal InfoListCode As String, ByRef code As String) As Boolean
        Dim ht As Hashtable
        If Not iliHashtables.ContainsKey(InfoListCode) Then
            ' Built once per info list code. Add cannot collide here because ContainsKey was
            ' checked just above.
            ht = GetHashTable(GInfoListItem.MakeItemList(Company.Code, New GBasic.GBString(InfoListCode)))
            iliHashtables.Add(InfoListCode, ht)
        Else
            ht = DirectCast(iliHashtables(InfoListCode), Hashtable)
        End If

        If GetNextCodeFiveDigits(Company, ht, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EInfoListItem, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de période disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="CalendarCode">le type de période auquel il est rattaché</param>
    ''' <param name="CalendarType">le type de période auquel il est rattaché</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextPeriodTypeCode(ByVal Company As GCompany, ByVal CalendarCode As String, ByVal CalendarType As GDeclaration.ECalendarType, ByRef code As String) As Boolean
        Dim ht As Hashtable
        ' Both parts go into the key, so each calendar and type pair gets its own code space.
        Dim key As String = CalendarCode & "-" & CalendarType
        If Not ptHashtables.ContainsKey(key) Then
            ht = GetHashTable(GPeriodType.MakeItemList(Company.Code, New GBasic.GBString(CalendarCode), CalendarType))
            ptHashtables.Add(key, ht)
        Else
            ht = DirectCast(ptHashtables(key), Hashtable)
        End If

        If GetNextCodeFiveDigits(Company, ht, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EPeriodType, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de formatter disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    '''  </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextPrintingFormatCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htPrintingFormat Is Nothing Then
            GCodeGenerator.htPrintingFormat = GetHashTable(GPrintingFormat.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htPrintingFormat, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EPrintingFormat, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code d'item de type supports disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextSupportCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htSupport Is Nothing Then
            GCodeGenerator.htSupport = GetHashTable(GSupport.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htSupport, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ESupport, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de type de support disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique de 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextSupportTypeCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htSupportType Is Nothing Then
            GCodeGenerator.htSupportType = GetHashTable(GSupportType.MakeItemList(Company, False))
        End If

        If GetNextCodeFiveDigits(Company, GCodeGenerator.htSupportType, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ESupportType, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False

    End Function

    ''' <summary>
    ''' Donne le prochain code de type de client disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code alphabetique de 5 lettres [A-Z]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextCustomerTypeCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htCustomerType Is Nothing Then
            GCodeGenerator.htCustomerType = GetHashTable(GCustomerType.MakeItemList(Company, False))
        End If

        ' Customer type codes are five letters, not digits. See GetNextAlphaCode5 for the order in
        ' which they are tried.
        If GetNextAlphaCode5(Company, GCodeGenerator.htCustomerType, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ECustomerType, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code de type de produit disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code alphabetique de 5 lettres [A-Z]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextProductTypeCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htProductType Is Nothing Then
            GCodeGenerator.htProductType = GetHashTable(GProductType.MakeItemList(Company, False))
        End If

        If GetNextAlphaCode5(Company, GCodeGenerator.htProductType, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EProductType, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function


    ''' <summary>
    ''' Donne le prochain code d'unité disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code alphabetique de 5 lettres [A-Z]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetNextUnitCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htUnit Is Nothing Then
            GCodeGenerator.htUnit = GetHashTable(GUnit.MakeItemList(Company, True))
        End If

        If GetNextAlphaCode5(Company, GCodeGenerator.htUnit, code) Then
            Return True
        End If


        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.EUnit, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code alphabétique sur une lettre disponible
    ''' <param name="ht">la table de hash contenant les codes déjà générés</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code alphabetique de 1 lettre [A-Z]</returns>
    ''' </summary> 
    ''' <remarks></remarks>
    Private Shared Function GetNextAlphaCode(ByVal ht As Hashtable, ByRef code As String) As Boolean
        Dim L1 As Char
        ' Scans A to Z (character codes 65 to 90) and returns the first letter not in the table.
        ' Unlike the five-character helpers, it does not add the letter to the table. The caller
        ' must add it, or the same letter comes back on the next call.
        For i As Integer = Asc("A") To Asc("Z")
            L1 = Char.ConvertFromUtf32(i)(0)
            If ht.ContainsKey(L1.ToString()) = False Then
                code = CStr(L1)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Donne le prochain code numérique sur N chiffres disponible
    ''' <param name="ht">la table de hash contenant les codes déjà générés</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique sur N chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetNextNumCode(ByVal ht As Hashtable, ByRef code As String, ByVal digits As Integer) As Boolean
        ' 10 ^ digits is a Double, and CInt turns it into the last value, which is 99999 for five
        ' digits. The scan starts at 0, so the lowest free code wins and gaps left by removed
        ' codes are filled first.
        For i As Integer = 0 To CInt(10 ^ digits - 1)
            ' The format string of zeros pads on the left, so with 5 digits the value 42 becomes
            ' "00042". Keys loaded into the table must use the same padding, or existing codes are
            ' not seen as taken.
            Dim L As String = i.ToString(New String("0"c, digits))

            ' This lookup does not add the code. GetNextCodeFiveDigits does that.
            If ht.ContainsKey(L) = False Then
                code = L
                Return True
            End If
        Next

        ' Every value from 0 to 10 ^ digits - 1 is taken. In that case code is left unchanged.
        Return False
    End Function

    ''' <summary>
    ''' Retourne si présent ou ajoute le code à la Table.
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="ht">la table de hash contenant les codes déjà générés</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code numérique sur 5 chiffres [0-9]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetNextCodeFiveDigits(ByVal Company As GCompany, ByVal ht As Hashtable, ByRef code As String) As Boolean
        If GetNextNumCode(ht, code, 5) Then
            ' Adding right after finding the code reserves it in memory only. Nothing is written
            ' to the database here.
            ht.Add(code, New GItem(code, Company.Code.Value, ""))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Retourne ou le code ajouté suivant l'alphabet : 
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="ht">la table de hash contenant les codes déjà générés</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>le code démarre AAAAA AAAAB ... la dernière lettre varie en premier AAAAZ AAABA ...</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetNextAlphaCode5(ByVal Company As GCompany, ByVal ht As Hashtable, ByRef code As String) As Boolean
        ' There are 26^5 = 11881376 possible codes. The last letter varies fastest, so AAAAZ is
        ' followed by AAABA. As with digit codes, the lowest free code wins.
        Dim L1, L2, L3, L4, L5 As Char
        For i1 As Integer = Asc("A") To Asc("Z")
            L1 = Char.ConvertFromUtf32(i1)(0)
            For i2 As Integer = Asc("A") To Asc("Z")
                L2 = Char.ConvertFromUtf32(i2)(0)
                For i3 As Integer = Asc("A") To Asc("Z")
                    L3 = Char.ConvertFromUtf32(i3)(0)
                    For i4 As Integer = Asc("A") To Asc("Z")
                        L4 = Char.ConvertFromUtf32(i4)(0)
                        For i5 As Integer = Asc("A") To Asc("Z")
                            L5 = Char.ConvertFromUtf32(i5)(0)
                            ' code is overwritten on every try. On a False return it holds
                            ' "ZZZZZ", not the value the caller passed in.
                            code = L1.ToString() & L2.ToString() & L3.ToString() & L4.ToString() & L5.ToString()
                            If ht.ContainsKey(code) = False Then
                                ht.Add(code, New GItem(code, Company.Code.Value, ""))
                                Return True
                            End If
                        Next
                    Next
                Next
            Next
        Next

        Return False
    End Function

    ''' <summary>
    ''' Génère une Table de Hash à partir d'une liste de GItem
    ''' </summary>
    ''' <param name="list">La liste de GItem à mettre en table de Hash</param>
    ''' <returns>La table de Hash</returns>
    ''' <remarks></remarks>
    Private Shared Function GetHashTable(ByVal list As GItemList) As Hashtable
        Dim table As Hashtable
        ' Capacity is set to the list count so the table does not have to grow while it is filled.
        table = New Hashtable(list.Count)
        For Each Item As GItem In list
            ' Hashtable.Add throws ArgumentException on a duplicate key, so the list must not
            ' repeat a code. The ticket table skips duplicates instead.
            table.Add(Item.Code, Item)
        Next
        Return table
    End Function

    ''' <summary>
    ''' Donne le prochain code d'item de type ticket disponible
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="code">le code secondaire généré par la fonction</param>
    ''' <returns>la valeur de retour est un code alphabetique de 5 lettres [A-Z]*</returns>
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetNextTicketCode(ByVal Company As GCompany, ByRef code As String) As Boolean
        If GCodeGenerator.htTickets Is Nothing Then
            ' Ticket codes come from GTicket.MakeCodeList, loaded through GetTicketHashTable,
            ' which tolerates repeated codes.
            GCodeGenerator.htTickets = GetTicketHashTable(Company)
        End If

        If GetNextAlphaCode5(Company, GCodeGenerator.htTickets, code) Then
            Return True
        End If

        GGlobal.GDI.Error.Init(GGlobal.MMessage, 70, EError_Code.ETicket, , "GCodeGenerator", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Return False
    End Function

    ''' <summary>
    ''' retourne une table de hachage avec les codes tickets pour tester ensuite si un code existe déjà
    ''' donc éviter de le frapper 2 fois
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Function GetTicketHashTable(ByVal Company As GCompany) As Hashtable
        Dim li As GItemList

        'on charge tout les tickets dans l'ht
        li = GTicket.MakeCodeList(Company)
        Dim ht As Hashtable

        ht = New Hashtable(li.Count)
        For Each I As GItem In li
            ' Keeping the first item and skipping later ones avoids the ArgumentException that Add
            ' raises on a duplicate key. The code is marked as taken either way.
            If ht.ContainsKey(I.Code) Then
                'un ticket en base n'a pas un code unique, on l'ignore
            Else
                ht.Add(I.Code, I)
            End If
        Next

        Return ht
    End Function

#End Region

#Region "Dim 3"

    ''' <summary>
    ''' Selon le produit, le consommateur et la validité spécifié par l'utilisateur, 
    ''' créer un numéro de ticket
    ''' </summary>
    ''' <param name="Company">la Société pour laquelle le code est demandé</param>
    ''' <param name="Product">Produit visé par le ticket</param>
    ''' <param name="Consumer">Individu acheteur/récepteur du ticket</param>
    ''' <param name="Validity">Validité exprimée selon la Calendrier des tickets spécifié dan Gamme</param>
    ''' <param name="Code">Code du ticket généré</param>
    ''' <remarks></remarks>
    Public Shared Function GetTicketCode(ByVal Company As GCompany, ByVal Product As GProductType, ByVal Consumer As GCustomerType, ByVal Validity As GValidity, ByRef Code As String) As Boolean
        Dim res As Boolean
        ' GMTicket is asked first. A new code is generated here only when it returns False.
        res = GMTicket.GetTicketCode(Company, Product, Consumer, Validity, Code)

        'si aucun code trouvé on en cherche un nouveau
        If res Then
            Return True
        End If


        Dim CodeSeek As String
        ' The key joins the company code and code of the product, consumer and validity with "-".
        ' For example, company "A" with codes "1", "2" and "3" gives "A-1-A-2-A-3".
        CodeSeek = Product.CompanyCode.Value & "-" & Product.Code.Value & "-" & Consumer.CompanyCode.Value & _
        "-" & Consumer.Code.Value & "-" & Validity.CompanyCode.Value & "-" & Validity.Code.Value
        ' Within one process, the same combination always gets the same code. Reset leaves this
        ' map untouched.
        If Not GCodeGenerator.Dim3Ticket.ContainsKey(CodeSeek) Then
            res = GetNextTicketCode(Company, Code)
            If res Then
                ' The code is stored only on success, so a failed attempt is tried again on the
                ' next call.
                GCodeGenerator.Dim3Ticket.Add(CodeSeek, Code)
            End If
            Return res
        Else
            Code = CStr(GCodeGenerator.Dim3Ticket(CodeSeek))
            Return True
        End If
    End Function

#End Region

    ''' <summary>
    ''' reset des classes pour regenerer des nouveaux codes
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Reset()
        ' Setting a table to Nothing makes the next matching Get method reload it from the item
        ' list.
        GCodeGenerator.htCustomerType = Nothing
        GCodeGenerator.htProductType = Nothing
        GCodeGenerator.htUnit = Nothing
        GCodeGenerator.htMoreInfo = Nothing
        GCodeGenerator.htCalendar = Nothing
        GCodeGenerator.htTax = Nothing
        GCodeGenerator.htPriceGroup = Nothing
        GCodeGenerator.htInfoList = Nothing
        GCodeGenerator.htPrintingFormat = Nothing
        GCodeGenerator.htSupport = Nothing
        GCodeGenerator.htInfoListItem = Nothing
        GCodeGenerator.htCurrency = Nothing
        GCodeGenerator.htGroup = Nothing
        GCodeGenerator.htCashDeskModel = Nothing

        ' These tables are replaced with empty ones rather than set to Nothing, because their
        ' Get methods call ContainsKey without a null check.
        GCodeGenerator.iliHashtables = New Hashtable()
        GCodeGenerator.ptHashtables = New Hashtable()
        GCodeGenerator.grHashtables = New Hashtable()

        GCodeGenerator.htTickets = Nothing
        GCodeGenerator.htSupportType = Nothing
    End Sub

    ''' <summary>
    ''' Enumère l'ensemble des erreurs pouvant intervenir au cours de la Génération de code
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EError_Code
        ''' <summary>
        ''' These values are passed to Error.Init to tell which generator ran out of codes.
        ''' </summary>
        ECashDeskModel = 1
        EGroup = 2
        ECurrency = 3
        EMoreInfo = 4
        ECalendar = 5
        ETax = 6
        EPriceGroup = 7
        EInfoList = 8
        EInfoListItem = 9
        EPeriodType = 10
        EPrintingFormat = 11
        ESupport = 12
        ECustomerType = 13
        EProductType = 14
        EUnit = 15
        ETicket = 16
        ESupportType = 17
    End Enum

End Class
