''' <summary>
''' Which customer fields must be filled, one Boolean per field. Stored as an Integer with one bit
''' each, from Name = 1 and Surname = 2 up to Picture = 262144.
''' </summary>
Public Class GMandatoryFields

#Region "Variables"
    ''' <summary>
    ''' Every flag starts False and New then assigns each of them. The properties and ToInteger read
    ''' and write these same fields, so they are the object's only state.
    ''' </summary>
    Private mvarName As Boolean
    Private mvarSurName As Boolean
    Private mvarBirthDate As Boolean
    Private mvarNationality As Boolean
    Private mvarTelephonNumber As Boolean
    Private mvarMobilNumber As Boolean
    Private mvarFaxNumber As Boolean
    Private mvarMail As Boolean
    Private mvarClientType As Boolean
    Private mvarSex As Boolean
    Private mvarHeading As Boolean
    Private mvarAddress1 As Boolean
    Private mvarAddress2 As Boolean
    Private mvarAddress3 As Boolean
    Private mvarAddress4 As Boolean
    Private mvarPostCode As Boolean
    Private mvarTown As Boolean
    Private mvarCountry As Boolean
    Private mvarPicture As Boolean
#End Region

#Region "Properties "

    ''' <summary>
    ''' Each getter returns by assigning to the property name, which is how Visual Basic sets a
    ''' return value. Each setter stores the value with no check, and a later ToInteger call reads
    ''' whatever was stored last.
    ''' </summary>
    Public Property Name() As Boolean
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As Boolean)
            ' The getter returns whatever is stored here, but ToInteger never reads mvarName. So
            ' setting Name to False cannot clear the lowest bit of the integer form.
            mvarName = Value
        End Set
    End Property

    Public Property Surname() As Boolean
        Get
            Surname = mvarSurName
        End Get
        Set(ByVal Value As Boolean)
            mvarSurName = Value
        End Set
    End Property

    Public Property BirthDate() As Boolean
        Get
            BirthDate = mvarBirthDate
        End Get
        Set(ByVal Value As Boolean)
            mvarBirthDate = Value
        End Set
    End Property

    Public Property Nationality() As Boolean
        Get
            Nationality = mvarNationality
        End Get
        Set(ByVal Value As Boolean)
            mvarNationality = Value
        End Set
    End Property

    ''' <summary>
    ''' TelephonNumber and MobilNumber are separate flags with weights 16 and 32, so either one can
    ''' be required without the other.
    ''' </summary>
    Public Property TelephonNumber() As Boolean
        Get
            TelephonNumber = mvarTelephonNumber
        End Get
        Set(ByVal Value As Boolean)
            mvarTelephonNumber = Value
        End Set
    End Property

    Public Property MobilNumber() As Boolean
        Get
            MobilNumber = mvarMobilNumber
        End Get
        Set(ByVal Value As Boolean)
            mvarMobilNumber = Value
        End Set
    End Property

    Public Property FaxNumber() As Boolean
        Get
            FaxNumber = mvarFaxNumber
        End Get
        Set(ByVal Value As Boolean)
            mvarFaxNumber = Value
        End Set
    End Property

    Public Property Mail() As Boolean
        Get
            Mail = mvarMail
        End Get
        Set(ByVal Value As Boolean)
            mvarMail = Value
        End Set
    End Property

    Public Property ClientType() As Boolean
        Get
            ClientType = mvarClientType
        End Get
        Set(ByVal Value As Boolean)
            mvarClientType = Value
        End Set
    End Property

    Public Property Sex() As Boolean
        Get
            Sex = mvarSex
        End Get
        Set(ByVal Value As Boolean)
            mvarSex = Value
        End Set
    End Property

    Public Property Heading() As Boolean
        Get
            Heading = mvarHeading
        End Get
        Set(ByVal Value As Boolean)
            mvarHeading = Value
        End Set
    End Property


    ''' <summary>
    ''' The four address lines are independent flags with consecutive weights 2048, 4096, 8192 and
    ''' 16384. Requiring only Address1 and Address2, for example, adds 6144 to the integer form.
    ''' </summary>
    Public Property Address1() As Boolean
        Get
            Address1 = mvarAddress1
        End Get
        Set(ByVal Value As Boolean)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Address2() As Boolean
        Get
            Address2 = mvarAddress2
        End Get
        Set(ByVal Value As Boolean)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address3() As Boolean
        Get
            Address3 = mvarAddress3
        End Get
        Set(ByVal Value As Boolean)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property Address4() As Boolean
        Get
            Address4 = mvarAddress4
        End Get
        Set(ByVal Value As Boolean)
            mvarAddress4 = Value
        End Set
    End Property

    ''' <summary>
    ''' PostCode, Town and Country carry weights 32768, 65536 and 131072, so requiring all three
    ''' adds 229376.
    ''' </summary>
    Public Property PostCode() As Boolean
        Get
            PostCode = mvarPostCode
        End Get
        Set(ByVal Value As Boolean)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Town() As Boolean
        Get
            Town = mvarTown
        End Get
        Set(ByVal Value As Boolean)
            mvarTown = Value
        End Set
    End Property

    Public Property Country() As Boolean
        Get
            Country = mvarCountry
        End Get
        Set(ByVal Value As Boolean)
            mvarCountry = Value
        End Set
    End Property

    Public Property Picture() As Boolean
        Get
            Picture = mvarPicture
        End Get
        Set(ByVal Value As Boolean)
            mvarPicture = Value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' The bits are read from the two's complement form of the Integer. A negative value such as -1
    ''' has all of the low nineteen bits set and makes every flag True, while 0 leaves every flag
    ''' False.
    ''' </summary>
    Public Sub New(ByVal fields As Integer)
        ' These three are overwritten by the bit tests below, so they have no lasting effect.
        mvarBirthDate = False
        mvarMail = False
        mvarAddress3 = False


        ' Each bit of fields sets one flag and bits above 262144 are ignored. For example, 133 = 1
        ' + 4 + 128 sets Name, BirthDate and Mail and clears all the others.
        If ((fields And 1) = 1) Then _
            mvarName = True _
        Else _
            mvarName = False

        ' Each test masks with a single bit and compares against that same bit, so it is true
        ' exactly when that bit is set and ignores all the others. For example, 6 = 2 + 4 sets
        ' Surname here and BirthDate below, but leaves Name False.
        If ((fields And 2) = 2) Then _
            mvarSurName = True _
        Else _
            mvarSurName = False

        If ((fields And 4) = 4) Then _
            mvarBirthDate = True _
        Else _
            mvarBirthDate = False

        If ((fields And 8) = 8) Then _
            mvarNationality = True _
        Else _
            mvarNationality = False

        If ((fields And 16) = 16) Then _
            mvarTelephonNumber = True _
        Else _
            mvarTelephonNumber = False

        If ((fields And 32) = 32) Then _
            mvarMobilNumber = True _
        Else _
            mvarMobilNumber = False


        If ((fields And 64) = 64) Then _
            mvarFaxNumber = True _
        Else _
            mvarFaxNumber = False

        If ((fields And 128) = 128) Then _
            mvarMail = True _
        Else _
            mvarMail = False

        ' ClientType and Sex sit on neighbouring bits, so 768 = 256 + 512 sets both flags and
        ' nothing else.
        If ((fields And 256) = 256) Then _
            mvarClientType = True _
        Else _
            mvarClientType = False

        If ((fields And 512) = 512) Then _
            mvarSex = True _
        Else _
            mvarSex = False


        If ((fields And 1024) = 1024) Then _
            mvarHeading = True _
        Else _
            mvarHeading = False


        If ((fields And 2048) = 2048) Then _
            mvarAddress1 = True _
        Else _
            mvarAddress1 = False

        If ((fields And 4096) = 4096) Then _
            mvarAddress2 = True _
        Else _
            mvarAddress2 = False

        If ((fields And 8192) = 8192) Then _
            mvarAddress3 = True _
        Else _
            mvarAddress3 = False

        If ((fields And 16384) = 16384) Then _
            mvarAddress4 = True _
        Else _
            mvarAddress4 = False

        If ((fields And 32768) = 32768) Then _
            mvarPostCode = True _
        Else _
            mvarPostCode = False

        If ((fields And 65536) = 65536) Then _
            mvarTown = True _
        Else _
            mvarTown = False

        If ((fields And 131072) = 131072) Then _
            mvarCountry = True _
        Else _
            mvarCountry = False

        ' This is the highest bit read, 262144 = 2 to the 18th, which gives nineteen flags from 1
        ' up to this one.
        If ((fields And 262144) = 262144) Then _
            mvarPicture = True _
        Else _
            mvarPicture = False
    End Sub


    ''' <summary>
    ''' Rebuilds the value with the same bit weights as New, so a change to any bit must be made in
    ''' both places.
    ''' </summary>
    Public Function ToInteger() As Integer
        ' Starts at 1, so the Name bit is always set whatever the Name property holds. For
        ' example, New(0).ToInteger() returns 1, and Surname plus Mail gives 1 + 2 + 128 = 131.
        ' With every flag set the result is 524287, which fits an Integer.
        ToInteger = 1
        ' Each flag adds a different power of two at most once, so no sum carries into another
        ' bit. The additions therefore give the same result as Or, and these tests can be put in
        ' any order.
        If mvarSurName Then
            ToInteger = ToInteger + 2
        End If
        If mvarBirthDate Then
            ToInteger = ToInteger + 4
        End If
        If mvarNationality Then
            ToInteger = ToInteger + 8
        End If
        If mvarTelephonNumber Then
            ToInteger = ToInteger + 16
        End If
        If mvarMobilNumber Then
            ToInteger = ToInteger + 32
        End If
        If mvarFaxNumber Then
            ToInteger = ToInteger + 64
        End If
        ' Because Name is always added, New(6).ToInteger() returns 7, not 6. A value comes back
        ' unchanged when it has bit 1 set and nothing above 262144; for example,
        ' New(133).ToInteger() returns 133.
        If mvarMail Then
            ToInteger = ToInteger + 128
        End If
        If mvarClientType Then
            ToInteger = ToInteger + 256
        End If
        If mvarSex Then
            ToInteger = ToInteger + 512
        End If

        If mvarHeading Then
            ToInteger = ToInteger + 1024
        End If

        If mvarAddress1 Then
            ToInteger = ToInteger + 2048
        End If
        If mvarAddress2 Then
            ToInteger = ToInteger + 4096
        End If
        If mvarAddress3 Then
            ToInteger = ToInteger + 8192
        End If
        If mvarAddress4 Then
            ToInteger = ToInteger + 16384
        End If
        If mvarPostCode Then
            ToInteger = ToInteger + 32768
        End If
        If mvarTown Then
            ToInteger = ToInteger + 65536
        End If
        If mvarCountry Then
            ToInteger = ToInteger + 131072
        End If
        If mvarPicture Then
            ' This is the last weight added, matching the last bit New reads. A value given to New
            ' with only higher bits, such as 524288, sets no flag, so its ToInteger() result is 1.
            ToInteger = ToInteger + 262144
        End If
    End Function
#End Region
End Class
