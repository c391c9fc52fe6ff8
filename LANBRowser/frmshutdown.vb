' Lets the user shut down or restart one remote machine over the network, with a timeout and a
' force-close choice. On load, the saved timeout and force-close setting are read from the
' registry into the form fields, with 30 seconds used when no timeout is stored. On close,
' whatever the fields hold is written back, so the last values used become the next defaults. Both
' action buttons build a "\\name" target and start a zShutdown, whose ShowData1 event then updates
' the caption and controls. DeVtoShutDOwn must be set before the form loads, since Load copies it
' into the label.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmshutdown
	Inherits System.Windows.Forms.Form
    Dim Forcesh As String
    Dim SHutdt As Integer
    Public DeVtoShutDOwn As String = String.Empty
    Private WithEvents z1 As zShutdown

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As frmshutdown
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Returns one shared instance, creating a new form whenever none exists or the previous one
    ''' was disposed, so a closed form is replaced rather than reused.
    ''' </summary>
    Public Shared Property DefInstance() As frmshutdown
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmshutdown()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmshutdown)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' A status containing INITIATED or SUCCESSFUL, in any letter case, hides the action buttons
    ''' and inputs and leaves only the close button. Any other status text is shown as the window
    ''' caption.
    ''' </summary>
    Public Sub z1_ShowData1(ByVal Devicename As String, ByVal ShutdownStatus As String) Handles z1.ShowData1
        
        If InStr(ShutdownStatus.ToUpper, "INITIATED") > 0 Or InStr(ShutdownStatus.ToUpper, "SUCCESSFUL") > 0 Then

            Me.Text = "Shutdown/Restart In Progress"
            Command1.Visible = False
            Command2.Visible = False
            Command3.Visible = False
            Combo1.Visible = False
            Text1.Visible = False
            Command4.Visible = True
        Else
            Me.Text = ShutdownStatus
         End If

    End Sub
	Private Sub HideText()
        Label1.Visible = False
        Label3.Visible = False
        Combo1.Visible = False
        Text1.Visible = False
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Try
            ZAddtolog("Shutdown for device " & Me.DeVtoShutDOwn & " initiated.")
            Dim devtoShutDown As String
            ' Prefixes two backslashes, so "PC01" becomes "\\PC01"; unlike the restart path, the
            ' name is not trimmed here.
            devtoShutDown = "\\" & Me.DeVtoShutDOwn
            Dim forceclose As Boolean

            If UCase(Me.Combo1.Text) = "YES" Then
                forceclose = True
            Else
                forceclose = False
            End If

            z1 = New zShutdown
            ' Val reads the leading number of the timeout box, so "45s" gives 45 and non-numeric
            ' text gives 0. The fourth argument, False, selects shutdown rather than restart.
            z1.InitiateShutdown(devtoShutDown, Val(Me.Text1.Text), forceclose, False, -1)

        Catch ex As Exception
            MsgBox("Error shutting down device")
        End Try
    End Sub
   
    ''' <summary>
    ''' Fills SHutdt and Forcesh from the Shutdown registry key; the load code reads those fields,
    ''' not the return value.
    ''' </summary>
    Public Function GetShutdownparms() As Boolean
        Dim strfSht As String = GLobals.ReadRegValue(GLobals.AppRegServicePath & "\Shutdown", "Shutdowntime")
        Dim chrFsht As Object = GLobals.ReadRegValue(GLobals.AppRegServicePath & "\Shutdown", "ForceClose")
        If Len(strfSht) > 0 Then
            SHutdt = Val(strfSht)
        Else
            SHutdt = 30 'default
        End If
        If Len(chrFsht) > 0 Then
            ' The stored value is uppercased; unless it is already "YES" its last character is
            ' dropped, so "YESx" becomes "YES". After this only "YES" turns force close on at load.
            If UCase(chrFsht) = "YES" Then
                Forcesh = "YES"
            Else
                ' A stored "No" becomes "N", and a one-character value becomes empty, so both
                ' leave force close off.
                Forcesh = Mid(UCase(chrFsht), 1, Len(chrFsht) - 1) 'remove last character - for backwards compatibility
            End If
        End If
    End Function

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ZAddtolog("Reboot for device " & Me.DeVtoShutDOwn & " initiated.")
        Dim devtoShutDown As String
        devtoShutDown = "\\" & Trim(Me.DeVtoShutDOwn)
        Dim forceclose As Boolean

        If UCase(Me.Combo1.Text) = "YES" Then
            forceclose = True
        Else
            forceclose = False
        End If
        z1 = New zShutdown()
        ' Same call as the shutdown path, but with True as the fourth argument to request a
        ' restart.
        z1.InitiateShutdown(devtoShutDown, Val(Me.Text1.Text), forceclose, True, -1)
        ' Clearing the WithEvents field detaches the ShowData1 handler, so any status event raised
        ' after this line no longer reaches the form.
        z1 = Nothing
        z1 = Nothing
    End Sub
   
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub frmshutdown_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Label2.Text = DeVtoShutDOwn
        Me.Command1.Visible = True
        Me.Command2.Visible = True
        Me.Command3.Visible = True
        Me.Command4.Visible = False
        Combo1.Items.Add("Yes")
        Combo1.Items.Add("No")
         
        ' Must run before the lines below, which display the values it loaded.
        Dim z As Boolean = GetShutdownparms()
        Text1.Text = Trim(Str(SHutdt)) 'set timeout
        If UCase(Forcesh) = "YES" Then '' set force close apps
            Combo1.Text = "YES"

        Else
            Combo1.Text = "NO"
        End If


    End Sub

    Private Sub frmshutdown_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        ' Saves the raw field text, such as "Yes" or "No" as picked from the list.
        ' GetShutdownparms normalises that text on the next load.
        Dim ch As Object = GLobals.SetRegValue(GLobals.AppRegServicePath & "\Shutdown", "Shutdowntime", Trim(Me.Text1.Text))
        ch = GLobals.SetRegValue(GLobals.AppRegServicePath & "\Shutdown", "ForceClose", Trim(Me.Combo1.Text))
    End Sub

    
End Class
