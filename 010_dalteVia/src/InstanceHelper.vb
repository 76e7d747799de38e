''' <summary>
''' Remembers, for the whole process, the SQL Server instance name found for each server. The key is
''' the server address followed by its port suffix (",1435"), or the address alone; a server with no
''' instance recorded gives "".
''' </summary>
Public NotInheritable Class InstanceHelper

    Private Shared ReadOnly mInstances As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Private Sub New()
    End Sub

    Public Shared Function GetInstanceName(ByVal ServerKey As String) As String
        Dim sName As String = Nothing
        SyncLock mInstances
            If ServerKey IsNot Nothing AndAlso mInstances.TryGetValue(ServerKey, sName) Then
                Return sName
            End If
        End SyncLock
        Return ""
    End Function

    Public Shared Sub SetInstanceName(ByVal ServerKey As String, ByVal InstanceName As String)
        If ServerKey Is Nothing Then Exit Sub
        SyncLock mInstances
            If String.IsNullOrEmpty(InstanceName) Then
                mInstances.Remove(ServerKey)
            Else
                mInstances(ServerKey) = InstanceName
            End If
        End SyncLock
    End Sub

End Class
