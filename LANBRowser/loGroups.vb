' Shows and edits the members of one group on a Windows machine through the ADSI WinNT provider.
' FormInit copies the shared LoGroupStruct, strips a leading "\\" from the device name, then calls
' EnumGroups to fill the list view from the group's Members. Adding runs the LoUserAddtoGrp
' dialog, which returns semicolon-separated names in the shared LoGroupsToAdd. Removing uses each
' selected item's Tag path. Each successful add or remove is written through ZAddtoChangelog, and
' the list is then rebuilt from the live group.
Option Strict Off
Option Explicit On 
Imports ActiveDs
Public Class loGroups
    Inherits System.Windows.Forms.Form
    Dim logst As loGrouptoModify
    Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        FormInit()
    End Sub
    Private Sub FormInit()
        logst = LoGroupStruct
        If InStr(logst.grDevice, "\\") = 1 Then
            logst.grDevice = Mid(logst.grDevice, 3, logst.grDevice.Length)
        End If
        EnumGroups()
    End Sub
    Private Sub EnumGroups()
        ListView1.Items.Clear()
        lbdevname.Text = logst.grDevice
        lbgroupname.Text = logst.GrName
        Dim grp As IADsGroup = _
                  GetObject("WinNT://" + logst.grDevice + "/" + logst.GrName)
        tbcomment.Text = grp.Description
        Dim mbr As IADs
        For Each mbr In grp.Members
            Try
                Dim Fullpath() As String = mbr.Parent.Split("/")
                Dim host As String = Fullpath(Fullpath.Length - 1)
                Dim ldrname As String
                If host.ToUpper <> logst.grDevice.ToUpper And Fullpath.Length > 1 Then
                    ldrname = host & "\" & mbr.Name
                Else
                    ldrname = mbr.Name
                End If
                Dim str As String() = New String() {ldrname}

                Dim lstItm As New System.Windows.Forms.ListViewItem(str)

                ' Image 0 is for groups, 1 for users and 2 for any other class.
                Select Case mbr.Class.ToUpper
                    Case "USER"
                        lstItm.ImageIndex = 1
                    Case "GROUP"
                        lstItm.ImageIndex = 0
                    Case Else
                        lstItm.ImageIndex = 2
                End Select
                ' The full ADsPath kept here is what Button2_Click passes to Remove, so the
                ' displayed text never needs to be parsed back.
                lstItm.Tag = mbr.ADsPath
                ListView1.Items.Add(lstItm)
            Catch e As Exception
                MsgBox("Error " & e.Message & " Group:" & mbr.Name)
            End Try
        Next
    End Sub

   
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer
        Dim itemExists As Boolean
        ' This is cleared first, so a cancelled dialog or one that sets nothing leaves no stale
        ' names from an earlier run.
        LoGroupsToAdd = ""
        Dim loa As New LoUserAddtoGrp
        If loa.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim arrgr() As String
            arrgr = LoGroupsToAdd.Split(";")
            For i = 0 To arrgr.Length - 1
                Dim arg As String = arrgr(i)
                If arg.Length > 0 Then
                    'check for dupe
                    itemExists = NotAdupe(arg)
                If itemExists = False Then
                    arg = arg.Replace("\", "/")
                    Try
                        Dim ldr As IADsGroup = GetObject("WinNT://" + logst.grDevice + "/" + logst.GrName)
                        If InStr(arg, "//") = 1 Then
                            ldr.Add("WinNT:" & arg)
                        ElseIf InStr(arg, "/") = 1 Then
                            ldr.Add("WinNT:/" & arg)
                        Else
                            ldr.Add("WinNT://" & arg)
                        End If

                        ' This item has no image or Tag. The EnumGroups call after the loop
                        ' replaces the whole list anyway.
                        Dim str() As String = New String() {arg}
                        Dim lstItm As System.Windows.Forms.ListViewItem
                        lstItm = New System.Windows.Forms.ListViewItem(str)
                        ListView1.Items.Add(lstItm)
                        ZAddtoChangelog("Group " & logst.grDevice & "/" & logst.GrName & " modified. Added " & arg)

                    Catch ee As Exception
                        MsgBox("Error adding " & arg & " to " & logst.GrName & " " & ee.Message)
                    End Try
                    End If
                End If
            Next
            
            EnumGroups()
        End If
    End Sub

    Private Function NotAdupe(ByVal Grname As String) As Boolean
        Dim i As Integer
        For i = 0 To ListView1.Items.Count - 1
            ' The comparison uses the displayed text, so it matches the "HOST\name" form produced
            ' by EnumGroups, case-insensitively.
            If ListView1.Items(i).Text.ToUpper = Grname.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Integer
        Try


            Dim grp As IADsGroup = GetObject("WinNT://" + logst.grDevice + "/" + logst.GrName)
            For Each i In ListView1.SelectedIndices
                Try
                    ' A member that fails to be removed only shows a message; the remaining
                    ' selections are still tried.
                    grp.Remove(ListView1.Items(i).Tag)
                    ZAddtoChangelog("Group " & logst.grDevice & "/" & logst.GrName & " modified. " & _
                    "removed " & ListView1.Items(i).Tag)
                Catch ee As Exception
                    MsgBox("Error removing " & ListView1.Items(i).Text)
                End Try
            Next
            EnumGroups()
        Catch e2 As Exception
            MsgBox("Error removing members from " & logst.GrName & " " & e2.Message)
        End Try

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        EnumGroups()
    End Sub

    Private Sub loGroups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
