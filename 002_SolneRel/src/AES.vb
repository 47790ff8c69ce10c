Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Ionic.Zip

''' <summary>
''' Packing of backup files: ZIP and AES, each step in place on the same path, and the
''' encrypted password that REMOTEDBAVE receives.
''' </summary>
Module AES
    ''' <summary>
    ''' Password for EncryptFile, set by READCONN from the prefix and the serial of slot SN_NR.
    ''' </summary>
    Public AESPW As String = ""

    ''' <summary>
    ''' Replaces the file with a ZIP archive holding it under its own name.
    ''' </summary>
    Public Sub ZipDBFile(ByVal sFile As String)
        Dim tmpFile As String = Path.Combine(Path.GetDirectoryName(sFile), Guid.NewGuid.ToString & ".tmp")
        Using MyZip As New ZipFile()
            MyZip.UseZip64WhenSaving = Zip64Option.AsNecessary
            MyZip.AddFile(sFile, "")
            MyZip.Save(tmpFile)
        End Using
        File.Delete(sFile)
        File.Move(tmpFile, sFile)
    End Sub

    ''' <summary>
    ''' Replaces a ZIP archive made by ZipDBFile with the file it holds.
    ''' </summary>
    Public Sub UnZipDBFile(ByVal sFile As String)
        Dim tmpFile As String = Path.Combine(Path.GetDirectoryName(sFile), Guid.NewGuid.ToString & ".tmp")
        Using MyZip As ZipFile = ZipFile.Read(sFile), Target As New FileStream(tmpFile, FileMode.Create)
            MyZip.Entries.First.Extract(Target)
        End Using
        File.Delete(sFile)
        File.Move(tmpFile, sFile)
    End Sub

    ''' <summary>
    ''' Encrypts the file with AESPW. The result goes to sTarget, or back to sFile when sTarget is
    ''' empty; either way sFile itself is gone afterwards. With f the status bar of Form1 shows
    ''' the bytes done.
    ''' </summary>
    Public Sub EncryptFile(ByVal sFile As String, Optional ByVal sTarget As String = "", Optional ByVal f As Form1 = Nothing)
        Dim tmpFile As String = Path.Combine(Path.GetDirectoryName(sFile), Guid.NewGuid.ToString & ".tmp")
        Dim Salt(15) As Byte
        RandomNumberGenerator.Create().GetBytes(Salt)
        Using Algorithm As RijndaelManaged = CreateAlgorithm(AESPW, Salt), Source As New FileStream(sFile, FileMode.Open, FileAccess.Read), Target As New FileStream(tmpFile, FileMode.Create)
            Target.Write(Salt, 0, Salt.Length)
            Using CipherData As New CryptoStream(Target, Algorithm.CreateEncryptor(), CryptoStreamMode.Write)
                CopyStream(Source, CipherData, f, sFile)
            End Using
        End Using
        File.Delete(sFile)
        File.Move(tmpFile, IIf(sTarget = "", sFile, sTarget))
    End Sub

    ''' <summary>
    ''' Decrypts in place a file that EncryptFile wrote. snn is the serial slot from the file's
    ''' header: the password is built from SN_snn the same way READCONN builds AESPW.
    ''' </summary>
    Public Sub DecryptFile(ByVal sFile As String, ByVal snn As Integer)
        Dim tmpFile As String = Path.Combine(Path.GetDirectoryName(sFile), Guid.NewGuid.ToString & ".tmp")
        Dim SN As String = CStr(REG_GetValue(RegLoc.HKEY_LOCAL_MACHINE, Keyfirst & "OPTIONEN", "SN_" & snn.ToString.Trim, "")).Trim
        Dim Salt(15) As Byte
        Try
            Using Source As New FileStream(sFile, FileMode.Open, FileAccess.Read), Target As New FileStream(tmpFile, FileMode.Create)
                Source.Read(Salt, 0, Salt.Length)
                Using Algorithm As RijndaelManaged = CreateAlgorithm(Left("AES_PASSWORD_PREFIX" & SN, 40), Salt), CipherData As New CryptoStream(Source, Algorithm.CreateDecryptor(), CryptoStreamMode.Read)
                    CopyStream(CipherData, Target, Nothing, sFile)
                End Using
            End Using
        Catch
            ' A wrong serial fails on the padding at the end; the file stays as it was.
            File.Delete(tmpFile)
            Throw
        End Try
        File.Delete(sFile)
        File.Move(tmpFile, sFile)
    End Sub

    ''' <summary>
    ''' Encrypts a password for REMOTEDBAVE, the inverse of its Decrypt_String: the key is the MD5
    ''' of the key text, and the 16-byte IV goes in front of the data, all in Base64.
    ''' </summary>
    Public Function Encrypt_String(ByVal sText As String) As String
        Using Provider As New MD5CryptoServiceProvider, Algorithm As New RijndaelManaged, Crypto As New MemoryStream
            Algorithm.Key = Provider.ComputeHash(UTF8Encoding.UTF8.GetBytes("<DECRYPTION_KEY>"))
            Algorithm.GenerateIV()
            Crypto.Write(Algorithm.IV, 0, Algorithm.IV.Length)
            Using CipherData As New CryptoStream(Crypto, Algorithm.CreateEncryptor(), CryptoStreamMode.Write)
                Dim Data() As Byte = UTF8Encoding.UTF8.GetBytes(sText)
                CipherData.Write(Data, 0, Data.Length)
            End Using
            Return Convert.ToBase64String(Crypto.ToArray)
        End Using
    End Function

    ' Key and IV come from the password and the salt that leads the encrypted file.
    Private Function CreateAlgorithm(ByVal Password As String, ByVal Salt() As Byte) As RijndaelManaged
        Dim Algorithm As New RijndaelManaged
        Using KeyBytes As New Rfc2898DeriveBytes(Password, Salt, 1000)
            Algorithm.Key = KeyBytes.GetBytes(32)
            Algorithm.IV = KeyBytes.GetBytes(16)
        End Using
        Return Algorithm
    End Function

    Private Sub CopyStream(ByVal Source As Stream, ByVal Target As Stream, ByVal f As Form1, ByVal sFile As String)
        Dim bBuffer(65535) As Byte
        Dim lBytesRead As Integer
        Dim lBytesDone As Long = 0
        Do
            lBytesRead = Source.Read(bBuffer, 0, bBuffer.Length)
            If lBytesRead = 0 Then Exit Do
            Target.Write(bBuffer, 0, lBytesRead)
            lBytesDone += lBytesRead
            If f IsNot Nothing Then
                ' Same bar and text that the caller prepared; a size beyond Integer is ignored.
                Try
                    f.ToolStripProgressBar2.Value = Math.Min(lBytesDone, f.ToolStripProgressBar2.Maximum)
                    f.ToolStripStatusLabel2.Text = " " & GetFileSizeStrFromBytes(lBytesDone) & IIf(Lang = 0, " von ", " of ") & GetFileSizeStr(sFile) & IIf(Lang = 0, " abgeschlossen", " done")
                    f.Update()
                Catch
                End Try
            End If
        Loop
    End Sub
End Module
