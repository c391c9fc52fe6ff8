Imports System.diagnostics


Friend Class WProcess
	Private Structure ProccessInfo

		Dim ProcessName As String
		Dim processID As Integer
		Dim ProcessUtil As Integer
	End Structure

	''' <summary>
	''' These three events are Shared, so handlers attach to the class and receive events from
	''' every instance.
	''' </summary>
	Public Shared Event ProcessStatus(ByVal Devn As String, ByVal Procname As String, ByVal IsRunning As Boolean, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
	Public Shared Event ProcessShort2(ByVal Devn As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
	Public Shared Event ProcessShort(ByVal Devn As String, ByVal Procname As String, ByVal dw As DWGMod.DWEntries)
	Public Event ProcessString2(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)
	Public Event ProcessString(ByVal Devn As String, ByVal procname As String, ByVal pid As String, ByVal Cpupcnt As String, ByVal CpuTime As String, ByVal MemUsg As String, ByVal Mods As String, ByVal mytask As Integer)

	''' <summary>
	''' CheckProc2 takes no arguments and reads these fields. Every caller uses the same fields,
	''' so set them just before each call. ShowProcs also sends this dw.
	''' </summary>
	Public Shared dev As String
	Public Shared ProcessName As String
	Public Shared Index As Integer
	Public Shared dw As DWGMod.DWEntries

	''' <summary>
	''' Names are compared without regard to case. A failure goes out as ProcessShort2 with the
	''' message in the process name, not as ProcessStatus.
	''' </summary>
	Public Sub CHeckProc(ByVal Devname As String, ByVal Procname As String, ByVal Index As Integer, ByVal dw As DWGMod.DWEntries)
		Try
			Dim pro As Process
			Dim ProcList() As Process

			ProcList = Process.GetProcesses(Devname)

			Dim del As Boolean = False

			For Each pro In ProcList
				If pro.ProcessName.ToUpper = Procname.ToUpper Then
					del = True
					Exit For
				End If
			Next

			RaiseEvent ProcessStatus(Devname, Procname, del, Index, dw)

		Catch ex As Exception
			RaiseEvent ProcessShort2(Devname, "ERROR " & ex.Message, Index, dw)
		End Try
	End Sub

	Public Overloads Shared Sub CheckProc2()
		Try
			Dim pro As Process
			Dim ProcList() As Process

			ProcList = Process.GetProcesses(dev)

			Dim del As Boolean = False

			For Each pro In ProcList
				If pro.ProcessName.ToUpper = ProcessName.ToUpper Then
					del = True
					Exit For
				End If
			Next

			RaiseEvent ProcessStatus(dev, ProcessName, del, Index, dw)

		Catch ex As Exception
			RaiseEvent ProcessShort2(dev, "ERROR " & ex.Message, Index, dw)
		End Try
	End Sub

	Public Sub ShowProcs(ByVal Devname As String)
		Try
			Dim pro As Process
			Dim ProcList() As Process


			ProcList = Process.GetProcesses(Devname)

			For Each pro In ProcList
				RaiseEvent ProcessShort(Devname, pro.ProcessName, dw)
			Next

		Catch ex As Exception

			RaiseEvent ProcessShort(Devname, "ERROR " & ex.Message, dw)
		End Try
	End Sub


	''' <summary>
	''' Results arrive only through ProcessString, and the return value is always False. The
	''' Cpupcnt slot carries privileged processor time, "N/A" where it can't be read (a remote
	''' device's processes). A failure sends one row named "ERROR" with the message in the pid slot.
	''' </summary>
	Public Function GetProcesses(ByVal DevName As String, ByVal mytask As Integer) As Boolean

		Try
			Dim pro As Process
			Dim ProcList() As Process

			ProcList = Process.GetProcesses(DevName)

			For Each pro In ProcList
				RaiseEvent ProcessString(DevName, pro.ProcessName, pro.Id.ToString, ProcTime(pro, False), ProcTime(pro, True), pro.PrivateMemorySize.ToString, "N/A", mytask)
			Next

		Catch ex As Exception
			RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", mytask)
		End Try
	End Function

	Public Function GetProcessesf(ByVal DevName As String) As Boolean

		Try
			Dim pro As Process
			Dim ProcList() As Process

			ProcList = Process.GetProcesses(DevName)

			For Each pro In ProcList
				RaiseEvent ProcessString2(DevName, pro.ProcessName, pro.Id.ToString, ProcTime(pro, False), ProcTime(pro, True), pro.PrivateMemorySize.ToString, "N/A", 0)
			Next

		Catch ex As Exception
			' Failures go out as ProcessString, so a handler on ProcessString2 alone never
			' sees them.
			RaiseEvent ProcessString(DevName, "ERROR", ex.Message, "", "", "", "", 0)
		End Try
	End Function

	Private Shared Function ProcTime(ByVal p As Process, ByVal total As Boolean) As String
		Try
			If total Then Return p.TotalProcessorTime.ToString
			Return p.PrivilegedProcessorTime.ToString
		Catch ex As Exception
			Return "N/A"
		End Try
	End Function
End Class
