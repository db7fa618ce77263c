''' <summary>
''' A season (an accounting year of the site): its row in table Season of GAdmin.mdb (Code, Label,
''' StartDate, EndDate) and its data folder. The current season's data are in GCurrentPath (its
''' INI\GSeason.ini names it); every other season is stored in path\Code, path being the seasons'
''' folder, [Season] Path of GAdmin.ini. The active season is the one whose data are in GPath.
''' </summary>
Public Class GSeason
    Public Enum TStatus
        Current = 0
        Stored = 1
    End Enum

    Public Code As New GBString
    Public Label As New GBString
    Public path As New GBString
    Public StartDate As New GBDate
    Public EndDate As New GBDate
    Public Status As New GBInteger

    Public ReadOnly Property FullPath() As String
        Get
            Return path.Value & "\" & Code.Value
        End Get
    End Property

    ''' <summary>The season whose data are in GPath.</summary>
    Public Function FindActive() As Boolean
        Return MSeason.Find(GB.ActiveSeasonCode, Me)
    End Function

    ''' <summary>The season whose data are in GCurrentPath.</summary>
    Public Function FindCurrent() As Boolean
        Return MSeason.Find(MSeason.CodeInFolder(GB.GCurrentPath), Me)
    End Function

    Public Function isActive() As Boolean
        Return Code.Value <> "" And Code.Value = GB.ActiveSeasonCode
    End Function

    ''' <summary>Where the season's data are now: GCurrentPath for the current season, else its own folder.</summary>
    Public Function GetDataPath() As String
        If Status.Value = TStatus.Current Then Return GB.GCurrentPath
        Return FullPath
    End Function
End Class

''' <summary>
''' The seasons of the site: table Season of GAdmin.mdb, with the status that the season folders
''' give.
''' </summary>
Public Class GMSeason
    ''' <summary>[Season] Code of folder\INI\GSeason.ini ("" when there is none).</summary>
    Public Function CodeInFolder(ByVal folder As String) As String
        Dim code As String = ""
        If IO.File.Exists(folder & "\INI\GSeason.ini") Then
            Dim seasonIni As New GConfig
            seasonIni.Init(folder & "\INI\GSeason.ini")
            seasonIni.ReadString("Season", "Code", "", code, False)
        End If
        Return Trim(code)
    End Function

    ''' <summary>The seasons' folder: [Season] Path of GAdmin.ini, else the folder above GCurrentPath.</summary>
    Public Function SeasonsPath() As String
        Dim folder As String = ""
        config.ReadString("Season", "Path", "", folder, False)
        If folder = "" Then folder = IO.Path.GetDirectoryName(GB.GCurrentPath.TrimEnd("\"c, "/"c))
        Return folder
    End Function

    Public Function Find(ByVal code As String, ByVal season As GSeason) As Boolean
        Dim seasons As List(Of GSeason) = List()
        For Each s As GSeason In seasons
            If s.Code.Value = code Then
                season.Code.Value = s.Code.Value
                season.Label.Value = s.Label.Value
                season.path.Value = s.path.Value
                season.StartDate.Value = s.StartDate.Value
                season.EndDate.Value = s.EndDate.Value
                season.Status.Value = s.Status.Value
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Every season of table Season, by code.</summary>
    Public Function List() As List(Of GSeason)
        Dim result As New List(Of GSeason)
        Dim rs As GMDBResultSet = Nothing
        Dim nbr As Integer
        Dim current As String = CodeInFolder(GB.GCurrentPath)
        If MDB.ExecuteQueryWithResult("SELECT Code, Label, StartDate, EndDate FROM Season ORDER BY Code", rs, nbr) Then
            Do While Not rs.EOF
                Dim s As New GSeason
                s.Code.SQLToVB(rs.rdoColumns("Code").Value)
                s.Code.Value = Trim(s.Code.Value)
                s.Label.SQLToVB(rs.rdoColumns("Label").Value)
                s.StartDate.SQLToVB(rs.rdoColumns("StartDate").Value)
                s.EndDate.SQLToVB(rs.rdoColumns("EndDate").Value)
                s.path.Value = SeasonsPath()
                s.Status.Value = If(s.Code.Value = current, GSeason.TStatus.Current, GSeason.TStatus.Stored)
                result.Add(s)
                rs.MoveNext()
            Loop
        End If
        Return result
    End Function

    ''' <summary>Adds the season's row (its folders are made by GMFileSeason.Create or CreateFrom).</summary>
    Public Function Add(ByVal season As GSeason) As Boolean
        Return MDB.ExecuteQueryWithParameters("INSERT INTO Season (Code, Label, StartDate, EndDate) VALUES (@p0, @p1, @p2, @p3)",
                                              season.Code.Value, season.Label.Value, season.StartDate.Value, season.EndDate.Value)
    End Function
End Class
