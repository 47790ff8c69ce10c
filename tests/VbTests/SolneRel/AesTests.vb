Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

Public Class AesTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test works in its own empty folder.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Original is 100 copies of one 4096-byte random block, 409,600 bytes, and the repetition is
    ''' what lets it compress below a tenth.
    ''' </summary>
    Private ReadOnly Original As Byte()

    ' Names as Main sets them, and a settings key of its own with two serial slots; READCONN
    ' builds AESPW from slot 2.
    Public Sub New()
        Dim info As New AssemblyAttributeInfo
        PNAME = info.Product
        CNAME = info.Company
        ' Keyfirst ends in a backslash, so "OPTIONEN" can be appended directly.
        Keyfirst = "Software\SolneRelTests\" & Guid.NewGuid().ToString("N") & "\"
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_NR", "2")
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_1", "AAAA-1111-BBBB-2222-CCCC")
        REG_SetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_2", "DDDD-3333-EEEE-4444-FFFF")
        READCONN()
        Directory.CreateDirectory(Dir)
        ' The fixed seed 4 makes the block the same on every run.
        Dim rnd As New Random(4)
        Dim block(4095) As Byte
        rnd.NextBytes(block)
        Original = Enumerable.Range(0, 100).SelectMany(Function(i) block).ToArray()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' False makes the call quiet when the key is already gone.
        Registry.LocalMachine.DeleteSubKeyTree("Software\SolneRelTests", False)
        Directory.Delete(Dir, True)
    End Sub

    <Fact>
    Public Sub ZippedAndEncryptedFileComesBackUnchanged()
        Dim file As String = Path.Combine(Dir, "db__FULL__.gsb")
        IO.File.WriteAllBytes(file, Original)

        ZipDBFile(file)
        ' The 409,600 bytes must shrink below 40,960.
        Assert.True(New FileInfo(file).Length < Original.Length \ 10)
        EncryptFile(file)
        ' Once encrypted, the file name must no longer be readable anywhere in the bytes.
        Assert.DoesNotContain("db__FULL__.gsb", Encoding.ASCII.GetString(IO.File.ReadAllBytes(file)))

        ' The steps undo each other in reverse order: decrypt with the slot READCONN set (2), then
        ' unzip.
        DecryptFile(file, DB_CONN.SN_NR)
        UnZipDBFile(file)

        Assert.Equal(Original, IO.File.ReadAllBytes(file))
        ' The file is restored in place, and no side or temporary file is left in the folder.
        Assert.Equal({file}, Directory.GetFiles(Dir))
    End Sub

    <Fact>
    Public Sub EncryptedToTargetDecryptsOnlyWithTheSerialSlotItWasMadeWith()
        Dim file As String = Path.Combine(Dir, "work.gsb")
        Dim target As String = Path.Combine(Dir, "target.gsb")
        IO.File.WriteAllBytes(file, Original)

        EncryptFile(file, target)
        ' Encrypting to a target removes the source file.
        Assert.False(IO.File.Exists(file))
        Dim encrypted As Byte() = IO.File.ReadAllBytes(target)

        ' Another slot's key nearly always fails on the padding and leaves the file as it was; when
        ' the padding happens to fit, the result is still not the original.
        Dim Refused As Boolean = False
        Try
            DecryptFile(target, 1)
        Catch ex As CryptographicException
            Refused = True
        End Try
        ' A refusal must leave the target byte for byte as it was, and a padding that happens to
        ' fit must still not give the original.
        If Refused Then Assert.Equal(encrypted, IO.File.ReadAllBytes(target)) Else Assert.NotEqual(Original, IO.File.ReadAllBytes(target))
        Assert.Equal({target}, Directory.GetFiles(Dir))
        ' This puts the encrypted bytes back, since a wrong-key decrypt that was not refused has
        ' overwritten them.
        IO.File.WriteAllBytes(target, encrypted)

        DecryptFile(target, 2)
        Assert.Equal(Original, IO.File.ReadAllBytes(target))
    End Sub

    <Fact>
    Public Sub EncryptedStringIsWhatRemotedbaveDecrypts()
        ' Decrypt_String is a non-public static method of another assembly, so it is reached by
        ' reflection.
        Dim decrypt As MethodInfo = Assembly.Load("REMOTEDBAVE").GetType("REMOTEDBAVE.Module1").GetMethod("Decrypt_String", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The password mixes non-ASCII, quotes, a space and a dollar sign, and runs past one
        ' block.
        Dim password As String = "pä$s w'ord""1 and a longer tail past one block"

        Dim sent As String = Encrypt_String(password)

        ' The same password gives different output on each call, yet the other assembly's
        ' decryptor still recovers it.
        Assert.NotEqual(sent, Encrypt_String(password))
        Assert.Equal(password, decrypt.Invoke(Nothing, {sent}))
    End Sub
End Class
