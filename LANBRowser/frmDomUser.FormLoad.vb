' When the form loads, passes DomUserMod.DomUserToModify to EnumUser, then sets the window title
' to ShortUserName.
Partial Public Class frmDomUser
    Inherits System.Windows.Forms.Form

    Private Sub frmDomUser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EnumUser(DomUserMod.DomUserToModify)
        Me.Text = ShortUserName
    End Sub

End Class
