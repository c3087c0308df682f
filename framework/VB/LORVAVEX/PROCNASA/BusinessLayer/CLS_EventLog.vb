Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>Writes the program's events to the system's event log.</summary>
    Public NotInheritable Class CLS_EventLog

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes a message under the source in the log, creating the source when it is missing.
        ''' False when the log cannot be written (for example, without the rights to create the source).
        ''' </summary>
        Public Shared Function WriteToEventLog(ByVal Message As String, ByVal Source As String, ByVal EntryType As EventLogEntryType, ByVal LogName As String) As Boolean
            Try
                If Not EventLog.SourceExists(Source) Then EventLog.CreateEventSource(Source, LogName)
                EventLog.WriteEntry(Source, Message, EntryType)
                Return True
            Catch ex As Exception
                Trace.WriteLine(String.Format("{0}: {1}", Source, Message))
                Return False
            End Try
        End Function

    End Class

End Namespace
