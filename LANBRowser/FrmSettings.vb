' Backs a settings dialog that shows shared application settings, tracks edits, and writes them
' back through SaveSettings and the registry helpers. The constructor fills the auto-load fields
' from the registry, and the Load handler fills the other controls from the shared values. Control
' handlers set changesmade, and for some options they also update the shared values straight away.
' OK saves only when changesmade is set, while Apply always saves and also writes the permission
' string and the auto-load registry values.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Public Class FrmSettings

    ''' <summary>
    ''' Log paths shown when the form loaded, and updated after a successful switch; SaveSettings
    ''' compares against these to decide whether a new log must be created.
    ''' </summary>
    Private OldSys As String
    Private OldCh As String

    ''' <summary>
    ''' Runs from the constructor, after InitializeComponent, because it needs the controls to
    ''' exist. Setting TextBox1.Text and CheckBox1.Checked here can raise their change handlers,
    ''' which set AutoLoad and changesmade. Field initializers run right after MyBase.New, so those
    ''' updates are kept.
    ''' </summary>
    Private Sub LoadMyStuff()
        lbHomeDir.Text = DefDir
        AutoLoadFile = ReadRegValue(AppRegParmPath, "AutoLoadFileName")
        AutoLoad = CInt(ReadRegValue(AppRegParmPath, "AutoLoad"))
        If AutoLoad = 0 Then
            CheckBox1.Checked = False
            TextBox1.Text = AutoLoadFile
        Else
            CheckBox1.Checked = True
            If AutoLoadFile <> "" Then
                TextBox1.Text = AutoLoadFile
            End If
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        LoadMyStuff()
        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Saves only when an edit has been flagged. The auto-load registry values are not written
    ''' here; only Apply writes them.
    ''' </summary>
    Private Sub bnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOk.Click
        If changesmade Then
            SaveSettings()
        End If
        Me.Dispose()

    End Sub
    Private Sub bnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnClose.Click
        Me.Dispose()
    End Sub


    ''' <summary>
    ''' Each missing-path check leaves through Exit Sub, so the verify method, detection order,
    ''' update method and registry save are all skipped and Apply stays enabled. An exception caught
    ''' by the outer handler only shows a message, and the steps after End Try still run.
    ''' </summary>
    Private Sub SaveSettings()
        Dim logfile As String
        Dim changefile As String
        Dim NewUpdate As Integer

        Try
            logfile = tbsyslog.Text
            changefile = tbchlog.Text
            If logfile Is Nothing Then
                MsgBox("You must specify a system logfile!")
                Exit Sub
            Else
                If logfile.Length = 0 Then
                    MsgBox("You must specify a system logfile!")
                    Exit Sub
                End If
            End If
            If changefile Is Nothing Then
                MsgBox("You must specify a change logfile!")
                Exit Sub
            Else
                If changefile.Length = 0 Then
                    MsgBox("You must specify a change logfile!")
                    Exit Sub
                End If
            End If

            ' The comparison ignores case, so "C:\Log.txt" and "c:\log.txt" count as the same path
            ' and nothing is created. A different system log path always goes through
            ' CreateNewLog, and the shared value changes only if that succeeds.
            If logfile.ToUpper <> OldSys.ToUpper Then
                Dim chng As Boolean
                chng = True
                Try
                    If CreateNewLog(logfile) Then
                    Else
                        MsgBox("Unable to create new log file " & logfile)
                        chng = False
                    End If
                Catch excep As Exception
                    MsgBox("Error creating new logfile " & excep.Message)
                    chng = False
                End Try
                If chng Then
                    SystemLog = logfile
                    OldSys = SystemLog
                End If
            End If
            If changefile.ToUpper <> OldCh.ToUpper Then
                Dim chng As Boolean
                chng = True
                Try
                    ' The change log is created only when the file does not exist yet, so an
                    ' existing file is adopted as it is.
                    If Not System.IO.File.Exists(changefile) Then
                        If CreateNewLog(changefile) Then
                        Else
                            MsgBox("Unable to create log file " & changefile)
                            chng = False
                        End If
                    End If
                Catch excep As Exception
                    MsgBox("Error creating new change log file" & excep.Message)
                    chng = False
                End Try
                If chng Then
                    Changelog = changefile
                    OldCh = Changelog
                End If
            End If
            If cbselmethod.SelectedIndex <> VerifyMethod Then
                VerifyMethod = cbselmethod.SelectedIndex
            End If

        Catch excep As Exception
            MsgBox("Error saving logfile parameters. " & excep.Message)
        End Try

        If rUseWmi.Checked Then
            DevDetermineOrder = 1
        Else
            DevDetermineOrder = 2
        End If
        ' NewUpdate starts at 0, so if no update radio button is checked the result is the same as
        ' picking the first one.
        If rbcheckup0.Checked Then
            NewUpdate = 0
        End If
        If rbcheckup1.Checked Then
            NewUpdate = 1
        End If
        If rbcheckup2.Checked Then
            NewUpdate = 2
        End If
        If NewUpdate <> UpdateMethod Then
            UpdateMethod = NewUpdate
        End If
        ' Runs only when no validation check exited early, and then clears the pending-change
        ' state.
        SaveRegistrySettings()
        bnApply.Enabled = False
        changesmade = False
    End Sub
    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage2.Click
        Dim Reat As Double

        ' Repeats the radio selection from the Load handler whenever the tab is clicked. A value
        ' other than 1 or 2 leaves both buttons as they are.
        Reat = Val(DevDetermineOrder)
        Select Case Reat
            Case 1
                rUseWmi.Checked = True
            Case 2
                rUseBrowse.Checked = True
        End Select

    End Sub

    Private Sub rUseBrowse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rUseBrowse.CheckedChanged
        changesmade = True
        bnApply.Enabled = True
    End Sub

    Private Sub rUseWmi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rUseWmi.CheckedChanged
        changesmade = True
        bnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds one character per function item in list order. For example, with only the first and
    ''' third of seven items checked, the string is "1010000". When the list is disabled, which
    ''' happens when "all" is chosen in checklb, all seven positions are set to "1".
    ''' </summary>
    Private Sub bnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnApply.Click
        Dim i As Integer

        If cbfunctions.Enabled Then
            AllowPermString = String.Empty
            For i = 0 To cbfunctions.Items.Count - 1
                If cbfunctions.GetItemChecked(i) Then
                    AllowPermString = AllowPermString + "1"
                Else
                    AllowPermString = AllowPermString + "0"
                End If
            Next
        Else
            AllowPermString = "1111111"
        End If
        SaveSettings()

        ' AutoLoadChanged is set only by CheckBox1, so changing just the file name does not write
        ' either registry value.
        If AutoLoadChanged Then
            SetRegValue(AppRegParmPath, "AutoLoad", CStr(AutoLoad))
            SetRegValue(AppRegParmPath, "AutoLoadFileName", TextBox1.Text)
        End If
    End Sub

    Private Sub FrmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ReRef As Double

        cbfunctions.Items.Clear()
        cbfunctions.Items.Add("Create users")
        cbfunctions.Items.Add("Create groups")
        cbfunctions.Items.Add("Delete users")
        cbfunctions.Items.Add("Delete groups")
        cbfunctions.Items.Add("Modify groups")
        cbfunctions.Items.Add("Modify users")
        cbfunctions.Items.Add("Reset passwords")

        cbselmethod.Items.Clear()
        cbselmethod.Items.Add("Ping the Device")
        cbselmethod.Items.Add("Try to connect to the device")
        cbselmethod.Items.Add("Don't do anything to check availability")

        ' An index outside the three items makes Items.Item throw, and the catch falls back to the
        ' first method.
        Try
            cbselmethod.Text = CStr(cbselmethod.Items.Item(VerifyMethod))
        Catch E1 As Exception
            cbselmethod.Text = CStr(cbselmethod.Items.Item(0))
        End Try

        Try
            Dim i As Integer
            ' Mid is 1-based and the list is 0-based, hence i - 1. If the string has more
            ' characters than there are items, SetItemChecked throws. The empty catch then ends
            ' the loop, and items set before that keep their state.
            For i = 1 To AllowPermString.Length
                If Mid(AllowPermString, i, 1) = "1" Then
                    cbfunctions.SetItemChecked(i - 1, True)
                Else
                    cbfunctions.SetItemChecked(i - 1, False)
                End If
            Next
        Catch Excep As Exception
        End Try

        ReRef = Val(DevDetermineOrder)
        Select Case ReRef
            Case 1
                rUseWmi.Checked = True
            Case 2
                rUseBrowse.Checked = True
        End Select
        If ReadRegValue(AppRegParmPath, "AutoLoad") = "1" Then
            CheckBox1.Checked = True
            TextBox1.Text = ReadRegValue(AppRegParmPath, "AutoLoadFileName")
        Else
            CheckBox1.Checked = False
        End If
        If VerifyAfterLoad Then
            cbverify.Checked = True
        Else
            cbverify.Checked = False
        End If
        If ShowTaskListDLG Then
            CheckBox2.Checked = True
        Else
            CheckBox2.Checked = False
        End If
        ' Captured after filling the text boxes so SaveSettings can detect path changes made in
        ' this session.
        tbsyslog.Text = Systemlog
        tbchlog.Text = Changelog
        OldSys = tbsyslog.Text
        OldCh = tbchlog.Text

        Try
            ' A value other than 0, 1 or 2 leaves all three update buttons unchecked.
            Select Case UpdateMethod
                Case 0
                    rbcheckup0.Checked = True
                Case 1
                    rbcheckup1.Checked = True
                Case 2
                    rbcheckup2.Checked = True
            End Select
        Catch E1 As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only warns; the empty name is still saved if the user applies.
    ''' </summary>
    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click
        Dim L As Integer
        If AutoLoadChanged Then
            If AutoLoad = 1 Then
                L = Len(TextBox1.Text)
                If L = 0 Then
                    MsgBox("You must Enter a FileName to AutoLoad")
                End If
            End If
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        AutoLoadChanged = True
        If CheckBox1.Checked = False Then
            AutoLoad = 0
        Else
            AutoLoad = 1
        End If
    End Sub

    ''' <summary>
    ''' The dialog result is not checked. A cancelled dialog returns an empty FileName, so the
    ''' current text stays.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fdlg As OpenFileDialog
        Dim filen As String
        Dim OldText As String

        OldText = TextBox1.Text
        fdlg = New OpenFileDialog
        fdlg.ShowDialog()
        filen = fdlg.FileName
        If filen <> "" Then
            TextBox1.Text = filen
            If TextBox1.Text <> OldText Then
                changesmade = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any non-empty text sets AutoLoad to 1, whatever CheckBox1 shows, and Apply later writes that
    ''' value.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If Len(TextBox1.Text) > 0 Then
            AutoLoad = 1
        Else
            AutoLoad = 0
        End If
        changesmade = True
    End Sub

    ''' <summary>
    ''' Updates the shared value at once, so it takes effect even if the dialog is closed without
    ''' saving.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            ShowTaskListDLG = True
        Else
            ShowTaskListDLG = False
        End If
        changesmade = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Help.ShowHelp(Me, Helpfile, "settings.htm")
    End Sub
    ''' <summary>
    ''' Checking "all" disables per-function selection, so Apply writes the all-allowed string
    ''' instead of reading the list.
    ''' </summary>
    Private Sub checklb()
        If rball.Checked Then
            cbfunctions.Enabled = False
            changesmade = True
        Else
            cbfunctions.Enabled = True
            changesmade = True
        End If

    End Sub

    Private Sub rball_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rball.CheckedChanged
        checklb()
    End Sub

    Private Sub rbonly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbonly.CheckedChanged
        checklb()
    End Sub

    Private Sub cbfunctions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbfunctions.SelectedIndexChanged
        changesmade = True
    End Sub

    ''' <summary>
    ''' Compares case-insensitively, and a missing stored password counts as empty. On a match it
    ''' enables the permission controls and selects "only" if any function is already checked,
    ''' otherwise "all". Setting that radio button runs checklb, which sets the list's enabled
    ''' state.
    ''' </summary>
    Private Sub bnchange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnchange.Click
        Dim Chk As String
        Dim AccPwd As String

        Chk = apwd.Text
        AccPwd = AllowPermPWD
        Try
            If AccPwd Is Nothing Then
                AccPwd = ""
            End If
            If Chk.ToUpper = AccPwd.ToUpper Then
                bnchgpass.Enabled = True
                rball.Enabled = True
                rbonly.Enabled = True
                If cbfunctions.CheckedIndices.Count > 0 Then
                    rbonly.Checked = True
                Else
                    rball.Checked = True
                End If
            Else
                bnchgpass.Enabled = False
                rball.Enabled = False
                rbonly.Enabled = False
                MsgBox("Invalid password")
            End If
        Catch Except As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The new password comes back through LANBmain.NewPassword. It is cleared before the dialog
    ''' opens and again after saving, so an earlier value cannot be taken as this dialog's result.
    ''' </summary>
    Private Sub bnchgpass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnchgpass.Click
        Dim p As pwdform
        Dim NewP As String
        Dim Res As DialogResult

        LANBmain.NewPassword = String.Empty
        p = New pwdform
        Res = p.ShowDialog(Me)
        If Res = DialogResult.OK Then
            NewP = LANBmain.NewPassword
            AllowPermPWD = NewP
            SaveRegistrySettings()
            LANBmain.NewPassword = String.Empty
        End If
    End Sub

    Private Sub tbsyslog_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbsyslog.TextChanged
        changesmade = True
    End Sub

    Private Sub tbchlog_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbchlog.TextChanged
        changesmade = True
    End Sub

    ''' <summary>
    ''' Like CheckBox2, this updates the shared value immediately rather than waiting for a save.
    ''' </summary>
    Private Sub cbverify_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbverify.CheckedChanged
        If cbverify.Checked Then
            VerifyAfterLoad = True
        Else
            VerifyAfterLoad = False
        End If
        changesmade = True
    End Sub
    Private Sub cbselmethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbselmethod.SelectedIndexChanged
        changesmade = True
    End Sub

    ''' <summary>
    ''' Set by almost every edit handler and cleared only at the end of a SaveSettings run that
    ''' passes validation. It decides whether OK saves.
    ''' </summary>
    Private changesmade As Boolean = False
    ''' <summary>
    ''' Set only by CheckBox1 and never reset in this form, so once the box changes, every later
    ''' Apply writes both auto-load registry values.
    ''' </summary>
    Private AutoLoadChanged As Boolean = False
    Private AutoLoadFile As String
    ''' <summary>
    ''' 0 or 1, set by CheckBox1 and TextBox1, and written to the registry as text by Apply.
    ''' </summary>
    Private AutoLoad As Integer


    ''' <summary>
    ''' The three update buttons only flag a change; SaveSettings reads which one is checked.
    ''' </summary>
    Private Sub rbcheckup0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcheckup0.CheckedChanged
        changesmade = True
    End Sub

    Private Sub rbcheckup1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcheckup1.CheckedChanged
        changesmade = True
    End Sub

    Private Sub rbcheckup2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcheckup2.CheckedChanged
        changesmade = True
    End Sub

End Class
