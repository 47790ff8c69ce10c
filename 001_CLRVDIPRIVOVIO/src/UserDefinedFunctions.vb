Imports System
Imports System.Data.Sql
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports Microsoft.SqlServer.Server

Public Class UserDefinedFunctions

    ''' <summary>
    ''' Runs the program at vdiPath with the other twelve values as arguments. It waits for the
    ''' program to exit and returns its exit code. Every value except WITHS is trimmed on both
    ''' sides; WITHS keeps its leading spaces because only TrimEnd is applied.
    ''' </summary>
    <SqlFunction(DataAccess:=DataAccessKind.Read)> _
    Public Shared Function IMPLEMENTVDI(ByVal vdiPath As SqlString, ByVal CONSTR As SqlString, _
    ByVal IP As SqlString, ByVal PORT As SqlString, ByVal DB As SqlString, _
    ByVal VD As SqlString, ByVal WITHS As SqlString, ByVal RESTORE As SqlString, _
    ByVal MANUELL As SqlString, ByVal FULL As SqlString, ByVal RECOVERY As SqlString, _
    ByVal WWW As SqlString, ByVal SIZE As SqlString) As SqlInt32

        Dim vdilogin As String = ""
        Dim vdilogin1 As String = ""

        Dim pId As Integer

        Dim iResult As SqlInt32
        Try
            vdilogin1 = CStr(CONSTR).Trim
            vdilogin = QuoteArgument(vdilogin1) & " " & QuoteArgument(CStr(IP).Trim) & " " & QuoteArgument(CStr(PORT).Trim) & " " _
            & QuoteArgument(CStr(DB).Trim) & " " & QuoteArgument(CStr(VD).Trim) & " " _
            & QuoteArgument(CStr(WITHS).TrimEnd()) & " " & QuoteArgument(CStr(RESTORE).Trim) & " " _
            & QuoteArgument(CStr(MANUELL).Trim) & " " & QuoteArgument(CStr(FULL).Trim) & " " & QuoteArgument(CStr(RECOVERY).Trim) & " " & QuoteArgument(CStr(WWW).Trim) & " " & QuoteArgument(CStr(SIZE).Trim)

            Dim vdiProcess As Process = Process.Start(CStr(vdiPath).Trim, vdilogin)
            pId = vdiProcess.Id
            vdiProcess.WaitForExit()

            ' -1 remains the result only if HasExited reports false after the wait.
            Dim exitCode As Integer = -1

            If (vdiProcess.HasExited = True) Then
                exitCode = vdiProcess.ExitCode
            End If
            iResult = exitCode


        Catch ex As Exception
            ' When a pipe exists, the error reaches the caller as a severity 11 RAISERROR, and
            ' iResult is returned never assigned, as its default Null.
            Dim pip As SqlPipe = SqlContext.Pipe
            ' A user-defined function has no pipe: there the error goes back as the function's own.
            If pip Is Nothing Then Throw
            Dim sqlcomm As SqlCommand = New SqlCommand("RAISERROR ( @msg, 11, 1)")
            sqlcomm.Parameters.AddWithValue("@msg", ex.Message)
            pip.ExecuteAndSend(sqlcomm)
        End Try

        Return iResult
    End Function

    ''' <summary>
    ''' Wraps a value in double quotes so that spaces survive command-line splitting. Backslashes
    ''' are counted and doubled only when a quote follows them. For example, a\"b becomes "a\\\"b"
    ''' and a\ becomes "a\\".
    ''' </summary>
    Private Shared Function QuoteArgument(ByVal value As String) As String
        Dim sb As New System.Text.StringBuilder()
        sb.Append(""""c)
        Dim backslashes As Integer = 0
        For Each c As Char In value
            If c = "\"c Then
                backslashes += 1
            ElseIf c = """"c Then
                ' Each pending backslash is doubled, plus one more to escape the quote itself.
                sb.Append("\"c, backslashes * 2 + 1)
                sb.Append(""""c)
                backslashes = 0
            Else
                ' Backslashes that don't precede a quote are literal, so they are emitted
                ' unchanged.
                sb.Append("\"c, backslashes)
                sb.Append(c)
                backslashes = 0
            End If
        Next
        ' Trailing backslashes are doubled so that they can't escape the closing quote.
        sb.Append("\"c, backslashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function

End Class
