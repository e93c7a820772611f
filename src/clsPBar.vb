' Holds an optional ProgressBar and forwards Minimum, Maximum and Value to it; each setter does
' nothing until a bar is assigned.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows.Forms

Public Class clsPBar
	Private pbar As ProgressBar

	Friend WriteOnly Property ProgressBar() As ProgressBar
		Set(ByVal Value As ProgressBar)
			Me.pbar = Value
		End Set
	End Property
	Friend WriteOnly Property Minimum() As Integer
		Set(ByVal Value As Integer)
			If Not Me.pbar Is Nothing Then
				Me.pbar.Minimum = Value
			End If
		End Set
	End Property
	Friend WriteOnly Property Maximum() As Integer
		Set(ByVal Value As Integer)
			If Not Me.pbar Is Nothing Then
				Me.pbar.Maximum = Value
			End If
		End Set
	End Property
	Friend WriteOnly Property Value() As Integer
		Set(ByVal Value As Integer)
			If Not Me.pbar Is Nothing Then
				' ProgressBar rejects a Value outside Minimum..Maximum, so set the range first.
				Me.pbar.Value = Value
			End If
		End Set
	End Property

End Class
