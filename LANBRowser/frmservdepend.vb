' Shows two lists for the service in TheServ: every service it depends on, followed transitively,
' and the services that depend on it directly. TheServ must be set before the form loads, because
' the Load handler calls frmInit, which calls GetDeps and GetDepsT and fills ListBox1 and ListBox2
' with display names.
Imports System.ServiceProcess
Imports System.Management
Public Class frmservdepend
    ''' <summary>
    ''' Set by the caller before showing the form; frmInit reads it on Load.
    ''' </summary>
    Public TheServ As System.ServiceProcess.ServiceController
    Private Sub frmInit()
        Dim sd As System.ServiceProcess.ServiceController()
        Dim ds As System.ServiceProcess.ServiceController()
        sd = GetDeps(TheServ)
        ds = getdepsT(TheServ)
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' Both helpers return Nothing when the service has no entries in that direction, so each
        ' list is filled only when an array came back.
        If Not sd Is Nothing Then
            For Each sdx As System.ServiceProcess.ServiceController In sd
                ListBox1.Items.Add(sdx.DisplayName)
            Next
        End If
        If Not ds Is Nothing Then
            For Each dsx As ServiceProcess.ServiceController In ds
                ListBox2.Items.Add(dsx.DisplayName)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies only the direct DependentServices into a growing array; unlike GetDeps it does not
    ''' descend further, and the level counters set after the loop are not read.
    ''' </summary>
    Private Function GetDepsT(ByVal deps As System.ServiceProcess.ServiceController) As System.ServiceProcess.ServiceController()

        Dim arrService() As System.ServiceProcess.ServiceController
        Dim arrServ() As System.ServiceProcess.ServiceController
        Dim servTemp As System.ServiceProcess.ServiceController
        arrService = deps.DependentServices  'dependent services; ones that are lower down on chain
        Dim iIndex As Integer = 0
        Dim iDepCntr As Integer
        Dim bFirst As Boolean
        Dim iStart As Integer
        Dim iTop As Integer
        Dim strT As String = String.Empty

        For Each servTemp In arrService
            ' The array starts unallocated and grows by one per service, so a service with none
            ' leaves it Nothing.
            ReDim Preserve arrServ(iIndex)
            arrServ(iIndex) = servTemp
            iIndex = iIndex + 1
        Next

        bFirst = True
        iStart = 0
        iTop = 0
        iDepCntr = iIndex 'index of where next dependent service added

        GetDepsT = arrServ  'return dependeny array

    End Function
    ''' <summary>
    ''' Walks ServicesDependedOn breadth-first, appending each level after the previous one in a
    ''' single array. The same service can appear more than once when reached through different
    ''' paths.
    ''' </summary>
    Private Function GetDeps(ByVal deps As System.ServiceProcess.ServiceController) As System.ServiceProcess.ServiceController()
        Dim ServiceCtrl As System.ServiceProcess.ServiceController
        Dim arrServ() As System.ServiceProcess.ServiceController
        Dim arrService() As System.ServiceProcess.ServiceController
        Dim servTemp As System.ServiceProcess.ServiceController
        arrService = deps.ServicesDependedOn
        Dim iIndex As Integer = 0
        Dim iDepCntr As Integer
        Dim bFirst As Boolean
        Dim iStart As Integer
        Dim iTop As Integer
        Dim strT As String = String.Empty

        For Each servTemp In arrService
            ReDim Preserve arrServ(iIndex)
            arrServ(iIndex) = servTemp
            iIndex = iIndex + 1
        Next

        bFirst = True
        iStart = 0
        iTop = 0
        iDepCntr = iIndex 'index of where next dependent service added

        ' Entries iTop to iDepCntr-1 are the level being expanded; bFirst stays False when no
        ' service in that level has further dependencies, ending the loop. Example: A needs B and
        ' B needs C, so the first pass adds C after B, the second finds nothing and the result is
        ' [B, C].
        While bFirst = True
            bFirst = False
            For iStart = iTop To iDepCntr - 1
                For Each ServiceCtrl In arrServ(iStart).ServicesDependedOn
                    bFirst = True
                    ReDim Preserve arrServ(iIndex) 'add services for next level
                    arrServ(iIndex) = ServiceCtrl
                    iIndex = iIndex + 1
                Next
            Next
            ' The next pass processes only the entries just added.
            iTop = iDepCntr
            iDepCntr = iIndex
        End While
        GetDeps = arrServ 'return dependency array
    End Function

  
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub frmservdepend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmInit()
    End Sub
End Class
