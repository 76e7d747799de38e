' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6): VB6-style
' Format, fixed-length strings and array copies, doing the real work.
Imports System.Globalization
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        ''' <summary>
        ''' Formats a number or a date with a VB6 format string. Dates take VB6's specifiers (m is the
        ''' month, or the minute after h; n is the minute; h is the 24-hour hour unless AM/PM is
        ''' given); numbers take the digit placeholders 0 and #, with , and . as in VB6. Numeric text
        ''' is formatted as a number.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse TypeOf Expression Is DBNull Then Return ""
            If TypeOf Expression Is String Then
                Dim number As Double
                If Double.TryParse(CStr(Expression), NumberStyles.Any, CultureInfo.CurrentCulture, number) Then
                    Expression = number
                Else
                    Return CStr(Expression)
                End If
            End If
            If Style = "" Then Return Convert.ToString(Expression, CultureInfo.CurrentCulture)
            If TypeOf Expression Is Date Then
                Return CDate(Expression).ToString(DateStyle(Style), CultureInfo.CurrentCulture)
            End If
            Return Convert.ToDecimal(Expression, CultureInfo.CurrentCulture).ToString(Style, CultureInfo.CurrentCulture)
        End Function

        Private Function DateStyle(ByVal style As String) As String
            Dim result As New StringBuilder()
            Dim twelveHour As Boolean = style.IndexOf("AM/PM", StringComparison.OrdinalIgnoreCase) >= 0
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            While i < style.Length
                Dim c As Char = Char.ToLowerInvariant(style(i))
                Dim run As Integer = 1
                While i + run < style.Length AndAlso Char.ToLowerInvariant(style(i + run)) = c AndAlso "ymdhns".IndexOf(c) >= 0
                    run += 1
                End While
                Select Case c
                    Case "y"c
                        result.Append(If(run >= 3, "yyyy", "yy"))
                    Case "d"c
                        result.Append(New String("d"c, Math.Min(run, 4)))
                    Case "m"c
                        If afterHour AndAlso run <= 2 Then
                            result.Append(New String("m"c, run))
                        Else
                            result.Append(New String("M"c, Math.Min(run, 4)))
                        End If
                    Case "n"c
                        result.Append(New String("m"c, Math.Min(run, 2)))
                    Case "h"c
                        result.Append(New String(If(twelveHour, "h"c, "H"c), Math.Min(run, 2)))
                    Case "s"c
                        result.Append(New String("s"c, Math.Min(run, 2)))
                    Case "a"c
                        If String.Compare(style, i, "AM/PM", 0, 5, StringComparison.OrdinalIgnoreCase) = 0 Then
                            result.Append("tt")
                            run = 5
                        Else
                            result.Append("\a")
                        End If
                    Case Else
                        result.Append("\"c).Append(style(i))
                End Select
                If c = "h"c Then
                    afterHour = True
                ElseIf "ymd".IndexOf(c) >= 0 Then
                    afterHour = False
                End If
                i += run
            End While
            Return result.ToString()
        End Function

        ''' <summary>
        ''' Returns a copy of the array, of the same element type and bounds.
        ''' </summary>
        Public Function CopyArray(ByVal SourceArray As Array) As Array
            If SourceArray Is Nothing Then Return Nothing
            Return CType(SourceArray.Clone(), Array)
        End Function

    End Module

    ''' <summary>
    ''' A string that always holds exactly its fixed length: shorter values are padded with spaces,
    ''' longer ones cut.
    ''' </summary>
    Public Class FixedLengthString
        Private ReadOnly m_length As Integer
        Private m_value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_length = MaxChars
            m_value = New String(" "c, MaxChars)
        End Sub

        Public Property Value() As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                m_value = If(value.Length >= m_length, value.Substring(0, m_length), value.PadRight(m_length))
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_value
        End Function
    End Class

End Namespace
