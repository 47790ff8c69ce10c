Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Global.LIZ_S.DBSAVELIZ_S
    ''' <summary>
    ''' Reads the licence entries lic0..licN of the lic resources (see CheckLic).
    ''' </summary>
    Public Class Serializer
        ''' <summary>
        ''' One licence: HASH is the MD5 of the key as CheckLic's CreateHash builds it, LIZCOUNT
        ''' the licence result for READCONN, LIZENZNEHMER the licensee.
        ''' </summary>
        <Serializable()>
        Public Class LIZS
            Public HASH As String
            Public LIZCOUNT As Integer
            Public LIZENZNEHMER As String
        End Class

        Public Shared Function DeSerializeObject(ByVal Data() As Byte) As Object
            Using MS As New MemoryStream(Data)
                Return New BinaryFormatter().Deserialize(MS)
            End Using
        End Function
    End Class
End Namespace
