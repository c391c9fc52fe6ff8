''' <summary>
''' The device picker of frmSelDevicesForCopy for several devices at once.
''' </summary>
Public Class frmseldevicesforCompare
    Inherits frmSelDevicesForCopy

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Raises AddDev for each device typed in (";"-separated) and each device picked from the list.
    ''' </summary>
    Protected Overrides Function PickDevices() As Integer
        Dim p As String
        Dim cnt As Integer = 0
        For Each p In TextBox1.Text.Split(";"c)
            p = DevName(p)
            If p.Length > 0 Then
                RaiseAddDev(p)
                cnt += 1
            End If
        Next
        Dim li As ListViewItem
        For Each li In ListView1.SelectedItems
            RaiseAddDev(li.Text)
            cnt += 1
        Next
        Return cnt
    End Function

End Class
