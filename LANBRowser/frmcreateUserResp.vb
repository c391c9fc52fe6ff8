' Loads a tab-separated results file into a ListView, one row per line, with an icon chosen from
' the row's contents. The user can then pick a row and open an edit dialog for that account. A
' second-column value starting with \\ is handled as a local machine user, and any other value as
' a directory path. Group edits pass their target through shared global fields before showing the
' matching dialog.
Option Explicit On 

Imports System.IO
Public Class frmcreateUserResp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FrmInit()
    End Sub

    Private Sub frmCreGroupsResp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmCreGroupsResp_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps a 20-pixel width margin and 150-pixel height margin, skipping tiny sizes that
        ' would give negative values.
        If Me.Width > 20 Then Me.ListView1.Width = Me.Width - 20
        If Me.Height > 150 Then Me.ListView1.Height = Me.Height - 150
    End Sub

    Private Sub FrmInit()
        'open the results file and try to build
        'the listview from it.
        Dim resp As String
        Try
            ' Each line is split on tabs, and the fields become the item text and subitems in
            ' order.
            Dim objReader As New StreamReader(CreateUserFile)
            Dim i As Integer
            i = 0
            resp = objReader.ReadLine
            Do While Not resp Is Nothing
                Dim currres As String
                currres = resp
                Dim ar As String()
                'split the resp
                Try
                    ar = currres.Split(vbTab)
                    Dim lvItemRes As New ListViewItem(ar)
                    ' An ERROR anywhere in the first field gives icon 2. Otherwise a fourth field
                    ' starting with LOCAL gives icon 1, and anything else gives icon 0. A line
                    ' with fewer than four fields and no ERROR throws on ar(3); the inner Catch
                    ' reports it and the line is skipped.
                    If InStr(ar(0).ToUpper, "ERROR") > 0 Then
                        lvItemRes.ImageIndex = 2
                    ElseIf InStr(ar(3).ToUpper, "LOCAL") = 1 Then
                        lvItemRes.ImageIndex = 1
                    Else
                        lvItemRes.ImageIndex = 0
                    End If
                    ListView1.Items.Add(lvItemRes)
                Catch ex As Exception
                    MsgBox("error: " & ex.Message)
                End Try
                resp = objReader.ReadLine
            Loop
            objReader.Close()
        Catch e As Exception
            MsgBox(String.Format("The process failed: {0}", e.ToString()))
        End Try
    End Sub


    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged


    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Setting DialogResult on a modal form closes it with OK.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub ModifyDomGroup(ByVal Groupname As String, ByVal Path As String)
        'modify domain groups
        'groupname is the Group cn
        'Path=fullyqualified path dominname/ou..component, 
        Try
            ' The group name and path go into shared global state before the dialog is shown.
            GLobals.mDomainGroup.GroupName = Groupname
            GLobals.mDomainGroup.Domain = Path
            Dim DomGroup As New frmDMGroups()
            DomGroup.ShowDialog()
        Catch ex As Exception
            MsgBox("Error " & ex.Message)
        End Try

    End Sub
    Private Sub ModifylocalGroups(ByVal Groupname As String, ByVal Dev As String)
        Try
            'try to modify local groups
            LoGroupStruct.GrName = Groupname
            LoGroupStruct.grDevice = Dev
            Dim formLocalgrp As New loGroups()
            formLocalgrp.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("Error opening local Group " & ex.Message)
        End Try
    End Sub


    Private Sub modifylocalGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ModifyUserAcct()

        Dim selectedRows As Integer
        With ListView1
            selectedRows = .SelectedIndices.Count
            'Make sure you have a selected row.
            If selectedRows = 0 Then
                Exit Sub
            End If
            Dim UToMod As String
            ' The second column holds the account's location, so rows without it are ignored.
            If .SelectedItems(0).SubItems.Count < 2 Then
                Exit Sub
            End If
            UToMod = .SelectedItems(0).SubItems(1).Text
            ' Mid from position 3 drops the leading \\, so "\\PC1" with user "jsmith" becomes
            ' "PC1/jsmith".
            If InStr(UToMod, "\\") = 1 Then
                GLobals.LoUserToModify = Mid(UToMod, 3, UToMod.Length) & "/" & .SelectedItems(0).Text
                LoUsermain(GLobals.LoUserToModify)
                GLobals.LoUserToModify = ""
            Else
                GLobals.DMUserToModify = .SelectedItems(0).SubItems(1).Text
                Dim index As Integer
                index = InStr(GLobals.DMUserToModify, "://")
                If index > 0 Then
                    GLobals.DMUserToModify = Mid(GLobals.DMUserToModify, index + 3, GLobals.DMUserToModify.Length)
                Else
                    GLobals.DMUserToModify = "CN=" & .SelectedItems(0).Text & "," & GLobals.DMUserToModify
                End If
                DomUsermain(GLobals.DMUserToModify)
                GLobals.MDomainUsertoModify = ""
            End If
        End With

    End Sub

    ''' <summary>
    ''' Both menu entries run the same edit routine.
    ''' </summary>
    Private Sub ModifyUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyUser.Click
        Me.ModifyUserAcct()
    End Sub

    Private Sub modUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles modUser.Click
        Me.ModifyUserAcct()
    End Sub

End Class
