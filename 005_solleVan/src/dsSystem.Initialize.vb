Option Strict Off
Option Explicit On

Partial Public Class dsSystem

	''' <summary>
	''' The start of every constructor: the system's own connection and a default environment, which
	''' the constructors that take an environment replace. The other collections are created when
	''' first read.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mobjMyConnection = New clsMyConnection
		mobjMyEnvironment = New dsEnvironment
		msSystemName = ""
		msTCPIPAddress = ""
		msUserID = ""
		msPassword = ""
	End Sub

End Class
