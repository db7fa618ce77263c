''' <summary>
''' Describes one database descriptor as display text, using a configurator it is handed. Name looks
''' up the message text for the descriptor. Db asks the configurator for the DSN of the current
''' company code and formats where the database lives according to the driver type. The photo
''' properties pass the configurator's values straight through. Every read queries again, and
''' nothing is cached.
''' </summary>
Friend Class DBInfo
    Private _id As GData.GDeclaration.EDatabaseDescriptor
    Private _dbconf As GBasic.IDatabaseConfigurator

    Public Sub New(ByVal id As GData.GDeclaration.EDatabaseDescriptor, ByVal dbconf As GBasic.IDatabaseConfigurator)
        _id = id
        _dbconf = dbconf
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Name = UpgradeSupport.GD.FindMsgDatabaseDescriptor(_id)
        End Get
    End Property
    Public ReadOnly Property Db() As String
        Get
            Dim dsn As GBasic.GDsn

            ' Db is empty text when no DSN exists for the current company code or when the driver
            ' is neither ADO Access nor SQL Server.
            dsn = _dbconf.GetDSN(UpgradeSupport.GD.CompanyCode.Value)
            If Not dsn Is Nothing Then

                Select Case dsn.Type
                    Case GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess
                        Db = dsn.AccessDBQ
                    Case GBasic.GDeclaration.EDBDriverType.EDBSQLServer
                        Select Case _id
                            ' For these two descriptors the database name in parentheses comes
                            ' from the configurator for the current company, not from the DSN.
                            Case GData.GDeclaration.EDatabaseDescriptor.DATABASE_AUDITG, GData.GDeclaration.EDatabaseDescriptor.DATABASE_MAG
                                Db = dsn.SQLServer & " (" & _dbconf.SQLServerDBName(UpgradeSupport.GD.CompanyCode.Value) & ")"
                            Case Else
                                Db = dsn.SQLServer & " (" & dsn.SQLDatabase & ")"
                        End Select
                    Case Else
                        Db = ""
                End Select
                Exit Property
            End If
            Db = ""
        End Get
    End Property

    Public ReadOnly Property HasPhotoPath() As Boolean
        Get
            HasPhotoPath = _dbconf.HasPhotoPath
        End Get
    End Property

    Public ReadOnly Property PhotoPath() As String
        Get
            PhotoPath = _dbconf.PhotoPath
        End Get
    End Property
End Class
