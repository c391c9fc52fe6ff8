Option Explicit On 

Imports System.DirectoryServices
Imports System.Management
Imports System.IO
Imports System.Media

'This module holds the main menu functions 
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private WithEvents zsysup As W32Sysup
    Private ReadOnly zsysupLock As New Object
    Private WithEvents fComply As frmCompliance

    Private Sub Compliance_Top_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Compliance_Top.Click
        Try
            GLobals.DetailedQuery = "COMPLIANCE"
            fComply = New frmCompliance
            Dim myresult As DialogResult = fComply.ShowDialog(Me)
            If myresult = Windows.Forms.DialogResult.OK Then
                StartTimerIfNeeded()
                Dim t As New System.Threading.Thread(AddressOf DoComply)
                t.Start()
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub zsysup_showdata(ByVal Devname As String, ByVal dvalue As String, ByVal MyTasknumber As Integer) Handles zsysup.ShowData
        Dim sparms As GLobals.SearchParameters
        Dim fields(1) As String
        Dim I As Integer
        fields(0) = Devname
        fields(1) = dvalue
        Dim tasknumber As Integer = MyTasknumber
        Try

            If GLobals.GetTaskSearchParms(tasknumber, sparms) AndAlso Not SearchOk(sparms, fields) Then
                Exit Sub
            End If
            Dim Lfilename As Object
            Lfilename = GLobals.GetTaskLogFile(tasknumber)
            Dim strm As FileStream
            Try
                strm = New FileStream(Lfilename, System.IO.FileMode.Append)
            Catch ex As Exception
                strm = New FileStream(Lfilename, System.IO.FileMode.Create)
            End Try
            Dim sw As New StreamWriter(strm)
            Dim mydata As String = fields(0)
            For I = 1 To fields.Length - 1
                mydata = mydata & vbTab & fields(I)
            Next
            sw.WriteLine(mydata)
            sw.Close()

        Catch ex As Exception
            GLobals.ZAddtolog("Warning: Error writing to temporary file " & ex.Message)
        End Try

    End Sub
    <System.Diagnostics.DebuggerStepThroughAttribute()> _
     Private Sub SysUpThread1()
        Dim D As New Queue
        Dim zitem1 As String
        Dim xitem As String = ""
        Dim D1(GLobals.GlobalCollection.Count - 1) As String
        Dim myindex As Integer = 0
        ' these are the devices to query
        For Each Item As String In GLobals.GlobalCollection
            D.Enqueue(Item.ToString)
            D1(myindex) = Item
            myindex = myindex + 1
            If Len(xitem) < 50 Then
                xitem = xitem & Item.ToString & " "
            End If
        Next

        Dim tasknumber As Integer
        tasknumber = AddtoTaskListLocal("System Uptime(" & xitem & "..", GLobals.DetailedQuery)
        GLobals.GlobalCollection.Clear()
        Dim sparms As GLobals.SearchParameters
        sparms = GLobals.SearchStuff
        GLobals.SetTaskSearchParms(tasknumber, sparms)
        GLobals.GlobalInUse = False
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknumber & " started.")
        GLobals.CreateRefreshFile(tasknumber, GLobals.DetailedQuery, D1, sparms)
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.running)
        D1 = Nothing
        SyncLock zsysupLock
            zsysup = New W32Sysup
            ' iterate thru the devices
            For Each zitem1 In D
                Dim xdev As String
                xdev = zitem1

                GLobals.AddTaskinfo(tasknumber, "Starting for " & xdev)
                zsysup.GetUpTime(xdev, tasknumber)
                GLobals.AddTaskinfo(tasknumber, "Finished " & xdev)
                If GLobals.GetTaskStatus(tasknumber) = GLobals.TaskStatuses.terminating Then
                    Exit For
                End If
            Next
        End SyncLock
        GLobals.SetTaskStatus(tasknumber, GLobals.TaskStatuses.finished)
        If GLobals.Debugging Then GLobals.ZAddtolog("task " & tasknumber & " finished.")
    End Sub
    Private Sub Ent_SysUpTime()
        'System Uptime
        GLobals.DetailedQuery = "System Uptime"

        Dim F As New frmDetailedQuery
        Dim myresult As DialogResult = F.ShowDialog(Me)
        If myresult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ShowTaskList(GLobals.DetailedQuery)
        StartTimerIfNeeded()
        Dim t As New System.Threading.Thread(AddressOf SysUpThread1)
        t.Start()


    End Sub
    Private Sub sysuptime_tools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysuptime_tools.Click
        GLobals.DetailedQuery = "System Uptime"
        GetGlobalSelections(GLobals.DetailedQuery)
        ShowTaskList(GLobals.DetailedQuery)
        StartTimerIfNeeded()
        Dim t As New System.Threading.Thread(AddressOf SysUpThread1)
        t.Start()

    End Sub
    Private Sub sysuptime_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysuptime_ent.Click
        Ent_SysUpTime()
    End Sub
    Private Sub Allprops_domusers_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Allprops_domusers_ent.Click
        GLobals.DetailedQuery = "DOMAIN USERS"

        Dim F As New frmQueryUsersGroups
        Dim myresult As DialogResult = F.ShowDialog(Me)
        If myresult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ShowTaskList(GLobals.DetailedQuery)
        DomainUsers_Ent()

    End Sub
    Private Sub DomainUsersprops_Ent()
        Dim t As New System.Threading.Thread(AddressOf DomainUserInfoPropsThread1)
        WMIGlobals.UseAuthentication = False
        t.Start()
        StartTimerIfNeeded()
        System.Threading.Thread.Sleep(1000)
    End Sub
    Private Sub specificProperties_domuser_users_ent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles specificProperties_domuser_users_ent.Click
        GLobals.DetailedQuery = "DOMAIN USER PROPERTIES"

        Dim F As New frmdomuprops
        Dim myresult As DialogResult = F.ShowDialog(Me)
        If myresult <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ShowTaskList(GLobals.DetailedQuery)
        DomainUsersprops_Ent()

    End Sub
End Class
' Implements the manual sorting of items by columns. 
Public Class ListViewSorter
    Implements System.Collections.IComparer
    ' Specifies the column to be sorted 
    Private ColumnToSort As Integer
    ' The SortOrder this class is currently using for sorting. 
    Private OrderOfSort As SortOrder
    ' The CaseInsensitiveComparer object to use for 
    ' doing the comparisons. 
    Private ObjectCompare As CaseInsensitiveComparer

    Public Sub New()
        ' Set the sort column to 0 (the first column) by default. 
        ColumnToSort = 0
        OrderOfSort = SortOrder.None
        ObjectCompare = New CaseInsensitiveComparer
    End Sub
    ' Returns the results of the comparison. Positive 
    ' values indicate the first object is greater. 
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Result As Integer
        Dim ListViewX As ListViewItem
        Dim ListViewY As ListViewItem
        ' Get both objects as ListViewItem objects.
        ListViewX = CType(x, ListViewItem)
        ListViewY = CType(y, ListViewItem)

        Result = ObjectCompare.Compare(ListViewX.SubItems(ColumnToSort).Text, _
            ListViewY.SubItems(ColumnToSort).Text)
        If (OrderOfSort = SortOrder.Ascending) Then
            Return Result
        ElseIf (OrderOfSort = SortOrder.Descending) Then
            Return (-Result)
        Else
            ' If the SortOrder is None, this returns 0, 
            ' indicating the items are equal.
            Return 0
        End If

    End Function
    ' SortColumn property. 
    Property SortColumn() As Integer
        Get
            Return ColumnToSort
        End Get
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
    End Property
    ' change the current sort order with this property.
    Property Order() As SortOrder
        Get
            Return OrderOfSort
        End Get
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
    End Property
End Class
