Imports System.Text
Imports System.Security.Cryptography

Module M_Functions
    Public Const CTVersion = False
    'Commerical Trial MODUS

    Public PNAME As String
    Public MNAME As String
    Public CNAME As String

    ''' <summary>
    ''' Reports whether a TCP connection over IPv4 to Host on port completes within 7 seconds. A
    ''' timeout closes the socket and returns False. A refused or failed connection surfaces as an
    ''' exception from BeginConnect or EndConnect and also returns False.
    ''' </summary>
    Public Function ISPortOpen(ByVal port As Integer, ByVal Host As String) As Boolean

        Try
            'Das ist ja wohl tiefstes Mittelalter net ?
            'http://www.vbforums.com/showthread.php?544284-Test-Con

            Dim p As New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, Net.Sockets.ProtocolType.Tcp)
            Dim result As IAsyncResult = p.BeginConnect(Host, port, Nothing, Nothing)
            Dim success As Boolean = result.AsyncWaitHandle.WaitOne(7000, True)
            If Not success Then
                p.Close()
                Return False
            Else
                p.EndConnect(result)
                p.Close()
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses inputDate with German culture conventions, so numeric dates are read day first.
    ''' NoCurrentDateDefault gives a time-only string the date part of DateTime.MinValue instead of
    ''' today's date. On failure, Nothing converts to DateTime.MinValue, so callers cannot tell a
    ''' failed parse from that value.
    ''' </summary>
    Public Function CCDATE(ByVal inputDate As String) As DateTime

        Dim MyCulture As New System.Globalization.CultureInfo("de-DE", True)
        Dim inputDateAsdate As DateTime
        Dim inputDateAsString As String = inputDate
        Try

            inputDateAsdate = DateTime.Parse(inputDateAsString, MyCulture, Globalization.DateTimeStyles.NoCurrentDateDefault)
            Return inputDateAsdate
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    'String  ----> Hash
    Public Function CreateHashPW(ByVal SecretInformation As String) As String

        ' Produces the MD5 of the UTF-8 bytes as 32 lowercase hex characters, two per byte via
        ' "x2".
        Dim EncryptService As New MD5CryptoServiceProvider()
        Dim hashValue As Byte()
        Dim i As Integer
        hashValue = EncryptService.ComputeHash(Encoding.UTF8.GetBytes(SecretInformation))
        Dim sb As New StringBuilder
        While i < hashValue.Length
            sb.Append(hashValue(i).ToString("x2"))
            i += 1
        End While
        Return sb.ToString
    End Function

    Public Function IsEmail(ByVal inputEmail As String) As Boolean
        ' Return true if inputEmail is in valid e-mail format.
        Dim b As Boolean = False
        ' Trim runs outside the Try, so a Nothing argument raises an exception instead of
        ' returning False.
        inputEmail = inputEmail.Trim()
        If inputEmail = "" Then
            Return b
        End If
        ' Accepts a local part of letters, digits, underscore, hyphen and dot. After the @ comes
        ' either bracketed numeric octets or dot-terminated labels, ending in a 2 to 4 letter
        ' top-level part or 1 to 3 digits.
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"

        Try
            b = Text.RegularExpressions.Regex.IsMatch(inputEmail, strRegex)
            Return b

        Catch
            b = False
            Return b

        End Try


    End Function
    Public Function IsNotEmail(ByVal inputEmail As String) As Boolean
        ' Return true if inputEmail is not in valid e-mail format.

        Dim b As Boolean = False
        inputEmail = inputEmail.Trim()
        ' Blank input returns False here, just as in IsEmail, so IsNotEmail is not the negation of
        ' IsEmail for empty or whitespace strings.
        If inputEmail = "" Then
            Return b
        End If
        Dim strRegex As String = "^([a-zA-Z0-9_\-\.]+)@((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([a-zA-Z0-9\-]+\.)+))([a-zA-Z]{2,4}|[0-9]{1,3})(\]?)$"

        Try
            b = Not Text.RegularExpressions.Regex.IsMatch(inputEmail, strRegex)
            Return b

        Catch
            b = False
            Return b

        End Try

    End Function
    Public Sub WaitForSeconds(ByVal Sek As Integer)
        On Error Resume Next
        ' Busy-waits on a Stopwatch, keeping the calling thread and a CPU core occupied for the
        ' whole interval; zero or negative values return at once.
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While sw.Elapsed.TotalSeconds < Sek
        End While
    End Sub
    Public Sub WaitForMinutes(ByVal Min As Integer)
        On Error Resume Next
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Min * 60 is Integer arithmetic, so 5 minutes waits 300 seconds.
        While sw.Elapsed.TotalSeconds < (Min * 60)
        End While
    End Sub


    Public Keyfirst As String
    Public KeyTest As String
    Public KeyTestAnwendung As String

    ''' <summary>
    ''' Directory where M_FileHeader creates its temporary files; it must hold a valid path before
    ''' WriteFileWithHeader or WriteFileLessHeader runs.
    ''' </summary>
    Public Z_ServerDirSource As String
    Public newform As String = ""
End Module
