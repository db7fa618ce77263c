''' <summary>
''' Describes one file to transmit: its name, its local folder, and the kind of remote path it goes
''' to.
''' </summary>
Friend Class GTransFile

	' path associé:
	Public RemotePathType As GTransmission.GDeclaration.EPathType

	' Nom du fichier
	Public Filename As String

	' Le path local où il est enregistré
	Public LocalDir As String

	' Le relatif du path (à partir de ...\01)
	' seulement si RemotePathType=ePathDirWork
	Public RemoteRelDir As String
End Class
