' Drives a modal dialog for entering, activating and removing a license code typed into four text
' boxes. The load handler asks LicModule for the current status and sets up the controls to match.
' The add button first checks an optional upgrade code, then calls licenseactivated, which prefers
' a pending license file in the default directory over LicModule's activation calls. The activated
' code is kept in GLobals.MyLicenseCode and split back into 5-character groups. The close button
' reports OK only when the license status differs from its value at load time.
Option Strict Off
Option Explicit On 

Imports System
Imports System.IO

Public Class frmLicense
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Counts rejected version 1 upgrade codes; it is only ever incremented, in bnAddLic_Click.
    ''' </summary>
    Private LicCounter As Integer = 0
    ''' <summary>
    ''' LicStatus tracks the current license state, and OldStatus keeps its value from load so
    ''' bnclose_Click can tell whether anything changed.
    ''' </summary>
    Private LicStatus, OldStatus As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns True when the four boxes hold a code that gets activated. All four must be non-empty
    ''' after trimming, or it returns False with no message.
    ''' </summary>
    Private Function licenseactivated(ByVal upgrading As Boolean) As Boolean
        Dim part1, part2, part3, part4 As String
        Dim success As Boolean
        Dim validity As Boolean
        part1 = Trim(l1.Text)
        part2 = Trim(l2.Text)
        part3 = Trim(l3.Text)
        part4 = Trim(l4.Text)
        If part1 Is Nothing Then part1 = String.Empty
        If part2 Is Nothing Then part2 = String.Empty
        If part3 Is Nothing Then part3 = String.Empty
        If part4 Is Nothing Then part4 = String.Empty
        If part1.Length = 0 Or part2.Length = 0 Or part3.Length = 0 Or part4.Length = 0 Then
            licenseactivated = False
            Exit Function
        End If
        Dim code As String = part1 + part2 + part3 + part4
        ' A pending license file takes precedence over the LicModule activation calls. Only its
        ' first line is checked with LicValid, and the file is deleted whichever way the check
        ' goes.
        If System.IO.File.Exists(GLobals.DefDir + "$LICENSE") = True Then
            Try
                Dim myline As String
                Dim fname As String
                fname = GLobals.DefDir + "$LICENSE"
                Dim mystream As New System.IO.StreamReader(fname)
                myline = mystream.ReadLine
                mystream.Close()
                myline = Trim(myline)
                validity = LicModule.LicValid(myline)
                If validity = True Then
                    'valid license, do activation stuff and remove it (Ensure it doesn't get validated again)
                    GLobals.MyLicenseCode = code
                    MsgBox("Thank you for purchasing LANBrowser.  We appreciate your business")
                    System.IO.File.Delete(fname)
                    licenseactivated = True
                    Exit Function
                Else
                    MsgBox("That license is invalid.  Please try again")
                    System.IO.File.Delete(fname)
                    licenseactivated = False
                    Exit Function
                End If
            Catch ex As Exception
            End Try
        Else
            ' The upgrading flag picks the activation routine: ActiveAteLic for a new license,
            ' upActivAteLic when a version 1 code was accepted first.
            If upgrading = False Then
                success = LicModule.ActiveAteLic(code)
            Else
                success = LicModule.upActivAteLic(code)
            End If
        End If
        If success = False Then
            MsgBox("That license is invalid.  Please try again")
            licenseactivated = False
            Exit Function
        Else
            GLobals.MyLicenseCode = code
            MsgBox("Thank you for purchasing LANBrowser.  We appreciate your business")
            licenseactivated = True
            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Upgrade mode is chosen by whether the upgrade box is visible, which lbupgrade_CheckedChanged
    ''' controls.
    ''' </summary>
    Private Sub bnAddLic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnAddLic.Click
        Dim b_upgrading As Boolean = False
        If tbupgrade.Visible = True Then
            b_upgrading = True
            Dim l1, l2, l3, l4 As String
            Dim LicCode As String
            LicCode = tbupgrade.Text
            ' Normalises the version 1 code before checking it. For example, "ab-12 cd" becomes
            ' "AB12CD", and the cleaned text is written back to the box.
            LicCode = LicCode.ToUpper
            LicCode = LicCode.Replace(" ", "")
            LicCode = LicCode.Replace("-", "")
            tbupgrade.Text = LicCode
            ' Both codes must pass before activation: Verify12 checks the version 1 code in
            ' tbupgrade, then Verifyupg checks the concatenated contents of the four boxes.
            If LicModule.Verify12(LicCode) = True Then
                l1 = Trim(Me.l1.Text)
                l2 = Trim(Me.l2.Text)
                l3 = Trim(Me.l3.Text)
                l4 = Trim(Me.l4.Text)
                If l1 Is Nothing Then l1 = String.Empty
                If l2 Is Nothing Then l2 = String.Empty
                If l3 Is Nothing Then l3 = String.Empty
                If l4 Is Nothing Then l4 = String.Empty
                If l1.Length = 0 Or l2.Length = 0 Or l3.Length = 0 Or l4.Length = 0 Then
                    MsgBox("Invalid version 2 license entered.")
                    Exit Sub
                Else
                    'Verify12(code) verifies v1 upgrade code of tbupgrade.  Verifyupg(code) verifies a v2 license
                    Dim nltl As String = l1 + l2 + l3 + l4
                    If LicModule.Verifyupg(nltl) = False Then
                        'invalid license entered, do nothing
                        MsgBox("Your upgrade license my be invalid.  Please try again")
                        Exit Sub
                    End If
                End If
            Else
                MsgBox("Your license is invalid.  Do not include any spaces or dashes(-) in the version 1 license")
                LicCounter = LicCounter + 1
                Exit Sub
            End If

        End If
        ' On success the stored code is shown again in 5-character groups, using Mid's 1-based
        ' positions. For a 20-character code, characters 1-5, 6-10, 11-15 and 16-20 go to l1
        ' through l4. A shorter code leaves the later boxes short or empty.
        If licenseactivated(b_upgrading) = True Then
            LicStatus = True
            bnremove.Visible = True
            bnAddLic.Visible = False
            lblicensestatus.Text = "Licensed"
            Me.l1.Text = Mid(GLobals.MyLicenseCode, 1, 5)
            Me.l2.Text = Mid(GLobals.MyLicenseCode, 6, 5)
            Me.l3.Text = Mid(GLobals.MyLicenseCode, 11, 5)
            Me.l4.Text = Mid(GLobals.MyLicenseCode, 16, 5)

        Else
            ' Leaves the buttons and labels unchanged, so the user can correct the code and try
            ' again.
            LicStatus = False
            Exit Sub
        End If
    End Sub

    Private Sub frmLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbupgrade.Checked = False
        lbupgrade.Visible = False
        tbupgrade.Visible = False
        LicStatus = LicModule.GetLicStatus
        ' Snapshot compared against LicStatus when the dialog closes.
        OldStatus = LicStatus
        If LicStatus = False Then
            Dim days_left As String
            ' Str puts a leading space before a non-negative number. If TimeLeft returns 12, the
            ' label reads "Not Licensed ( 18 days remaining)". The branch depends on TimeLeft
            ' being above zero, not on the computed remainder.
            days_left = Str(30 - LicModule.TimeLeft)
            If LicModule.TimeLeft > 0 Then
                lblicensestatus.Text = "Not Licensed (" + days_left + " days remaining)"
            Else
                lblicensestatus.Text = "Expired"
            End If

            bnremove.Visible = False
            bnAddLic.Visible = True
            Me.l1.Enabled = True
            Me.l2.Enabled = True
            Me.l3.Enabled = True
            Me.l4.Enabled = True
            Label3.Visible = True
            Label3.Text = "Please enter your license code"
            Label2.Visible = True
            Label5.Visible = True
            'Display upgrade stuff
            If System.IO.File.Exists(GLobals.DefDir + "upgrade.dat") = True Then
                lbupgrade.Visible = True
            End If
            Pastelic.Enabled = True
        Else
            'licensed - display appropriate stuff
            GLobals.MyLicenseCode = LicModule.GetLicensecode()
            lbupgrade.Visible = False
            tbupgrade.Visible = False
            bnremove.Visible = True
            bnAddLic.Visible = False
            lblicensestatus.Text = "Licensed"
            Me.l1.Text = Mid(GLobals.MyLicenseCode, 1, 5)
            Me.l2.Text = Mid(GLobals.MyLicenseCode, 6, 5)
            Me.l3.Text = Mid(GLobals.MyLicenseCode, 11, 5)
            Me.l4.Text = Mid(GLobals.MyLicenseCode, 16, 5)
            Label3.Text = "Your license code"
            Label3.Visible = True
            Label5.Visible = False
            Me.l1.Enabled = False
            Me.l2.Enabled = False
            Me.l3.Enabled = False
            Me.l4.Enabled = False
            Label2.Visible = False
            Pastelic.Enabled = False
        End If
    End Sub

    Private Sub bnclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnclose.Click
        ' Setting DialogResult closes a form shown with ShowDialog. OK tells the caller the
        ' license status changed during this session, even if it changed back and forth to a
        ' different final state.
        If LicStatus <> OldStatus Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    
    ''' <summary>
    ''' Clears the code everywhere and tells LicModule to remove the license. It reverts only the
    ''' status label, the buttons and the box enabling; the other labels and the paste button keep
    ''' their licensed state until the form is reloaded.
    ''' </summary>
    Private Sub bnremove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnremove.Click
        Me.l1.Text = String.Empty
        Me.l2.Text = String.Empty
        Me.l3.Text = String.Empty
        Me.l4.Text = String.Empty
        GLobals.MyLicenseCode = String.Empty
        LicStatus = False
        LicModule.RemoveLicense()
        lblicensestatus.Text = "Not Licensed"
        bnremove.Visible = False
        bnAddLic.Visible = True
        Me.l1.Enabled = True
        Me.l2.Enabled = True
        Me.l3.Enabled = True
        Me.l4.Enabled = True
    End Sub

    Private Sub frmLicense_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Dim target As String = CStr(e.Link.LinkData)
       
        ' Opens a fixed web page through the shell's default handler.
        System.Diagnostics.Process.Start("http://www.vendor.example/eula.html")

    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on cancel, so a cancelled or blank paste exits without
    ''' touching the boxes.
    ''' </summary>
    Private Sub Pastelic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pastelic.Click
        Dim Str As String = InputBox("Paste license code", "Paste code")
        Dim i As Integer
        Try
            If Str Is Nothing Then Exit Sub
            Str = Trim(Str)
            If Str.Length = 0 Then Exit Sub
            If InStr(Str, "-") > 0 Then

                Dim Array() As String
                ' A dashed code must split into exactly four pieces, each copied to its box as-is.
                ' "AAAAA-BBBBB-CCCCC-DDDDD" fills l1 to l4 in order, while a code with three
                ' dashes is rejected.
                Array = Str.Split("-")
                If Array.Length <> 4 Then
                    MsgBox("There's an error with the license code.  Please try again")
                    Exit Sub
                End If
                For i = 0 To Str.Length - 1
                    l1.Text = Array(0)
                    l2.Text = Array(1)
                    l3.Text = Array(2)
                    l4.Text = Array(3)
                Next
            Else
                ' Without dashes, the text is cut into 5-character groups. "AAAAABBBBBCCCCCDDDDD"
                ' fills the four boxes, characters past the 20th are dropped, and a shorter code
                ' leaves the later boxes short or empty.
                l1.Text = Mid(Str, 1, 5)
                l2.Text = Mid(Str, 6, 5)
                l3.Text = Mid(Str, 11, 5)
                l4.Text = Mid(Str, 16, 5)
            End If
        Catch ex As Exception
            MsgBox("There's an error with the license code.  Please try again")
        End Try
    End Sub

    Private Sub lbupgrade_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbupgrade.CheckedChanged
        ' The visibility of tbupgrade is what bnAddLic_Click reads to decide whether to run the
        ' upgrade path.
        If lbupgrade.Checked = True Then
            tbupgrade.Visible = True
        Else
            tbupgrade.Visible = False
        End If
    End Sub

    Private Sub tbupgrade_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbupgrade.TextChanged

    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim target As String = CStr(e.Link.LinkData)

        ' Opens a fixed purchase page through the shell's default handler.
        System.Diagnostics.Process.Start("http://www.vendor.example/purchase.html")
    End Sub
End Class
