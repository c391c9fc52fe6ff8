<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmComply2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents bnok As System.Windows.Forms.Button
    Friend WithEvents bncancel As System.Windows.Forms.Button
    Friend WithEvents bnremove As System.Windows.Forms.Button
    Friend WithEvents bnadd As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmComply2))
        Me.bnok = New System.Windows.Forms.Button
        Me.bncancel = New System.Windows.Forms.Button
        Me.bnremove = New System.Windows.Forms.Button
        Me.bnadd = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.d1 = New System.Windows.Forms.Label
        Me.d2 = New System.Windows.Forms.Label
        Me.d4 = New System.Windows.Forms.TextBox
        Me.d3 = New System.Windows.Forms.ComboBox
        Me.sv1 = New System.Windows.Forms.Label
        Me.bnsource = New System.Windows.Forms.Button
        Me.sv2 = New System.Windows.Forms.TextBox
        Me.wmibutton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'bnok
        '
        Me.bnok.Location = New System.Drawing.Point(104, 272)
        Me.bnok.Name = "bnok"
        Me.bnok.Size = New System.Drawing.Size(88, 24)
        Me.bnok.TabIndex = 23
        Me.bnok.Text = "&Ok"
        '
        'bncancel
        '
        Me.bncancel.Location = New System.Drawing.Point(272, 272)
        Me.bncancel.Name = "bncancel"
        Me.bncancel.Size = New System.Drawing.Size(88, 24)
        Me.bncancel.TabIndex = 22
        Me.bncancel.Text = "&Cancel"
        '
        'bnremove
        '
        Me.bnremove.Location = New System.Drawing.Point(336, 96)
        Me.bnremove.Name = "bnremove"
        Me.bnremove.Size = New System.Drawing.Size(88, 24)
        Me.bnremove.TabIndex = 21
        Me.bnremove.Text = "&Remove"
        '
        'bnadd
        '
        Me.bnadd.Enabled = False
        Me.bnadd.Location = New System.Drawing.Point(336, 48)
        Me.bnadd.Name = "bnadd"
        Me.bnadd.Size = New System.Drawing.Size(88, 24)
        Me.bnadd.TabIndex = 20
        Me.bnadd.Text = "&Add"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(40, 48)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(272, 20)
        Me.TextBox1.TabIndex = 19
        Me.TextBox1.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(40, 88)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(272, 134)
        Me.ListBox1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 16)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Enter text below"
        '
        'd1
        '
        Me.d1.Location = New System.Drawing.Point(64, 56)
        Me.d1.Name = "d1"
        Me.d1.Size = New System.Drawing.Size(88, 16)
        Me.d1.TabIndex = 25
        Me.d1.Text = "Drive Letter"
        Me.d1.Visible = False
        '
        'd2
        '
        Me.d2.Location = New System.Drawing.Point(208, 56)
        Me.d2.Name = "d2"
        Me.d2.Size = New System.Drawing.Size(136, 16)
        Me.d2.TabIndex = 26
        Me.d2.Text = "Minimum Size (MB or GB)"
        Me.d2.Visible = False
        '
        'd4
        '
        Me.d4.Location = New System.Drawing.Point(208, 72)
        Me.d4.Name = "d4"
        Me.d4.Size = New System.Drawing.Size(104, 20)
        Me.d4.TabIndex = 28
        Me.d4.Text = ""
        Me.d4.Visible = False
        '
        'd3
        '
        Me.d3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.d3.Items.AddRange(New Object() {"0", "1", "2", "3", "4"})
        Me.d3.Location = New System.Drawing.Point(64, 72)
        Me.d3.Name = "d3"
        Me.d3.Size = New System.Drawing.Size(56, 21)
        Me.d3.TabIndex = 29
        Me.d3.Visible = False
        '
        'sv1
        '
        Me.sv1.Location = New System.Drawing.Point(32, 56)
        Me.sv1.Name = "sv1"
        Me.sv1.Size = New System.Drawing.Size(208, 16)
        Me.sv1.TabIndex = 31
        Me.sv1.Text = "Service that must be installed"
        Me.sv1.Visible = False
        '
        'bnsource
        '
        Me.bnsource.Location = New System.Drawing.Point(336, 144)
        Me.bnsource.Name = "bnsource"
        Me.bnsource.Size = New System.Drawing.Size(88, 48)
        Me.bnsource.TabIndex = 32
        Me.bnsource.Text = "&Select from Source Device"
        '
        'sv2
        '
        Me.sv2.Location = New System.Drawing.Point(40, 72)
        Me.sv2.Name = "sv2"
        Me.sv2.Size = New System.Drawing.Size(280, 20)
        Me.sv2.TabIndex = 33
        Me.sv2.Text = ""
        '
        'wmibutton
        '
        Me.wmibutton.Location = New System.Drawing.Point(336, 144)
        Me.wmibutton.Name = "wmibutton"
        Me.wmibutton.Size = New System.Drawing.Size(88, 48)
        Me.wmibutton.TabIndex = 34
        Me.wmibutton.Text = "Select Class and properties"
        Me.wmibutton.Visible = False
        '
        'frmComply2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(448, 317)
        Me.Controls.Add(Me.wmibutton)
        Me.Controls.Add(Me.sv2)
        Me.Controls.Add(Me.bnsource)
        Me.Controls.Add(Me.sv1)
        Me.Controls.Add(Me.d3)
        Me.Controls.Add(Me.d4)
        Me.Controls.Add(Me.d2)
        Me.Controls.Add(Me.d1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bnok)
        Me.Controls.Add(Me.bncancel)
        Me.Controls.Add(Me.bnremove)
        Me.Controls.Add(Me.bnadd)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmComply2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enter criterea"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents d1 As System.Windows.Forms.Label
    Friend WithEvents d2 As System.Windows.Forms.Label
    Friend WithEvents d4 As System.Windows.Forms.TextBox
    Friend WithEvents d3 As System.Windows.Forms.ComboBox
    Friend WithEvents sv1 As System.Windows.Forms.Label
    Friend WithEvents bnsource As System.Windows.Forms.Button
    Friend WithEvents sv2 As System.Windows.Forms.TextBox
    Friend WithEvents wmibutton As System.Windows.Forms.Button
End Class
