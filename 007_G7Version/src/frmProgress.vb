''' <summary>
''' Wait window shown while databases are created or converted, with no logic of its own.
''' </summary>
Friend Class frmProgress
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
End Class
