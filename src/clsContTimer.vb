Option Explicit On
Option Strict On
Option Compare Binary

Public Class clsContTimer
	Private tmo As TimerOperationKind
	''' <summary>
	''' -1 is the initial state, 0 means disabled and 1 means restored. Repeated Disable calls
	''' are ignored, so the saved operation is never overwritten with MailNon. Restore and
	''' Restore2 act only after a Disable, so a fresh instance never writes its unset operation.
	''' </summary>
	Private edflag As Integer = -1

	Friend Sub Disable()
		Select Case Me.edflag
			Case -1, 1
				tmo = TimerOperation2
				TimerOperation2 = TimerOperationKind.MailNon
				Me.edflag = 0
		End Select
	End Sub

	Friend Sub Restore()
		Select Case Me.edflag
			Case 0
				TimerOperation2 = tmo
				' Restore2 does the same without resetting AutoTime.
				AutoTime = Now
				Me.edflag = 1
		End Select
	End Sub
	Friend Sub Restore2()
		Select Case Me.edflag
			Case 0
				TimerOperation2 = tmo
				Me.edflag = 1
		End Select
	End Sub
End Class
