''' <summary>
''' Writes a message to the local Application event log with the product name as its source,
''' returning True only when the write succeeds and False on any exception.
''' </summary>
Module modEvent_Log
    Public Function WriteIn_to_Event_Log(ByVal pMessage As String, Optional ByVal pEntryType As System.Diagnostics.EventLogEntryType = EventLogEntryType.Information, Optional ByVal pEventId As Integer = 0) As Boolean
        Dim tmpResult As Boolean = False
        Try
            Using eventLog1 = New System.Diagnostics.EventLog("Application", System.Environment.MachineName, Application.ProductName)
                eventLog1.WriteEntry(pMessage, pEntryType, pEventId)
            End Using
            tmpResult = True
        Catch ex As Exception

        End Try

        Return tmpResult
    End Function
End Module
