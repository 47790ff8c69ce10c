''' <summary>
''' Pairs a text item with a Long ID, both fixed by the constructor. ToString returns only the text,
''' so converting an instance to a string shows the item and never the ID.
''' </summary>
Public Class LI

    Private myITEM As String
    Private myID As Long

    Public Sub New(ByVal LI_ITEM As String, ByVal LI_ID As Long)
        myID = LI_ID
        myITEM = LI_ITEM
    End Sub

    Public ReadOnly Property ITEM As String
        Get
            Return myITEM
        End Get
    End Property

    Public ReadOnly Property ID As Long
        Get
            Return myID
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return myITEM
    End Function

End Class
