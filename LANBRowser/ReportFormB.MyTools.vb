' Holds the report form's user-defined tool launcher, its event handlers for closing, the About
' box and help, and a column sorter for list views. A menu click passes the item's caption to
' GetToolToRun, which looks up the matching command in MyTools.ini. RunMyTools then runs that
' command once per selected list row, filling in the row's device name and resolved IP address.
' ListViewColumnSorter compares rows by the text of one chosen column, in the order set through
' its properties.
Option Explicit On 

Imports System.ComponentModel
Imports System.management

Partial Public Class ReportFormB
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region
    ''' <summary>
    ''' Sender's Text is the clicked tool's name. The whole command is upper-cased before the device
    ''' text is inserted, so only the inserted device name and IP address keep their case.
    ''' </summary>
    Private Sub RunMyTools(ByVal Sender As Object, ByVal e As System.EventArgs)
        Dim ToolName As String
        Dim atoolName As String

        atoolName = CStr(Sender.text)
        Try
            ToolName = GetToolToRun(atoolName)
            If ToolName IsNot Nothing AndAlso ToolName.Length > 0 Then
                ' Each selected row gives a separate process. A syntax error exits the whole sub,
                ' so rows after it are not run.
                For Each AItem As Integer In ListView1.SelectedIndices()

                    Dim TN As String
                    Dim ip As Integer
                    TN = ToolName.ToUpper.Replace("$DEVICE", ListView1.Items(AItem).Text)

                    ip = InStr(TN.ToUpper, "$IPADDRESS")
                    If ip > 0 Then
                        Dim IPA As String
                        Dim t1 As String
                        Dim tb As String

                        IPA = ResolveIP(ListView1.Items(AItem).Text)
                        ' "$IPADDRESS" is 10 characters, so the text before it ends at ip-1 and
                        ' the rest starts at ip+10. For example, "PING $IPADDRESS -T" gives ip=6,
                        ' t1="PING " and tb=" -T". The loop repeats until no token is left.
                        Do
                            t1 = Mid(TN, 1, ip - 1)
                            If ip + 10 <= TN.Length Then
                                tb = Mid(TN, ip + 10, TN.Length)
                            Else
                                tb = String.Empty
                            End If
                            TN = t1 & IPA & tb
                            ip = InStr(TN.ToUpper, "$IPADDRESS")
                        Loop Until ip <= 0
                    End If
                    Dim proc As Process

                    Dim tprog As String
                    Dim targ As String
                    tprog = String.Empty
                    targ = String.Empty


                    Dim atool As String

                    atool = TN
                    ' A leading quote means the program path may contain spaces. The closing quote
                    ' is searched for from position 2. tprog keeps both quotes, and the rest,
                    ' trimmed, becomes the arguments.
                    If InStr(atool, Chr(34)) = 1 Then
                        'We have a progname enclosed in quotes
                        Dim i As Integer
                        i = InStr(2, atool, Chr(34))
                        If i = 0 Then
                            MsgBox("Error with Tool.  Invalid syntax " & ToolName)
                            Exit Sub
                        Else
                            tprog = Mid(atool, 1, i)
                            If i < atool.Length Then
                                targ = Mid(atool, i + 1, atool.Length)
                                targ = Trim(targ)
                            End If
                        End If
                    Else
                        Dim i As Integer
                        atool = Trim(atool)
                        i = InStr(atool, " ")
                        If i > 0 Then
                            tprog = Mid(atool, 1, i - 1)
                            targ = Mid(atool, i + 1, atool.Length)
                        Else

                            tprog = atool
                            targ = String.Empty
                        End If
                    End If

                    proc = New Process
                    proc.Start(tprog, targ)

                Next
            End If

        Catch ex As Exception
            MsgBox("Unable to execute command " & ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Once the tools dialog closes, the tool list is rebuilt and a copy of mytools_main is
    ''' attached to ToolsMenu.
    ''' </summary>
    Private Sub MgMytools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mgmytools.Click

        Dim myd As frmMyTools
        myd = New frmMyTools
        myd.ShowDialog(Me)
        GetToolsList()
        ToolsMenu.MenuItems.Add(mytools_main.CloneMenu)
    End Sub
    ''' <summary>
    ''' Each line of MyTools.ini holds tab-separated KEY=value pairs, and the keys NAME, CMD and
    ''' SCOPE are matched without regard to case. The CMD of the first line whose NAME equals TName,
    ''' ignoring case, is returned. If the file is missing or no line matches, the function's
    ''' default Nothing is returned. For example, "NAME=Ping&lt;tab&gt;CMD=ping $IPADDRESS" returns
    ''' "ping $IPADDRESS" for "ping".
    ''' </summary>
    Public Function GetToolToRun(ByVal TName As String) As String
        'Will search through the menu of tools to run and return the correct command to execute.

        Dim ndx As Integer
        Dim DefaultMyTools As String
        Dim ReadTools As System.IO.StreamReader = Nothing
        Dim s As String
        Dim arr As String()
        Dim i As Integer
        Dim cmd As String
        Dim name As String
        Dim scope As String
        Dim item As Integer
        ndx = 0
        DefaultMyTools = GLobals.DefDir & "MyTools.ini"

        Try

            If System.IO.File.Exists(DefaultMyTools) = False Then Exit Function
            ReadTools = New System.IO.StreamReader(DefaultMyTools)
            Dim atool As String
            s = ReadTools.ReadLine
            Do While s IsNot Nothing
                atool = s
                arr = atool.Split(ControlChars.Tab)

                scope = String.Empty
                cmd = String.Empty
                name = String.Empty
                For i = 0 To arr.Length - 1
                    Dim CL As String
                    ' A part with no "=" gives item=0, so CL is empty and matches no key. The
                    ' value is everything after the first "=".
                    item = InStr(arr(i).ToUpper, "=")
                    CL = Mid(arr(i), 1, Math.Max(item - 1, 0))
                    Select Case CL.ToUpper
                        Case "NAME"
                            name = Mid(arr(i), item + 1, arr(i).Length)
                        Case "CMD"
                            cmd = Mid(arr(i), item + 1, arr(i).Length)
                        Case "SCOPE"
                            scope = Mid(arr(i), item + 1, arr(i).Length)
                    End Select
                Next
                If TName.ToUpper = name.ToUpper Then
                    ' The reader is closed on every exit path, including early return and error.
                    ReadTools.Close()
                    GetToolToRun = cmd
                    Exit Function
                End If
                s = ReadTools.ReadLine
            Loop
            ReadTools.Close()

        Catch ex As Exception
            If ReadTools IsNot Nothing Then ReadTools.Close()
            MsgBox("An error occurred reading MyTools.ini.  " & ex.Message)
            GLobals.ZAddtolog("An error occurred reading MyTools.ini.  " & ex.Message)
        End Try
    End Function


    Private Sub ReportFormB_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' CloseDown runs while the form is closing, before it is gone.
    ''' </summary>
    Private Sub ReportFormB_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        CloseDown()
    End Sub


    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Dim about As FrmAbout
        about = New FrmAbout
        about.ShowDialog(Me)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub MenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Help.ShowHelp(Me, GLobals.Helpfile, HelpNavigator.Index)
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Help.ShowHelp(Me, GLobals.Helpfile, "Using the report form.htm")
    End Sub
End Class

''' <summary>
''' An IComparer for a ListView that orders items by the text of one subitem column, ignoring case.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer
    Private ColumnToSort As Integer
    Private OrderOfSort As SortOrder
    Private ObjectCompare As CaseInsensitiveComparer


    Public Sub New()
        ColumnToSort = 0
        OrderOfSort = SortOrder.None
        ObjectCompare = New CaseInsensitiveComparer
    End Sub
    ''' <summary>
    ''' If reading a subitem fails, for example when a row has fewer columns than SortColumn,
    ''' compareResult stays 0 and the pair counts as equal. SortOrder.None always returns 0, and
    ''' Descending negates the result.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compareResult As Integer

        Dim ItemX As ListViewItem
        Dim ItemY As ListViewItem
        ItemX = CType(x, ListViewItem)
        ItemY = CType(y, ListViewItem)

        Try
            compareResult = ObjectCompare.Compare(ItemX.SubItems(ColumnToSort).Text, ItemY.SubItems(ColumnToSort).Text)
        Catch ex As Exception

        End Try
        ' Pending window messages are processed during every single comparison.
        Application.DoEvents()
        If OrderOfSort = SortOrder.Ascending Then
            Return compareResult
        ElseIf OrderOfSort = SortOrder.Descending Then
            Return (-compareResult)

        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' This is a zero-based subitem index, where 0 is the item's own text.
    ''' </summary>
    Public Property SortColumn() As Integer
        Get
            Return ColumnToSort
        End Get
        Set(ByVal Value As Integer)
            ColumnToSort = Value
        End Set
    End Property

    Public Property Order() As SortOrder
        Get
            Return OrderOfSort
        End Get
        Set(ByVal Value As SortOrder)
            OrderOfSort = Value
        End Set
    End Property

End Class
