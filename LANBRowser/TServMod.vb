' Reads one named property from every WMI instance of a class on a given machine. IsTSInstalled
' builds a scope on that machine's root\cimv2 namespace, adding the stored credentials when
' authentication is switched on. It then walks the class instances and joins the matching property
' values with tabs. String values are added as they are, and other values pass through
' ObjToString. Any failure along the way yields "N/A" instead of an exception.
Imports System.Management

Module TServMod
    Function IsTSInstalled(ByVal DevName As String, ByVal ClassName As String, ByVal Prop As String) As Object
        Dim pro As System.Management.ConnectionOptions = New ConnectionOptions
        Dim W As System.Management.ManagementScope
        If WMIGlobals.UseAuthentication = True Then
            Try
                pro.Username = WMIGlobals.Username
                pro.Password = WMIGlobals.UserPass
                pro.Timeout = New TimeSpan(120)
                W = New ManagementScope("\\" & DevName & "\root\cimv2", pro)
                ' WMI rejects user credentials on a local connection, so the explicit Connect is
                ' skipped for this machine and the instance query below opens the connection
                ' instead.
                If GLobals.MyMachineName <> DevName Then
                    W.Connect()
                End If
            Catch ex As Exception
                Return "N/A"
            End Try

        Else
            Try
                pro.Timeout = New TimeSpan(120)
                pro.Username = ""
                pro.Password = ""
                pro.Impersonation = System.Management.ImpersonationLevel.Impersonate


                W = New ManagementScope("\\" & DevName & "\root\cimv2")
            Catch ex As Exception
                Return "N/A"
            End Try
        End If

        Dim result As String = String.Empty
        Try
        Catch ex As Exception
            Return "N/A"
        End Try
        Try
            Using objClass As System.Management.ManagementClass = New ManagementClass(ClassName)
            objClass.Scope = W
            Using objCollection As ManagementObjectCollection = objClass.GetInstances
            For Each arr5 As ManagementObject In objCollection
            Using arr5
                For Each prp As PropertyData In arr5.Properties
                    If prp.Name.ToUpper = Prop.ToUpper Then
                        ' A tab goes before every value except the first. Two instances holding
                        ' "A" and UInt32 5 give "A" & vbTab & "5", and a class with no instances
                        ' gives an empty string.
                        If result.Length > 0 Then result &= vbTab
                        Dim Z As Object = prp.Value
                        If VarType(Z) <> VariantType.String Then


                            result &= ObjToString(Z)
                        Else

                            result = result & Z
                        End If
                    End If
                Next prp
            End Using
            Next arr5
            End Using
            Return result
            End Using
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function
    Private Function ObjToString(ByVal Theval As Object) As String
        Dim S As String
        Dim f As UInt16
        If Theval Is Nothing Then Return "N/A"
        Try
            ' DirectCast unboxes only the exact boxed type, so each Try tests one type and falls
            ' through on a mismatch; any other type, such as Int32, ends as "N/A".
            S = DirectCast(Theval, UInt32).ToString

            Return S
        Catch ex As Exception

        End Try
        Try
            S = DirectCast(Theval, UInt64).ToString

            Return S
        Catch ex As Exception

        End Try
        Try
            f = DirectCast(Theval, UInt16)
            S = f.ToString
            Return S
        Catch ex As Exception

        End Try


        S = "N/A"

        Return S
    End Function
End Module
