' Reads a set of attributes from an LDAP object named in a query string and reports them as
' tab-separated text rows through an event. DOADQuery splits the query into a class name and
' attribute names and, if asked, raises a title row first. It then binds to the object, reads each
' attribute in order, turns each value into text by its variant type and raises one data row. The
' task's status is checked after each read, so a terminating task stops before its data row is
' raised. Binding or read errors are sent as the row text instead.
Imports System.ComponentModel

Module ADQGlobals
    Public ADQUERYPARAMETERS As String = String.Empty
End Module

Public Class ADQueryClass
    ''' <summary>
    ''' p1 carries the title row, the tab-joined data row or an exception message, and istitle is
    ''' True only for the title row. NumberOfProps is the count of requested attributes in every
    ''' case.
    ''' </summary>
    Public Event ShowData1(ByVal Devname As String, ByVal NumberOfProps As Integer, ByVal tasknumber As Integer, ByVal p1 As Object, ByVal istitle As Boolean)

    Public Sub DOADQuery(ByVal Dev As String, ByVal tasknum As Integer, ByVal QueryString As String, ByVal IsFirSt As Boolean)
        Try

        Catch ex As Exception
        End Try
        Dim mm As String
        Dim tm As Object
        Dim Pp As String
        Dim Ns As String

        Dim CName As String
        Dim TmpClSElm As Object
        Dim tmpobj As Object
        Dim tel As String
        Dim Di() As String
        Dim NumOfPrp As Integer
        Dim Falls(0) As Object
        Dim AdQuery() As String
        Dim tare As String

        ' The first field is the class name and the rest are attribute names. For "user;cn;mail",
        ' CName is "user", tel is "cn;mail" and Di is {"cn","mail"}. With no ";", InStr gives 0,
        ' so Mid starts at 1 and the whole string becomes the single attribute name.
        AdQuery = QueryString.Split(";"c)
        CName = AdQuery(0)
        tel = Trim(Mid(QueryString, InStr(QueryString, ";") + 1, QueryString.Length))


        Di = tel.Split(";"c)
        NumOfPrp = Di.Length
        ' ReDim gives NumOfPrp + 1 slots, so every index of Di fits in Falls.
        ReDim Falls(NumOfPrp)
        Dim MSs As String
        Dim i As Integer
        ' The title row lists the attribute names in the same order as the data cells, each after
        ' a leading "Domain" column, e.g. "Domain<tab>cn<tab>mail".
        If IsFirSt = True Then
            MSs = "Domain"
            For i = 0 To Di.Length - 1
                MSs = MSs & vbTab & Di(i)
            Next
            RaiseEvent ShowData1(Dev, NumOfPrp, tasknum, MSs, True)

        End If
        Ns = CName

        Try
            Dim MFirst As Boolean
            Dim defn As String
            Dim ss As String = Dev
            ' The object is bound late, so Get below is resolved at run time, and any failure here
            ' or in Get jumps to the Catch that reports the message as the row.
            tmpobj = GetObject("LDAP://" + ss + "/" + "Schema/" + CName)
            MFirst = True
            defn = String.Empty
            Dim xa As String
            For i = 0 To Di.Length - 1
                TmpClSElm = tmpobj.Get(Di(i))
                Falls(i) = TmpClSElm
                ' Returning here raises no data row, so a stopped task never shows a partial row.
                If (GetTaskStatus(tasknum) = TaskStatuses.terminating) Then
                    ZAddtolog("Task " + tasknum.ToString + " terminating")
                    Return
                End If

                ' Each attribute starts with no value, so one that no case fills shows "-" and
                ' not the previous attribute's value.
                Pp = Nothing
                Select Case VarType(TmpClSElm)
                    Case VariantType.UserDefinedType
                        ' DirectCast only unboxes the exact type, so at most one of these three
                        ' casts can succeed and the others fail silently. If none fits, the cell
                        ' reads "UDT Type".
                        Dim ssVal As String = String.Empty
                        Try
                            Dim utemp8 As UInt64 = DirectCast(Falls(i), UInt64)
                            ssVal = utemp8.ToString
                        Catch ex As Exception
                        End Try
                        Try
                            Dim utemp As UInt16 = DirectCast(Falls(i), UInt16)
                            ssVal = utemp.ToString
                        Catch ex As Exception
                        End Try
                        Try
                            Dim utemp32 As UInt32 = DirectCast(Falls(i), UInt32)
                            ssVal = utemp32.ToString
                        Catch ex As Exception
                        End Try
                        If ssVal.Length = 0 Then
                            Pp = "UDT Type"
                        Else
                            Pp = ssVal
                        End If

                    Case VariantType.Boolean
                        Dim uvar As Boolean
                        uvar = CType(Falls(i), Boolean)
                        Pp = uvar.ToString
                    Case VariantType.Byte
                        Pp = Str(Falls(i))
                    Case VariantType.Null
                        Pp = ""
                    Case VariantType.Char
                        Pp = CType(Falls(i), String)
                    Case VariantType.Currency
                        Pp = Falls(i).ToString
                    Case VariantType.DataObject
                        Pp = CType(Falls(i), String)
                    Case VariantType.Decimal
                        Pp = Str(Falls(i))
                    Case VariantType.Double
                        Pp = Str(Falls(i))
                    Case VariantType.Empty, VariantType.Null
                        Pp = ""
                    Case VariantType.Error
                        Pp = "Error"
                    Case VariantType.Integer, VariantType.Long, VariantType.Short, VariantType.Single
                        Pp = Str(Falls(i))
                    Case VariantType.Date
                        Pp = Falls(i).ToString
                    Case VariantType.String
                        Pp = CType(Falls(i), String)
                    Case VariantType.Array Or VariantType.UserDefinedType 'array of 16 bit integers
                        ' s starts as "" and is never Nothing, so every element is appended after
                        ' a space and the text begins with a space. Each element becomes a string
                        ' when it converts, otherwise the UInt16 unboxing provides the text.
                        Dim s As Object = ""
                        Dim sT As String
                        If IsArray(Falls(i)) Then
                            For Each val As Object In Falls(i)
                                If s IsNot Nothing Then
                                    Try
                                        sT = CType(val, String)
                                    Catch ex As Exception
                                        Dim utemp As UInt16 = DirectCast(val, UInt16)
                                        sT = utemp.ToString
                                    End Try
                                    Try
                                        Dim utemp As UInt16 = DirectCast(val, UInt16)
                                        sT = utemp.ToString
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Dim utemp As UInt16 = DirectCast(val, UInt16)
                                        sT = utemp.ToString
                                    Catch ex As Exception
                                    End Try
                                    s = s & " " & sT
                                Else
                                    s = val
                                End If
                            Next
                            Pp = s.ToString
                        End If

                    Case VariantType.Array, VariantType.Array Or VariantType.String  'array of strings
                        ' Pp starts as "" here, so the joined text begins with a space, e.g.
                        ' {"a","b"} gives " a b".
                        Pp = ""
                        If IsArray(Falls(i)) Then
                            For Each val As Object In Falls(i)
                                xa = CType(val, String)
                                If Pp IsNot Nothing Then
                                    Pp = Pp & " " & xa
                                Else
                                    Pp = xa
                                End If
                            Next
                        End If
                    ' An attribute with several values comes as an array of objects.
                    Case VariantType.Object, VariantType.Array Or VariantType.Object
                        If IsArray(Falls(i)) Then
                            For Each val As Object In Falls(i)
                                Dim tStr As String = CType(val, String)
                                ' Pp is Nothing on entry, and Len of Nothing is 0, so the first
                                ' value is taken as is and later ones are joined with a space,
                                ' e.g. {"a","b"} gives "a b".
                                If Len(Pp) > 0 Then
                                    Pp = Pp & " " & tStr
                                Else
                                    Pp = tStr
                                End If
                            Next
                        Else
                            Pp = CType(Falls(i), String)
                        End If
                    Case Else
                        ' Only a log entry is written. Pp stays Nothing, so the cell becomes "-".
                        ZAddtolog("WmiQueryClass- invalid Type " & tm & " for " & mm)
                End Select
                tare = Pp

                If tare Is Nothing Then tare = "-"

                ' Cells are joined by tabs to match the title row's columns. Checking defn's
                ' length only puts a tab between cells, not before the first.
                If defn.Length > 0 Then
                    defn += vbTab + tare
                Else
                    defn = tare
                End If

            Next
            ' One data row is raised per call, after every attribute has been read.
            RaiseEvent ShowData1(Dev, NumOfPrp, tasknum, defn, False)
        Catch ex As Exception

            ' Any failure, from binding or from a single attribute, replaces the whole row with
            ' the exception message, and no title flag is set.
            RaiseEvent ShowData1(Dev, NumOfPrp, tasknum, ex.Message, False)
        End Try

    End Sub
End Class
