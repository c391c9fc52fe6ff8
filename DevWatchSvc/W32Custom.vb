Imports System.IO
''' <summary>
''' Runs a check program from a .cus definition and tests its output file against a rule. ShowData
''' status is 0 for an error, 1 for a matched rule with the alert text, and 2 for "Ok".
''' </summary>
Class W32Custom

    Event ShowData(ByVal Node As String, ByVal Status As Integer, ByVal StatusString As String, ByVal index As Integer, ByVal DW As DWGMod.DWEntries)

    Dim did As Integer

    Dim FName As String
    Dim dServ As String
    Dim dw As DWGMod.DWEntries

    Sub New(ByVal Node As String, ByVal _Did As Integer, ByVal _Fname As String, ByVal _DW As DWGMod.DWEntries)
        did = _Did
        ' Plain concatenation, so DEFDir must end with a path separator.
        FName = DWGMod.DEFDir + _Fname + ".cus"
        dServ = Node
        dw = _DW
    End Sub

    Sub Doit()

        Dim p1 As StreamReader
        Dim rawdata As String


        Try

            If File.Exists(FName) = False Then
                RaiseEvent ShowData(dServ, 0, "File " + FName + " not found", did, dw)
                Exit Sub
            End If

            p1 = New StreamReader(FName)
            ' Only the first line is read, and it holds the whole definition.
            rawdata = p1.ReadLine()
            p1.Close()

        Catch ex As Exception
            RaiseEvent ShowData(dServ, 0, "Error " + ex.Message, did, dw)
            Exit Sub
        End Try

        Dim ar() As String
        Dim r As Integer
        Dim s1 As System.Diagnostics.Process

        ar = rawdata.Split(vbTab)

        ' Six tab-separated fields: ar(1) is the program to run, ar(2) the output file it writes,
        ' ar(3) the rule code, ar(4) the operand and ar(5) the alert text. ar(0) is not used here.
        If ar.Length <> 6 Then
            RaiseEvent ShowData(dServ, 0, "Error : File " + FName + " is invalid.", did, dw)
            Exit Sub
        End If

        Try
            s1 = Process.Start(ar(1))

            If s1.Id = 0 Then
                RaiseEvent ShowData(dServ, 0, "Error creating process " + ar(1), did, dw)
                Exit Sub
            End If
            r = 0
            ' Blocks until the program exits, with no timeout, so the output file is complete
            ' before it is read.
            While Not s1.HasExited
                r = r + 1
            End While
        Catch ex As Exception
            RaiseEvent ShowData(dServ, 0, "Error running process " + FName + " " + ex.Message, did, dw)
            Exit Sub
        End Try

        Try
            If File.Exists(ar(2)) = False Then
                RaiseEvent ShowData(dServ, 0, "Output file " + ar(2) + "  not found.", did, dw)
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        Dim p2 As StreamReader

        Dim txt2 As String
        Dim doswitch As Boolean = False

        Try

            p2 = New StreamReader(ar(2))

            txt2 = p2.ReadLine()


            ' Text rules are case-insensitive, and equality rules compare whole trimmed lines.
            ' Numeric rules use Val, so "42 ms" reads as 42 and a non-numeric line as 0. A code
            ' outside 0 to 5 leaves doswitch False and reports Ok.
            Select Case CInt(Val(ar(3)))
                Case 0
                    'Contains
                    While Not txt2 Is Nothing
                        doswitch = InStr(txt2.ToUpper, ar(4).ToUpper) > 0
                        If doswitch Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                ' Matches when no line contains the operand, including when the output file is
                ' empty.
                Case 1
                    'DOESN'T CONTAIN
                    Dim a1 As Boolean = False
                    While Not txt2 Is Nothing
                        a1 = InStr(txt2.ToUpper, ar(4).ToUpper) > 0
                        If a1 Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                    If a1 Then
                        doswitch = False
                    Else
                        doswitch = True
                    End If
                Case 2
                    'EQUALS
                    Dim a2 As Boolean = False
                    While Not txt2 Is Nothing
                        a2 = (Trim(txt2.ToUpper) = Trim(ar(4).ToUpper))
                        If a2 Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                    If a2 Then
                        doswitch = True
                    Else
                        doswitch = False
                    End If

                Case 3
                    'DOESN'T EQUALS
                    Dim a3 As Boolean = False
                    While Not txt2 Is Nothing
                        a3 = (Trim(txt2.ToUpper) = Trim(ar(4).ToUpper))
                        If a3 Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                    If a3 Then
                        doswitch = False
                    Else
                        doswitch = True
                    End If
                ' Alerts when no line exceeds the operand; any greater line means Ok.
                Case 4
                    'GREATER THAN
                    Dim a4 As Boolean = False
                    While Not txt2 Is Nothing
                        a4 = Val(txt2) > Val(ar(4))
                        If a4 Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                    If a4 Then
                        doswitch = False
                    Else
                        doswitch = True
                    End If
                Case 5
                    'LESS THAN
                    Dim a5 As Boolean = False
                    While Not txt2 Is Nothing
                        a5 = Val(txt2) < Val(ar(4))
                        If a5 Then Exit While
                        txt2 = p2.ReadLine()
                    End While
                    p2.Close()
                    If a5 Then
                        doswitch = True
                    Else
                        doswitch = False
                    End If
            End Select

        Catch ex As Exception
        End Try

        If doswitch Then
            ' ToUpper applies to the whole text, so "disk low on $device" becomes "DISK LOW ON "
            ' followed by the node name as given.
            If InStr(ar(5).ToUpper, "$DEVICE") > 0 Then
                ar(5) = ar(5).ToUpper.Replace("$DEVICE", dServ)
            End If
            RaiseEvent ShowData(dServ, 1, ar(5), did, dw)
        Else
            RaiseEvent ShowData(dServ, 2, "Ok", did, dw)
        End If


    End Sub


End Class
