Imports System.Reflection

''' <summary>
''' Reads the program's names from its assembly attributes (My/AssemblyInfo.vb); a missing
''' attribute gives an empty string.
''' </summary>
Public Class AssemblyAttributeInfo
    Private ReadOnly Asm As Assembly = GetType(AssemblyAttributeInfo).Assembly

    Public ReadOnly Property Product As String
        Get
            Return GetAttribute(Of AssemblyProductAttribute)()?.Product & ""
        End Get
    End Property

    Public ReadOnly Property Title As String
        Get
            Return GetAttribute(Of AssemblyTitleAttribute)()?.Title & ""
        End Get
    End Property

    Public ReadOnly Property Company As String
        Get
            Return GetAttribute(Of AssemblyCompanyAttribute)()?.Company & ""
        End Get
    End Property

    Private Function GetAttribute(Of T As Attribute)() As T
        Return CType(Attribute.GetCustomAttribute(Asm, GetType(T)), T)
    End Function
End Class
