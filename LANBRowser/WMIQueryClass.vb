' Runs a WMI SELECT against one device and reports the result, row by row, as tab-separated text
' through the ShowData1 event. The caller passes a class name followed by semicolon-separated
' property names. DOWMIQuery can first raise a title row of those names. It then connects to the
' device's root\cimv2 namespace, using credentials from WMIGlobals when authentication is on, and
' turns each requested property of each returned instance into text according to its VarType.
' Enumeration stops early once the task named by tasknum is marked terminating. Failures are not
' thrown but reported through the same event as one line of text starting with ERROR:.
Imports System.Management
Imports System.ComponentModel


''' <summary>
''' Keeps no state between calls: every title, data row and error leaves through ShowData1, so a
''' consumer must handle that event before calling DOWMIQuery.
''' </summary>
Public Class WMIQueryClass

    ''' <summary>
    ''' Devname is "-" for the title row and the queried device otherwise. NumberOfProps is the
    ''' count of requested properties, p1 carries the tab-separated line or an ERROR: message, and
    ''' istitle is True only for the title row.
    ''' </summary>
    Public Event ShowData1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal istitle As Boolean)

    ''' <summary>
    ''' Dev is the target machine, tasknum is checked against the task status before each returned
    ''' instance, and IsFirSt asks for the title row before any data.
    ''' </summary>
    Sub DOWMIQuery(ByVal Dev As String, ByVal tasknum As Integer, ByVal QueryString As String, ByVal IsFirSt As Boolean)
        Dim maxprops As Integer
        Dim PropName As String
        Dim PType As Object
        Dim pvalue(0) As Object
        Dim vtype As Microsoft.VisualBasic.VariantType
        Dim showline As String
        Dim m_ConnOptions As System.Management.ConnectionOptions
        Dim qrystr As String
        Dim objWMIService As Object
        Dim objMemory As Object

        Try
            qrystr = QueryString
            ' For "Win32_OperatingSystem;Caption;Version", classname is Win32_OperatingSystem,
            ' CompArgs is {Caption, Version} and maxprops is 2.
            Dim Propsa() As String = qrystr.Split(";"c)
            Dim classname As String = Propsa(0)
            ' With no semicolon, InStr returns 0, so Mid starts at position 1 and the class name
            ' itself becomes the single property name.
            Dim argstring As String = Trim(Mid(qrystr, InStr(qrystr, ";") + 1, qrystr.Length))
            Dim CompArgs() As String = argstring.Split(";"c)
            maxprops = CompArgs.Length
            ' If this local binding fails, the outer Catch reports the error and no title or data
            ' rows are raised.
            objWMIService = GetObject("winmgmts:\\localhost\root\cimv2")

            If IsFirSt Then
                Dim line As String = "Device"
                ' The title reads like "Device<Tab>Caption<Tab>Version". Data rows carry no device
                ' column; the device travels in the Devname argument instead.
                For q As Integer = 0 To CompArgs.Length - 1
                    line = line & vbTab & CompArgs(q)
                Next
                RaiseEvent ShowData1("-", maxprops, tasknum, line, True)
            End If
            Dim strLoginUser As String
            Dim strLoginPass As String

            ' When authentication is off, m_ConnOptions stays Nothing and the scope below is built
            ' without explicit credentials.
            If WMIGlobals.UseAuthentication Then
                Try
                    strLoginUser = WMIGlobals.Username
                    strLoginPass = WMIGlobals.UserPass
                    m_ConnOptions = New System.Management.ConnectionOptions
                    m_ConnOptions.Username = strLoginUser
                    m_ConnOptions.Password = WMIGlobals.UserPass
                Catch ex As Exception
                End Try
            Else
                Try
                    strLoginUser = "UserName="""
                    strLoginPass = "Password="""
                Catch ex As Exception
                    RaiseEvent ShowData1(Dev, maxprops, tasknum, "ERROR:" & ex.Message, False)
                End Try
            End If
            Dim winaccount As Boolean = False
            ' For Dev "PC1" the path is "//PC1/root/cimv2".
            Dim connectscope As New ManagementScope("//" & Dev & "/root/cimv2", m_ConnOptions)
            If classname.ToUpper = "WIN32_ACCOUNT" Then winaccount = True
            ' Every property of the class is selected and the requested names are picked from each
            ' instance afterwards, so a misspelled name shows as N/A in its column instead of
            ' failing the whole query.
            Dim qrystring2 As String = "SELECT * FROM " & classname
            Dim selQ As New SelectQuery(qrystring2)
            Dim oRQ As New ObjectQuery(qrystring2)
            Dim searcher As New ManagementObjectSearcher(connectscope, selQ)
            Dim numrecords As Integer = maxprops
            ' pvalue gets maxprops + 1 slots, indices 0 to maxprops, of which only 0 to maxprops -
            ' 1 are filled.
            ReDim pvalue(numrecords)
            Dim j As Integer = 0
            Dim msgout As String
            Dim obj As ManagementBaseObject
            Try
                For Each obj In searcher.Get()
                    Dim ischecked As Boolean = True
                    Dim showdataline As String = String.Empty
                    ' Checked before each instance. Exit Sub returns without raising any further
                    ' row or error event for this task.
                    If GetTaskStatus(tasknum) = TaskStatuses.terminating Then
                        ZAddtolog("Task " & GLobals.GetTaskTitle(tasknum) & " terminating")
                        Exit Sub
                    End If
                    If winaccount Then
                        ' With Dev "PC1", a Caption "PC1\Guest" is kept and "DOMAIN\Guest" is
                        ' skipped. "PC10\Guest" is also kept, because only the prefix is compared.
                        Dim ss As String = CStr(obj("Caption"))
                        ' InStr returning 1 means the account Caption begins with Dev. Any other
                        ' account skips just this row.
                        Select Case InStr(ss.ToUpper, Dev.ToUpper)
                            Case 1
                                ischecked = True
                            Case Else
                                Continue For
                        End Select
                    End If
                    For j = 0 To CompArgs.Length - 1
                        If Not ischecked Then Exit For
                        Try
                            PropName = CompArgs(j)
                            ' Reading a property the class lacks throws, and the "N/A" string then
                            ' goes through the String branch below.
                            pvalue(j) = obj(CompArgs(j))
                        Catch ex As Exception
                            pvalue(j) = "N/A"
                        End Try
                        PType = VarType(pvalue(j))
                        vtype = VarType(pvalue(j))
                        ' Unboxing with DirectCast succeeds only for the exact boxed type, so at
                        ' most one of the three casts sets ms. A value that is none of UInt64,
                        ' UInt16 or UInt32 shows as "UDT Type".
                        If vtype = VariantType.UserDefinedType Then
                            Dim ms As String = String.Empty
                            Try
                                Dim i64 As UInt64 = DirectCast(pvalue(j), UInt64)
                                ms = i64.ToString
                            Catch ex As Exception
                            End Try
                            Try
                                Dim i16 As UInt16 = DirectCast(pvalue(j), UInt16)
                                ms = i16.ToString
                            Catch ex As Exception
                            End Try
                            Try
                                Dim i As UInt32 = DirectCast(pvalue(j), UInt32)
                                ms = i.ToString
                            Catch ex As Exception
                            End Try
                            If ms.Length = 0 Then
                                showline = "UDT Type"
                            Else
                                showline = ms
                            End If
                        ElseIf vtype = VariantType.Boolean Then
                            Dim b As Boolean = CBool(pvalue(j))
                            showline = b.ToString
                        ElseIf vtype = VariantType.Byte Then
                            showline = Str(pvalue(j))
                        ElseIf vtype = VariantType.Null Then
                            showline = ""
                        ElseIf vtype = VariantType.Char Then
                            showline = CStr(pvalue(j))
                        ElseIf vtype = VariantType.Currency Then
                            showline = pvalue(j).ToString
                        ElseIf vtype = VariantType.DataObject Then
                            showline = CStr(pvalue(j))
                        ElseIf vtype = VariantType.Decimal Then
                            showline = Str(pvalue(j))
                        ElseIf vtype = VariantType.Double Then
                            showline = Str(pvalue(j))
                        ElseIf vtype = VariantType.Empty Or vtype = VariantType.Null Then
                            showline = ""
                        ElseIf vtype = VariantType.Error Then
                            showline = "Error"
                        ElseIf vtype = VariantType.Integer Or vtype = VariantType.Long Or vtype = VariantType.Short Or vtype = VariantType.Single Then
                            showline = Str(pvalue(j))
                        ElseIf vtype = VariantType.Date Then
                            showline = pvalue(j).ToString
                        ElseIf vtype = VariantType.String Then
                            showline = CStr(pvalue(j))
                        ElseIf vtype = (VariantType.Array Or VariantType.UserDefinedType) Then  'array
                            Dim tstr As Object = ""
                            Dim mb As Object
                            If IsArray(pvalue(j)) Then
                                For Each mb In pvalue(j)
                                    If Not tstr Is Nothing Then
                                        Dim s As String
                                        Try
                                            s = CStr(mb)
                                        Catch ex As Exception
                                            Dim i64 As UInt16 = DirectCast(mb, UInt16)
                                            s = i64.ToString
                                        End Try
                                        Try
                                            Dim i64 As UInt16 = DirectCast(mb, UInt16)
                                            s = i64.ToString
                                        Catch ex As Exception
                                        End Try
                                        Try
                                            Dim i64 As UInt16 = DirectCast(mb, UInt16)
                                            s = i64.ToString
                                        Catch ex As Exception
                                        End Try
                                        tstr = tstr & " " & s
                                    Else
                                        tstr = mb
                                    End If
                                Next
                                showline = tstr.ToString
                            Else
                                showline = Nothing
                            End If
                        ElseIf vtype = VariantType.Array Or vtype = (VariantType.Array Or VariantType.String) Then
                            showline = ""
                            If IsArray(pvalue(j)) Then
                                Dim tstr As String
                                Dim mb As Object
                                For Each mb In pvalue(j)
                                    tstr = CStr(mb)
                                    If Not (showline Is Nothing) Then
                                        showline = showline & " " & tstr
                                    Else
                                        showline = tstr
                                    End If
                                Next
                            End If
                        ElseIf vtype = VariantType.Object Then
                            If IsArray(pvalue(j)) Then
                                Dim mb As Object
                                Dim tstr As String
                                For Each mb In pvalue(j)
                                    tstr = CStr(mb)
                                    If showline.Length > 0 Then
                                        showline = showline & " " & tstr
                                    Else
                                        showline = tstr
                                    End If
                                Next
                            Else
                                showline = CStr(pvalue(j))
                            End If
                        Else
                            ' Any VarType not matched above is logged with its numeric code and
                            ' the property name, and the column then shows "-".
                            ZAddtolog("WmiQueryClass- invalid Type " & PType & " for " & PropName)
                            showline = Nothing
                        End If
                        Dim vl As String = showline
                        ' Nothing becomes "-", while an empty string from a Null or Empty value
                        ' stays blank.
                        If vl Is Nothing Then vl = "-"
                        ' Values are tab-joined in CompArgs order, matching the columns of the
                        ' title row after its leading Device column.
                        If showdataline.Length > 0 Then
                            showdataline = showdataline & vbTab & vl
                        Else
                            showdataline = vl
                        End If
                    Next
                    ' One event is raised per kept instance, after all of its requested properties
                    ' are converted.
                    RaiseEvent ShowData1(Dev, maxprops, tasknum, showdataline, False)
                Next
            Catch ex As Exception
                ' Errors during enumeration end the loop, including connection or query failures
                ' that surface only when searcher.Get runs. Rows already raised stay, and line
                ' breaks are removed so the message fits one line.
                Dim s As String = ex.Message
                s = s.Replace(vbCrLf, "")
                RaiseEvent ShowData1(Dev, maxprops, tasknum, "ERROR:" & s, False)
            End Try
        Catch ex As Exception
            ' Catches failures before enumeration starts, such as the local WMI binding or
            ' building the scope and searcher, and reports them as a single-line ERROR: row.
            Dim s As String = ex.Message
            s = s.Replace(vbCrLf, "")
            RaiseEvent ShowData1(Dev, maxprops, tasknum, "ERROR:" & s, False)
        End Try
    End Sub
End Class
