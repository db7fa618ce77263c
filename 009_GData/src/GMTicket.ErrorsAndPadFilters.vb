' Declares the private error codes for GMTicket and a check for whether any filter is set.
' ExistAtLeastOneFilter scans four filter dictionaries in a fixed order and stops at the first
' filter that holds a value.
Imports GBasic

Partial Friend Class GMTicket

#Region "Subs"

#Region "Functions"

    Private Enum Error_Renamed
        EFindProductType
        EFindCustomerType
        EFindUnit
        EFindTicket
        EFindLinkTicket
        EFindPrintingFormat
        ''' <summary>
        ''' The first six members take 0 to 5 implicitly and this one is set to 7, so no member has
        ''' the value 6.
        ''' </summary>
        EFindParamTicket = 7
        EValidLinkPackage = 8
        ELblTicket = 9
        ELblGroup = 10
        ELblPackage = 11
        ENoEndDate = 12
        ELblTextField = 13
        ELblSupport = 14
        ElblBedDayContract = 15
        EValidateLinkBedDay = 16
        EFindTicketLabel = 17
        EFindProductTypeLabel = 18
        EFindCustomerTypeLabel = 19
        EFindUnitLabel = 20
        EColumnLabel = 21
        EColumnCode = 22
        EColumnUsage = 23
        EColumnProductCategoryLabel = 24
        EColumnConsumerCategoryLabel = 25
        EColumnValidityCategoryLabel = 26
        EColumnCompanyCode = 27
    End Enum

    ''' <summary>
    ''' Returns True as soon as one filter is set. A dictionary that is Nothing or empty is skipped.
    ''' </summary>
    Private Function ExistAtLeastOneFilter(ByVal filtersFromString As Dictionary(Of String, GBString), ByVal filtersFromInfoList As Dictionary(Of String, GBString), ByVal filtersFromStartDouble As Dictionary(Of String, GBDouble), ByVal filtersFromEndDouble As Dictionary(Of String, GBDouble)) As Boolean
        Dim exist As Boolean = False
        ' Each later block repeats the Not exist guard, so it runs only when every earlier
        ' dictionary held no set filter.
        If Not exist AndAlso filtersFromString IsNot Nothing AndAlso filtersFromString.Count > 0 Then
            For Each filterName As String In filtersFromString.Keys
                ' A string filter counts as set when its Value is neither Nothing nor empty.
                exist = Not String.IsNullOrEmpty(filtersFromString(filterName).Value)
                If exist Then
                    Exit For
                End If
            Next
        End If
        If Not exist AndAlso filtersFromInfoList IsNot Nothing AndAlso filtersFromInfoList.Count > 0 Then
            For Each filterName As String In filtersFromInfoList.Keys
                Dim filterValue As New GBString
                ' These three category keys hold an id, which is turned into a child code. An
                ' empty code becomes a single space, so a present category key always makes exist
                ' True.
                If filterName = "ProductCategoryLabel" OrElse filterName = "CustomerCategoryLabel" OrElse filterName = "ValidityCategoryLabel" Then
                    filterValue.Value = GBasic.GGBasic.GetChildCodeFromId(filtersFromInfoList(filterName).Value).Value
                    If String.IsNullOrEmpty(filterValue.Value) Then
                        filterValue.Value = " "
                    End If
                Else
                    filterValue.Value = filtersFromInfoList(filterName).Value
                End If
                exist = Not String.IsNullOrEmpty(filterValue.Value)
                If exist Then
                    Exit For
                End If
            Next
        End If
        If Not exist AndAlso filtersFromStartDouble IsNot Nothing AndAlso filtersFromStartDouble.Count > 0 Then
            For Each filterName As String In filtersFromStartDouble.Keys
                ' Double.MinValue marks an unset start bound, so any other value counts as a
                ' filter.
                exist = (filtersFromStartDouble(filterName).Value <> Double.MinValue)
                If exist Then
                    Exit For
                End If
            Next
        End If
        If Not exist AndAlso filtersFromEndDouble IsNot Nothing AndAlso filtersFromEndDouble.Count > 0 Then
            For Each filterName As String In filtersFromEndDouble.Keys
                ' Double.MaxValue marks an unset end bound.
                exist = (filtersFromEndDouble(filterName).Value <> Double.MaxValue)
                If exist Then
                    Exit For
                End If
            Next
        End If
        ' False only when every dictionary is Nothing, empty, or holds only unset values.
        Return exist
    End Function

#End Region
#End Region

End Class
