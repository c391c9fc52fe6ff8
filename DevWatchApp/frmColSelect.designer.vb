<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmColSelect
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents help_columns As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CLB = New System.Windows.Forms.CheckedListBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.help_columns = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CLB
        '
        Me.CLB.Location = New System.Drawing.Point(40, 24)
        Me.CLB.Name = "CLB"
        Me.CLB.Size = New System.Drawing.Size(248, 274)
        Me.CLB.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(336, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "&Ok"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(336, 80)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "&Cancel"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(336, 112)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Check All"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(336, 144)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "Clear All"
        '
        'help_columns
        '
        Me.help_columns.Location = New System.Drawing.Point(336, 176)
        Me.help_columns.Name = "help_columns"
        Me.help_columns.Size = New System.Drawing.Size(72, 24)
        Me.help_columns.TabIndex = 5
        Me.help_columns.Text = "&Help"
        '
        'frmColSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(456, 358)
        Me.ControlBox = False
        Me.Controls.Add(Me.help_columns)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CLB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmColSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Column"
        Me.ResumeLayout(False)

    End Sub

End Class
