' Holds one end-of-line character entry as a numeric value and a text description;
' dsEndOfLineChars.GetData fills both.
Option Strict Off
Option Explicit On

<System.Runtime.InteropServices.ProgId("dsEndOfLineChar_NET.dsEndOfLineChar")> Public Class dsEndOfLineChar
	'local variable(s) to hold property value(s)
	Private mvarNumericValue As Integer 'local copy
	''' <summary>
	''' Trimmed EndOfLineText. It also serves as this entry's key in dsEndOfLineChars, so it is
	''' never blank there.
	''' </summary>
	Private mvarDescription As String 'local copy


	Public Property Description() As String
		Get
			Description = mvarDescription
		End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
	End Property

    Public Property NumericValue() As Integer
        Get
            NumericValue = mvarNumericValue
        End Get
        Set(ByVal Value As Integer)
            mvarNumericValue = Value
        End Set
    End Property


    Private Sub Class_Initialize_Renamed()
    End Sub

    Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    Private Sub Class_Terminate_Renamed()
    End Sub
End Class
