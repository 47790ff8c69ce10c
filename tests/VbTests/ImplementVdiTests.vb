Imports System.Data.SqlTypes

Public Class ImplementVdiTests

    <Fact>
    Public Sub StartsTheProgramWithItsTwelveArgumentsAndReturnsItsExitCode()
        ' Each run gets its own GUID-named temp folder, so runs never share args.txt or the
        ' script.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim outFile As String = Path.Combine(dir, "args.txt")
        Dim script As String = Path.Combine(dir, "echo args.sh")
        ' The script name has a space in it. The script writes each argument it receives on its
        ' own line into args.txt and exits with 7, which the test expects back as the function's
        ' result.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "printf '%s\n' ""$@"" > '" & outFile & "'" & vbLf & "exit 7" & vbLf)
        ' Without the execute bit the shell script could not be started as a program.
        Process.Start("chmod", "+x """ & script & """").WaitForExit()

        ' The arguments hold spaces, single and double quotes and backslashes, so the comparison
        ' below checks that each one reaches the program as one unchanged argument.
        Dim args As String() = {"Server=127.0.0.1,1433;User ID=sa", "127.0.0.1", "5000", "My DB", "dev 1",
                                "WITH MOVE 'a' TO N'C:\data\x.mdf'", "0", "1", "1", "0", "secret ""pw""", "1024"}
        Dim result As SqlInt32 = CLR_VDI_PRIVOVIO.UserDefinedFunctions.IMPLEMENTVDI(script, args(0), args(1), args(2), args(3), args(4),
                                                                    args(5), args(6), args(7), args(8), args(9), args(10), args(11))

        Assert.Equal(7, result.Value)
        ' TrimEnd drops the newline after the last argument, so splitting on LF gives exactly
        ' twelve entries in their order.
        Assert.Equal(args, File.ReadAllText(outFile).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf))
    End Sub

    <Fact>
    Public Sub AProgramThatCannotStartFailsWithItsOwnError()
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "REMOTEDBAVE.exe")
        ' The argument values do not matter here because the program is never started.
        Dim args As SqlString() = Enumerable.Repeat(New SqlString("1"), 12).ToArray()

        ' The exact type is required, so the Win32Exception from the failed start must come out as
        ' is, not wrapped or turned into an exit code.
        Assert.IsType(Of ComponentModel.Win32Exception)(Record.Exception(Sub() CLR_VDI_PRIVOVIO.UserDefinedFunctions.IMPLEMENTVDI(missing,
            args(0), args(1), args(2), args(3), args(4), args(5), args(6), args(7), args(8), args(9), args(10), args(11))))
    End Sub

End Class
