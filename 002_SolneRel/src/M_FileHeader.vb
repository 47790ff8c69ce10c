Imports System.BitConverter
Imports System.Text

Module M_FileHeader
    ''' <summary>
    ''' Holds the values read back from a backup header by ReadGSBHEADER and the values passed to
    ''' WriteFileWithHeader for writing. IS_GSB and Lenght are set only by the reader; Lenght is the
    ''' number of header bytes that come before the payload.
    ''' </summary>
    Public Structure GSBFILEHEADER
        Dim SNN As Integer
        Dim IS_GSB As Boolean
        Dim GSBVERSION As Version
        Dim DBNAME As String
        Dim SERVER As String
        Dim AUTOMODE_ID As Integer
        Dim FULL As Boolean
        Dim CREATEDATE As Date
        Dim ISAES As Boolean
        Dim ISZIPPED As Boolean
        Dim Serverversion As String
        Dim Lenght As Long
    End Structure


    ''' <summary>
    ''' Input for BuildTELHEADERBYTE; IS_TEL is not part of the serialized bytes.
    ''' </summary>
    Public Structure TELFILEHEADER
        Dim FHDatum As Date
        Dim FHOV As String
        Dim FHIP As String
        Dim FHPRO As String
        Dim FHPC As String
        Dim FHLO As String
        Dim FHSN As String
        Dim IS_TEL As Boolean
    End Structure


    ''' <summary>
    ''' Prepends the serialized header to sSource. It copies the header and the file content into a
    ''' GUID-named .tmp file in Z_ServerDirSource, then deletes sSource and moves the temp file into
    ''' its place. Returns True on success. On any exception it closes both streams, removes the
    ''' temp file and returns False; this includes a Nothing string field in FH, which makes header
    ''' building throw. sSource stays as it was unless the failure happens after its deletion.
    ''' </summary>
    Public Function WriteFileWithHeader(ByVal sSource As String, ByVal FH As GSBFILEHEADER) As Boolean
        Dim oFileStream As System.IO.FileStream
        Dim oFileStreamSRC As System.IO.FileStream
        Dim lBufferSize As Long = 4096
        Dim fSource As System.IO.FileStream
        Dim FHBytes() As Byte
        ' Z_ServerDirSource must be set before the call; the GUID name keeps concurrent calls from
        ' sharing a temp file.
        Dim tmpFile As String = System.IO.Path.Combine(Z_ServerDirSource, System.Guid.NewGuid.ToString() & ".tmp")
        Dim lBytesRead As Long

        Try

            ' Header bytes are built before any file is opened, so a failure while building the
            ' header touches no file.
            FHBytes = BuildGSBHEADERBYTE(FH)
            oFileStreamSRC = New System.IO.FileStream(sSource, System.IO.FileMode.Open)
            oFileStream = New System.IO.FileStream(tmpFile, IO.FileMode.Create)

            Dim bBuffer() As Byte
            ' VB upper bounds are inclusive, so this allocates 4097 bytes, enough for each
            ' 4096-byte read.
            ReDim bBuffer(lBufferSize)
            Dim lFileSize As Long = oFileStreamSRC.Length
            Dim lBytesWrite As Long = 0


            ' The header goes first so that ReadGSBHEADER finds it at offset 0.
            oFileStream.Write(FHBytes, 0, FHBytes.GetUpperBound(0) + 1)
            ' Copies full blocks while more than one block remains. For a 10000-byte source the
            ' loop runs twice (0 and 4096 are below 5904, 8192 is not), leaving 1808 bytes for the
            ' tail read. An empty source skips the loop and produces a file that holds only the
            ' header.
            Do While lBytesWrite < lFileSize - lBufferSize
                lBytesRead = oFileStreamSRC.Read(bBuffer, 0, lBufferSize)
                oFileStream.Write(bBuffer, 0, lBufferSize)
                lBytesWrite = lBytesWrite + lBytesRead
            Loop

            ' The tail buffer is sized from the remaining byte count, and only lBytesRead bytes of
            ' it are written.
            ReDim bBuffer(lFileSize - lBytesWrite)
            lBytesRead = oFileStreamSRC.Read(bBuffer, 0, lFileSize - lBytesWrite)
            oFileStream.Write(bBuffer, 0, lBytesRead)


            ' Both streams must be closed before the source can be deleted and the temp file moved
            ' over it.
            oFileStream.Close()
            oFileStreamSRC.Close()

            If System.IO.File.Exists(tmpFile) Then
                If System.IO.File.Exists(sSource) = True Then
                    System.IO.File.Delete(sSource)
                End If
                System.IO.File.Move(tmpFile, sSource)
            End If
            ' Move normally consumes the temp file, so this only handles the case where it still
            ' exists. Any error here is ignored and success is still reported.
            Try
                If System.IO.File.Exists(tmpFile) = True Then System.IO.File.Delete(tmpFile)
            Catch
            End Try

            Return True

        Catch e As Exception
            ' Each close and dispose sits in its own Try, so a stream that was never opened (still
            ' Nothing) does not stop the remaining cleanup.
            Try
                oFileStream.Close()

            Catch
            End Try
            Try
                oFileStream.Dispose()

            Catch
            End Try
            Try
                oFileStreamSRC.Close()
            Catch
            End Try
            Try
                oFileStreamSRC.Dispose()
            Catch
            End Try
            Try
                If System.IO.File.Exists(tmpFile) Then System.IO.File.Delete(tmpFile)
            Catch

            End Try
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Strips the header from sSource in place. ReadGSBHEADER supplies the header length, the
    ''' stream skips that many bytes, and the rest is copied to a temp file that replaces sSource.
    ''' Returns False without touching the file if the magic text is not found, and also on any
    ''' exception.
    ''' </summary>
    Public Function WriteFileLessHeader(ByVal sSource As String) As Boolean
        Dim oFileStream As System.IO.FileStream
        Dim oFileStreamSRC As System.IO.FileStream
        Dim lBufferSize As Long = 4096

        Dim tmpFile As String = System.IO.Path.Combine(Z_ServerDirSource, System.Guid.NewGuid.ToString() & ".tmp")
        Dim lBytesRead As Long
        Dim mGF As GSBFILEHEADER
        Dim bx() As Byte
        Try
            mGF = ReadGSBHEADER(sSource)
            ' Files that ReadGSBHEADER rejects, including those it could not parse, are left
            ' untouched.
            If mGF.IS_GSB = False Then Return False

            oFileStreamSRC = New System.IO.FileStream(sSource, System.IO.FileMode.Open)
            oFileStream = New System.IO.FileStream(tmpFile, IO.FileMode.Create)

            Dim bBuffer() As Byte
            ReDim bBuffer(lBufferSize)
            ' Reads the header bytes so that the stream is positioned at the first payload byte.
            ReDim bx(mGF.Lenght)
            oFileStreamSRC.Read(bx, 0, mGF.Lenght)

            ' The payload size excludes the header. For example, a 5073-byte file with a 73-byte
            ' header yields 5000 bytes to copy: one full 4096-byte block and a 904-byte tail.
            Dim lFileSize As Long = oFileStreamSRC.Length - mGF.Lenght
            Dim lBytesWrite As Long = 0


            Do While lBytesWrite < lFileSize - lBufferSize
                lBytesRead = oFileStreamSRC.Read(bBuffer, 0, lBufferSize)
                oFileStream.Write(bBuffer, 0, lBufferSize)
                lBytesWrite = lBytesWrite + lBytesRead
            Loop

            ReDim bBuffer(lFileSize - lBytesWrite)
            lBytesRead = oFileStreamSRC.Read(bBuffer, 0, lFileSize - lBytesWrite)
            oFileStream.Write(bBuffer, 0, lBytesRead)


            oFileStream.Close()
            oFileStreamSRC.Close()

            ' Same delete-then-move replacement step as in WriteFileWithHeader.
            If System.IO.File.Exists(tmpFile) Then
                If System.IO.File.Exists(sSource) = True Then
                    System.IO.File.Delete(sSource)
                End If
                System.IO.File.Move(tmpFile, sSource)
            End If
            Try
                If System.IO.File.Exists(tmpFile) = True Then System.IO.File.Delete(tmpFile)
            Catch
            End Try


            Return True

        Catch e As Exception
            Try
                oFileStream.Close()
            Catch
            End Try
            Try
                oFileStream.Dispose()
            Catch
            End Try
            Try
                oFileStreamSRC.Close()
            Catch
            End Try
            Try
                oFileStreamSRC.Dispose()
            Catch
            End Try
            Try
                If System.IO.File.Exists(tmpFile) Then System.IO.File.Delete(tmpFile)
            Catch
            End Try

            Return False

        End Try

    End Function
    ''' <summary>
    ''' Serializes a TELFILEHEADER with the same append pattern as BuildGSBHEADERBYTE. It writes a
    ''' length-prefixed magic text, then the date as an 8-byte OLE Automation double, then
    ''' length-prefixed UTF-8 strings in the order of the calls below.
    ''' </summary>
    Private Function BuildTELHEADERBYTE(ByVal FileHeader As TELFILEHEADER) As Byte()
        Dim tmp, bRes As Byte()
        Dim iIndex As Integer = 0
        Dim i As Integer = 0

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte("TEL-DBSAVE FILE")
        bRes = tmp
        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(FileHeader.FHDatum.ToOADate)
        ' Every field is appended the same way: iIndex is the current length, the array grows by
        ' tmp's length, and tmp is copied to the end. With the 19-byte magic block (upper bound
        ' 18) and an 8-byte tmp, ReDim gives upper bound 26, which is 27 bytes, and the copy
        ' starts at index 19.
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHOV)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHIP)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHIP)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHPRO)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHPC)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHLO)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.FHSN)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        Return bRes
    End Function
    ''' <summary>
    ''' Serializes the GSB header in exactly the order ReadGSBHEADER reads it. The order is: magic
    ''' text, four Int32 version parts, the three 1-byte flags ISAES, ISZIPPED and FULL, Int32
    ''' AUTOMODE_ID, then DBNAME, SERVER and Serverversion as length-prefixed UTF-8. CREATEDATE
    ''' follows as an Int64 from ToBinary, and the serial number comes last. Any change to order or
    ''' sizes must be mirrored in ReadGSBHEADER, or Lenght and every later field will be misread.
    ''' </summary>
    Private Function BuildGSBHEADERBYTE(ByVal FileHeader As GSBFILEHEADER) As Byte()
        Dim tmp, bRes As Byte()
        Dim iIndex As Integer = 0
        Dim i As Integer = 0

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte("GSB-DBSAVE BACKUP FILE")
        bRes = tmp
        If tmp IsNot Nothing Then tmp = Nothing
        ' The version written is the running application's version, not FileHeader.GSBVERSION.
        tmp = GetBytes(My.Application.Info.Version.Major)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(My.Application.Info.Version.Minor)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(My.Application.Info.Version.Build)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(My.Application.Info.Version.Revision)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        ' BitConverter.GetBytes on a Boolean yields one byte, which matches the 1-byte reads in
        ' ReadGSBHEADER.
        tmp = GetBytes(FileHeader.ISAES)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(FileHeader.ISZIPPED)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(FileHeader.FULL)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GetBytes(FileHeader.AUTOMODE_ID)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.DBNAME)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.SERVER)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        If tmp IsNot Nothing Then tmp = Nothing
        tmp = GSBStringtoByte(FileHeader.Serverversion)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)


        If tmp IsNot Nothing Then tmp = Nothing
        ' ToBinary keeps the DateTimeKind, so FromBinary in the reader restores both the ticks and
        ' the kind.
        tmp = GetBytes(FileHeader.CREATEDATE.ToBinary)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        If tmp IsNot Nothing Then tmp = Nothing
        ' The serial number comes from M_Dbfunction.DB_CONN.SN_NR rather than FileHeader.SNN; the
        ' reader takes 4 bytes for it.
        tmp = GetBytes(M_Dbfunction.DB_CONN.SN_NR)
        iIndex = bRes.GetUpperBound(0) + 1
        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        System.Array.Copy(tmp, 0, bRes, iIndex, tmp.GetUpperBound(0) + 1)

        Return bRes
    End Function

    ''' <summary>
    ''' Parses the header at the start of FileName into a GSBFILEHEADER. IS_GSB is True only when
    ''' the first string, trimmed and upper-cased, equals the magic text and no later read throws.
    ''' Parsing continues even when the magic text does not match. Lenght becomes the stream
    ''' position after the last field, which is the header size WriteFileLessHeader relies on.
    ''' </summary>
    Public Function ReadGSBHEADER(ByVal FileName As String) As GSBFILEHEADER
        Dim mGSBFileHeader As New GSBFILEHEADER
        Dim fs As System.IO.FileStream
        Dim tmp As Byte()
        Dim tString As String
        mGSBFileHeader.IS_GSB = False
        Dim StringSize As Integer = 0
        Dim FileHeaderStart As Long
        Dim VERMAJOR As Integer = 0
        Dim VERMINOR As Integer = 0
        Dim VERBUILD As Integer = 0
        Dim VERREVISION As Integer = 0
        Dim VER As New Version
        Try

            ' The file is opened read-only with FileShare.Read, so other readers are not blocked.
            fs = New System.IO.FileStream(FileName, System.IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)

            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            ' The prefix stores the byte count minus one (see GSBStringtoByte), hence the
            ' StringSize + 1 reads below.
            StringSize = ToInt32(tmp, 0)

            ReDim tmp(StringSize)
            fs.Read(tmp, 0, StringSize + 1)
            tString = GSBByteToString(tmp)

            If tString.Trim.ToUpper = "GSB-DBSAVE BACKUP FILE" Then
                mGSBFileHeader.IS_GSB = True
            End If
            'VERSION
            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            VERMAJOR = ToInt32(tmp, 0)

            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            VERMINOR = ToInt32(tmp, 0)

            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            VERBUILD = ToInt32(tmp, 0)

            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            VERREVISION = ToInt32(tmp, 0)

            mGSBFileHeader.GSBVERSION = New Version(VERMAJOR, VERMINOR, VERBUILD, VERREVISION)

            ' Three single-byte booleans follow the version.
            ReDim tmp(0)
            fs.Read(tmp, 0, 1)
            mGSBFileHeader.ISAES = ToBoolean(tmp, 0)


            ReDim tmp(0)
            fs.Read(tmp, 0, 1)
            mGSBFileHeader.ISZIPPED = ToBoolean(tmp, 0)


            ReDim tmp(0)
            fs.Read(tmp, 0, 1)
            mGSBFileHeader.FULL = ToBoolean(tmp, 0)

            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            mGSBFileHeader.AUTOMODE_ID = ToInt32(tmp, 0)

            tmp = New Byte(3) {}
            fs.Read(tmp, 0, 4)
            StringSize = ToInt32(tmp, 0)

            ReDim tmp(StringSize)
            fs.Read(tmp, 0, StringSize + 1)
            mGSBFileHeader.DBNAME = GSBByteToString(tmp)

            tmp = New Byte(3) {}
            fs.Read(tmp, 0, 4)
            StringSize = ToInt32(tmp, 0)

            ReDim tmp(StringSize)
            fs.Read(tmp, 0, StringSize + 1)
            mGSBFileHeader.SERVER = GSBByteToString(tmp)

            tmp = New Byte(3) {}
            fs.Read(tmp, 0, 4)
            StringSize = ToInt32(tmp, 0)

            ReDim tmp(StringSize)
            fs.Read(tmp, 0, StringSize + 1)
            mGSBFileHeader.Serverversion = GSBByteToString(tmp)

            ReDim tmp(7)
            fs.Read(tmp, 0, 8)
            mGSBFileHeader.CREATEDATE = DateTime.FromBinary(ToInt64(tmp, 0))


            ReDim tmp(3)
            fs.Read(tmp, 0, 4)
            mGSBFileHeader.SNN = ToInt32(tmp, 0)


            ' With all three strings empty, the header occupies 73 bytes: 26 for the magic text,
            ' 16 for the version, 3 for the flags, 4 for AUTOMODE_ID, 4 for each empty string, 8
            ' for the date and 4 for the serial number.
            FileHeaderStart = fs.Position

            mGSBFileHeader.Lenght = FileHeaderStart


        Catch ex As Exception
            ' Any failure marks the result as not GSB; this covers a missing file, a truncated
            ' header or a garbage length prefix from a non-GSB file. Fields read before the
            ' failure stay filled.
            mGSBFileHeader.IS_GSB = False
        Finally
            ' fs is Nothing if the open itself failed, hence the check.
            If fs IsNot Nothing Then fs.Close()

        End Try
        Return mGSBFileHeader
    End Function
    'String  ----> Byte
    Private Function GSBStringtoByte(ByVal Value As String) As Byte()
        ' Returns a 4-byte Int32 prefix holding the UTF-8 byte count minus one, followed by the
        ' bytes themselves. "abc" gives prefix 2 and 7 bytes in all. An empty string gives prefix
        ' -1 and just the 4 prefix bytes, which the reader turns back into an empty array. A
        ' Nothing value makes Encoding.GetBytes throw ArgumentNullException.
        Dim bRes, tmp As Byte()

        tmp = Encoding.UTF8.GetBytes(Value)


        bRes = GetBytes(tmp.GetUpperBound(0))

        ReDim Preserve bRes(bRes.GetUpperBound(0) + tmp.GetUpperBound(0) + 1)
        ' Offset 4 skips the Int32 prefix.
        System.Array.Copy(tmp, 0, bRes, 4, tmp.GetUpperBound(0) + 1)
        Return bRes
    End Function
    'Byte  ----> String
    Private Function GSBByteToString(ByVal Value() As Byte) As String
        ' Decodes the whole array as UTF-8, so callers must pass exactly the string's bytes
        ' without the prefix.
        Dim en As New System.Text.UTF8Encoding
        Return en.GetString(Value)
    End Function
End Module
