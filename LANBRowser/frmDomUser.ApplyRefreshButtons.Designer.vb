Partial Class frmDomUser
	Inherits System.Windows.Forms.Form

	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
