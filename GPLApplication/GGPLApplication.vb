''' <summary>The suite's programs, as their windows, splash and message boxes name them.</summary>
Public Enum ApplicationEnum
    eUnknown = 0
    Misc = 1
    ETransmission = 2
    APPLICATION_EXECUTE = 3
    KDReader = 4
    Update = 5
End Enum

''' <summary>
''' The suite's application catalogue: the name, title and icon of each program. The programs'
''' icons are not in the repository: a blank placeholder (Application.ico) stands in for each.
''' </summary>
Public Class GGPLApplication
    ''' <summary>The catalogue is built in; there is nothing to read.</summary>
    Public Function Init() As Boolean
        Return True
    End Function

    Public Function GetApplicationIcon(ByVal Application As ApplicationEnum) As Icon
        Using s As IO.Stream = GetType(GGPLApplication).Assembly.GetManifestResourceStream("GPLApplication.Application.ico")
            Return New Icon(s)
        End Using
    End Function

    Public Function GetApplicationName(ByVal Application As ApplicationEnum) As String
        Select Case Application
            Case ApplicationEnum.Update
                Return "Update"
            Case ApplicationEnum.KDReader
                Return "Self Service Reader"
            Case ApplicationEnum.ETransmission, ApplicationEnum.APPLICATION_EXECUTE
                Return "Transmission"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>The product's name followed by the program's, e.g. "Flexible Update".</summary>
    Public Function GetApplicationTitle(ByVal Application As ApplicationEnum) As String
        Return Trim("Flexible " & GetApplicationName(Application))
    End Function
End Class
