' Builds WMIClasses.dat, a list of the WMI classes in root\cimv2 whose names begin with WIN32 and
' that have a Caption property. Load only starts a timer. The first tick runs the build and then
' closes the form, so the form can appear before the slow enumeration begins. The file is built
' only when it does not already exist.
Imports System.Management
Public Class frmWMIBuild

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
    ''' <summary>
    ''' Set on the first tick so that any later tick returns at once, and Buildit runs only once.
    ''' </summary>
    Private intimer As Boolean = False

    Private Sub frmWMIBuild_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Interval = 400
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Fetches the class definition by name through the late-bound scripting service and scans its
    ''' Properties_ collection for the name CAPTION, ignoring case. Errors are not caught here; they
    ''' reach the per-class handler in Buildit.
    ''' </summary>
    Private Function WMIPropisValid(ByVal classname As String) As Boolean
        Dim objSWBemService As Object
        Dim objSWbemObjectSet As Object
        Dim objSWbemObject As Object
        Dim strQuery As String
        Dim fnd As String
        strQuery = classname
        Dim objQuery As New SelectQuery(strQuery)
        objSWBemService = GetObject("winmgmts:\\localhost\root\cimv2")
        objSWbemObjectSet = objSWBemService.Get(strQuery)
        For Each objSWbemObject In objSWbemObjectSet.properties_
            fnd = objSWbemObject.name.toupper
            If fnd.ToUpper = "CAPTION" Then Return True
        Next
        Return False
    End Function

    Private Sub Buildit()
        Dim Fn As String
        Dim sw As IO.StreamWriter = Nothing
        Try
            Fn = DefDir & "WMIClasses.dat"
            ' An existing file is kept as it is, so deleting it is what makes the list rebuild on
            ' the next run.
            If Not IO.File.Exists(Fn) Then
                sw = New IO.StreamWriter(Fn)
                Dim objSWBemService As Object
                Dim colItems As Object
                Dim objItem As Object
                Dim strQuery As String
                Dim fnd As String
                Dim s As Integer
                objSWBemService = GetObject("winmgmts:\\localhost\root\cimv2")
                ' Called with no arguments, this enumerates the classes of the namespace rather
                ' than instances of them.
                colItems = objSWBemService.subclassesof()
                For Each objItem In colItems
                    fnd = UCase(objItem.path_.class)
                    ' InStr is 1-based. For example, "WIN32_PROCESS" gives 1 and is kept, while
                    ' "CIM_PROCESS" gives 0 and is skipped.
                    s = InStr(fnd, "WIN32")
                    If s = 1 Then
                        ' A class that fails to load is skipped, and the enumeration goes on with
                        ' the next class.
                        Try
                            If WMIPropisValid(objItem.path_.class) Then
                                strQuery = objItem.path_.class
                                sw.WriteLine(strQuery)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                sw.Close()
            End If
        Catch ex As Exception
            ' The partial file is removed; otherwise the File.Exists check would stop any later
            ' attempt to rebuild it.
            If sw IsNot Nothing Then
                sw.Close()
                IO.File.Delete(Fn)
            End If
            MsgBox("Unable to create WMI Class List file." & ex.Message)
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If intimer Then Exit Sub
        intimer = True
        ' The timer is disabled before the long build so that it does not keep firing during it.
        Timer1.Enabled = False
        Buildit()
        Me.Close()
    End Sub
End Class
