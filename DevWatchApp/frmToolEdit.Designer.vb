<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmToolEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bnok = New System.Windows.Forms.Button
        Me.bncancel = New System.Windows.Forms.Button
        Me.bnbrowse = New System.Windows.Forms.Button
        Me.tbname = New System.Windows.Forms.TextBox
        Me.tbcmd = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'bnok
        '
        Me.bnok.Location = New System.Drawing.Point(408, 16)
        Me.bnok.Name = "bnok"
        Me.bnok.Size = New System.Drawing.Size(80, 24)
        Me.bnok.TabIndex = 0
        Me.bnok.Text = "&Ok"
        '
        'bncancel
        '
        Me.bncancel.Location = New System.Drawing.Point(408, 56)
        Me.bncancel.Name = "bncancel"
        Me.bncancel.Size = New System.Drawing.Size(80, 24)
        Me.bncancel.TabIndex = 1
        Me.bncancel.Text = "&Cancel"
        '
        'bnbrowse
        '
        Me.bnbrowse.Location = New System.Drawing.Point(408, 96)
        Me.bnbrowse.Name = "bnbrowse"
        Me.bnbrowse.Size = New System.Drawing.Size(80, 24)
        Me.bnbrowse.TabIndex = 2
        Me.bnbrowse.Text = "B&rowse"
        '
        'tbname
        '
        Me.tbname.Location = New System.Drawing.Point(16, 32)
        Me.tbname.Name = "tbname"
        Me.tbname.Size = New System.Drawing.Size(352, 20)
        Me.tbname.TabIndex = 3
        Me.tbname.Text = ""
        '
        'tbcmd
        '
        Me.tbcmd.Location = New System.Drawing.Point(16, 96)
        Me.tbcmd.Name = "tbcmd"
        Me.tbcmd.Size = New System.Drawing.Size(352, 20)
        Me.tbcmd.TabIndex = 4
        Me.tbcmd.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "&Name"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "&Command to execute"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(456, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Enter $DEVICE to pass the device name to the command"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(480, 24)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Enter $IPADDRESS to pass the entry's Param1 to the command"
        '
        'frmToolEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 217)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tbcmd)
        Me.Controls.Add(Me.tbname)
        Me.Controls.Add(Me.bnbrowse)
        Me.Controls.Add(Me.bncancel)
        Me.Controls.Add(Me.bnok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmToolEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modify a Tool Entry"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents bnok As System.Windows.Forms.Button
    Friend WithEvents bncancel As System.Windows.Forms.Button
    Friend WithEvents bnbrowse As System.Windows.Forms.Button
    Friend WithEvents tbname As System.Windows.Forms.TextBox
    Friend WithEvents tbcmd As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
