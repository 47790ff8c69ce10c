''' <summary>
''' Writes an entry to the Windows event log and silently ignores any failure.
''' </summary>
Module M_EVENTS

    Public Sub WriteProt(APPNAME As String, MSG As String, TYP As EventLogEntryType)

        Try
            System.Diagnostics.EventLog.WriteEntry(APPNAME, MSG, TYP)

        Catch ex As Exception
        End Try

    End Sub


End Module
