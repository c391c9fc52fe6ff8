Imports System.ServiceProcess
Imports Microsoft.Win32

''' <summary>
''' Raises ShowData once per service found by GetServices, and once with "ERROR" as the device
''' name when the listing fails.
''' </summary>
Class W32Services
	Public Event ShowData(ByVal Devname As String, ByVal Servname As String, ByVal Status As String, ByVal Startup As String, ByVal Account As String, ByVal Tasknum As Integer, ByVal dw As DWGMod.DWEntries)
	''' <summary>
	''' Failures come back as "Error:" plus the message instead of being thrown. A service with
	''' no matching display name gives "Unknown".
	''' </summary>
	Public Function GetServiceStatus(ByVal Device As String, ByVal Servicename As String, ByVal dw As DWGMod.DWEntries) As String


		Try
			Dim mysc As ServiceController
			Dim myscs() As ServiceController
			myscs = ServiceController.GetServices(Device)


			Dim match As Boolean = False
			Dim mystat As ServiceControllerStatus

			For Each mysc In myscs
				' This match is exact and case-sensitive, unlike GetServiceStatusO. Only the
				' first service with this display name is used.
				If mysc.DisplayName = Servicename Then
					match = True
					mystat = mysc.Status

					Exit For
				End If
			Next

			If match = False Then
				Return "Unknown"
			End If

			Select Case mystat
				Case ServiceControllerStatus.ContinuePending
					Return "Continue Pending"
				Case ServiceControllerStatus.Paused
					Return "Paused"
				Case ServiceControllerStatus.PausePending
					Return "Pause Pending"
				Case ServiceControllerStatus.Running
					Return "Started"
				Case ServiceControllerStatus.StartPending
					Return "Start Pending"
				Case ServiceControllerStatus.Stopped
					Return "Stopped"
				Case ServiceControllerStatus.StopPending
					Return "Stop Pending"
				Case Else
					Return "Unknown"


			End Select
		Catch exx As Exception
			Return "Error:" & exx.Message

		End Try
	End Function

	''' <summary>
	''' Reads service state over ADSI and matches display names without regard to case. If no
	''' service matches, or the status is outside 0 to 7, nothing is returned, so the result is
	''' Nothing.
	''' </summary>
	Public Function GetServiceStatusO(ByVal Device As String, ByVal Servicename As String, ByVal dw As DWGMod.DWEntries) As String
		Try


			Dim objc As Object
			Dim obji As Object
			objc = GetObject("WinNT://" & Device & ",computer")

			For Each obji In objc
				' The computer container holds other object classes too, so anything that is
				' not a service is skipped.
				If obji.Class = "Service" Then
					If CStr(obji.DisplayName).ToUpper = Servicename.ToUpper Then
						Select Case obji.status
							Case 0
								Return "Unknown"
							Case 1
								Return "Stopped"
							Case 2
								Return "Start Pending"
							Case 3
								Return "Stop Pending"
							Case 4
								Return "Started"
							Case 5
								Return "Continue Pending"
							Case 6
								Return "Pause Pending"
							Case 7
								Return "Paused Pending"
						End Select
					End If
				End If
			Next

		Catch exx As Exception
			Return "Error:" & exx.Message

		End Try


	End Function


	Public Sub GetServices(ByVal serviceDevname As String, ByVal ServType As String, ByVal mytasknumber As Integer, ByVal dw As DWGMod.DWEntries)
		Dim objc As Object
		Try
			Dim obji As Object
			Dim ss1, ss2, ss3, ss4, ss5 As String
			Dim xx(4) As String
			objc = GetObject("WinNT://" & serviceDevname & ",computer")

			objc.Filter = New Object() {"Service"}

			For Each obji In objc
				If obji.Class = "Service" Then

					ss1 = CStr(obji.DisplayName)

					ss2 = CStr(obji.path)
					ss3 = CStr(obji.serviceaccountname)
					ss4 = CStr(obji.status)
					' Val turns non-numeric text into 0. Codes not listed here keep their
					' numeric text.
					Select Case Val(ss4)
						Case 0
							ss4 = "Unknown"
						Case 5
							ss4 = "Continue Pending"
						Case 2
							ss4 = "Start Pending"
						Case 3
							ss4 = "Stop Pending"
						Case 4
							ss4 = "Started"
						Case 1
							ss4 = "Stopped"
					End Select

					ss5 = CStr(obji.starttype)
					' Start types other than 2, 3 and 4 are passed on as their numeric text.
					Select Case Val(ss5)
						Case 2
							ss5 = "Automatic"
						Case 4
							ss5 = "Disabled"
						Case 3
							ss5 = "Manual"
					End Select

					xx(0) = ss1
					xx(1) = ss4
					xx(2) = ss5
					xx(3) = ss3
					xx(4) = ss2

					RaiseEvent ShowData(serviceDevname, ss1, ss4, ss5, ss3, mytasknumber, dw)
				End If
			Next

		Catch ex As Exception
			RaiseEvent ShowData("ERROR", serviceDevname, ex.Message, "", "", mytasknumber, dw)
		End Try


		If Err.Number <> 0 Then
			RaiseEvent ShowData("ERROR", serviceDevname, Err.Number.ToString, "", "", mytasknumber, dw)
		End If

		objc = Nothing
	End Sub

End Class
