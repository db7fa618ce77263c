''' <summary>
''' Holds a file name, a path and a label as three independent string properties, each stored as set
''' and returned unchanged, with no check or link between them.
''' </summary>
Friend Class GSaleConfig

	Private mvarFileName As String

	Private mvarPath As String

	Private mvarLabel As String

	Public Property Filename() As String
		Get
			Return mvarFileName
		End Get
		Set(ByVal Value As String)
			mvarFileName = Value
		End Set
	End Property

	Public Property Path() As String
		Get
			Return mvarPath
		End Get
		Set(ByVal Value As String)
			mvarPath = Value
		End Set
	End Property

	Public Property Label() As String
		Get
			Return mvarLabel
		End Get
		Set(ByVal Value As String)
			mvarLabel = Value
		End Set
	End Property
End Class
