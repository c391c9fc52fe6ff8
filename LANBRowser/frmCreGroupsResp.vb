' Fills a list from the tab-separated text file named by LANBRowser.GLobals.CreateGroupFile and
' lets the user open an editor for the selected group. Each line becomes one row, with an icon
' chosen from its first and fourth fields. When a row is chosen, its fourth column decides whether
' the local or the domain group dialog opens. The group name and the second column are copied into
' shared global fields before that dialog is shown.
Imports System.IO
Public Class frmCreGroupsResp
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' FrmInit runs right after InitializeComponent, so the ListView already exists and the rows
    ''' are loaded before the form is shown.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FrmInit()

    End Sub

#End Region

    Private Sub frmCreGroupsResp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub frmCreGroupsResp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps the list 20 pixels narrower and 150 pixels shorter than the form. For example, a
        ' height of 400 gives a list height of 250. The guards stop the sizes from going negative.
        If Me.Width > 20 Then Me.ListView1.Width = Me.Width - 20
        If Me.Height > 150 Then Me.ListView1.Height = Me.Height - 150
    End Sub

    Private Sub FrmInit()

        Try
            Dim mStreamReader As StreamReader
            mStreamReader = New StreamReader(LANBRowser.GLobals.CreateGroupFile)
            Dim Counter As Integer = 0
            Dim mstring As String
            mstring = mStreamReader.ReadLine()

            ' ReadLine returns Nothing at end of file, so an empty file leaves the list empty.
            Do Until mstring Is Nothing
                Dim tmpstring As String
                tmpstring = mstring
                Try
                    Dim lines() As String
                    ' Each tab-separated field becomes one column; the first is the item text.
                    lines = tmpstring.Split(vbTab)
                    Dim litem As New ListViewItem(lines)
                    ' ERROR anywhere in the first field wins over LOCAL. A line with fewer than
                    ' four fields and no ERROR fails at lines(3), is reported, and is not added.
                    If InStr(lines(0).ToUpper, "ERROR") > 0 Then
                        litem.ImageIndex = 2
                    ElseIf InStr(lines(3).ToUpper, "LOCAL") = 1 Then
                        litem.ImageIndex = 1
                    Else
                        litem.ImageIndex = 0
                    End If
                    Me.ListView1.Items.Add(litem)
                Catch exp As Exception
                    MsgBox("error: " & exp.Message)
                End Try

                mstring = mStreamReader.ReadLine()
            Loop
            mStreamReader.Close()
        Catch Exc As Exception
            ' Let the user know what went wrong.
            MsgBox(String.Format("The process failed: {0}", Exc.ToString))
        End Try
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ModifyGroup()

        Dim Groupname, Path As String
        Dim sel As Integer = Me.ListView1.SelectedItems.Count
        If sel = 0 Then Exit Sub
        ' Column 3 decides local versus domain, so shorter rows are ignored.
        If Me.ListView1.SelectedItems(0).SubItems.Count < 4 Then Exit Sub
        Groupname = Me.ListView1.SelectedItems(0).Text
        Path = Me.ListView1.SelectedItems(0).SubItems(1).Text
        Dim Devolver As String = Me.ListView1.SelectedItems(0).SubItems(3).Text

        ' This is the same LOCAL-prefix test used for icon 1.
        If InStr(Devolver.ToUpper, "LOCAL") = 1 Then
            ModifylocalGroups(Groupname, Path)
        Else
            ModifyDomGroup(Groupname, Path)
        End If
    End Sub

    Private Sub modifyglobalgroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles modifyglobalgroup.Click
        ModifyGroup()
    End Sub

    Private Sub ModifyDomGroup(ByVal Groupname As String, ByVal Path As String)
        Try
            ' The target is passed through shared globals, set before the dialog is created.
            LANBRowser.GLobals.mDomainGroup.GroupName = Groupname
            LANBRowser.GLobals.mDomainGroup.Domain = Path
            Dim obj As New frmDMGroups
            obj.ShowDialog()
        Catch err As Exception
            MsgBox("Error " & err.Message)
        End Try
    End Sub


    Private Sub ModifylocalGroups(ByVal Groupname As String, ByVal Dev As String)
        Try
            LANBRowser.GLobals.LoGroupStruct.GrName = Groupname
            LANBRowser.GLobals.LoGroupStruct.grDevice = Dev
            Dim obj As New loGroups
            obj.ShowDialog(Me)
        Catch err As Exception
            MsgBox("Error opening local Group " & err.Message)
        End Try
    End Sub

    Private Sub modifylocalGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub modifyIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles modifyIt.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ModifyGroup()
    End Sub
End Class
