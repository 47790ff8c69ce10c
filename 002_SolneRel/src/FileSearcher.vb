' Collects FileInfo objects that match FileFilter under a starting folder, depth-first, listing
' each folder's files before its subfolders. Each Search clears the previous Matches first.
Imports System.IO

Public Class FileSearcher 
    Private _Matches As New ArrayList 
    Private _FileFilter As String 
    Private _Recursive As Boolean 

    Public ReadOnly Property Matches As ArrayList
        Get 
            Return _Matches
        End Get 
    End Property 

    Public Property FileFilter As String 
        Get 
            Return _FileFilter
        End Get
        Set(ByVal value As String)
            _FileFilter = value
        End Set 
    End Property 

    Public Sub New(ByVal fileFilter As String)
        Me.FileFilter = fileFilter
    End Sub 

    Public Sub Search(ByVal startingPath As String, ByVal recursive As Boolean)
        Matches.Clear()
        _Recursive = recursive
        SearchDirectory(New DirectoryInfo(startingPath))
    End Sub 

    Private Sub SearchDirectory(ByVal dir As DirectoryInfo)
        For Each file As FileInfo In dir.GetFiles(FileFilter)
            _Matches.Add(file)
        Next 

        If (_Recursive) Then 
            For Each subDir As DirectoryInfo In dir.GetDirectories
                ' A subfolder that denies access is skipped along with everything under it. Other
                ' exceptions, and any error on the starting folder itself, reach the caller.
                Try 
                    SearchDirectory(subDir)
                Catch ex As UnauthorizedAccessException 

                End Try 
            Next
        End If 
    End Sub  
End Class 
