Namespace Model

    Public Class FhxObject

        Public Property ObjectType As String
        Public Property Identifier As String
        Public Property Category As String
        Public Property SourceFilePath As String

        ''' <summary>
        ''' Zero-based indexes into the document's SourceLines; EndLine is the closing brace's line.
        ''' </summary>
        Public Property StartLine As Integer
        Public Property EndLine As Integer

        ''' <summary>
        ''' Quoted values of every attribute in the block other than NAME and TAG, kept by the loader
        ''' for the usage analysis.
        ''' </summary>
        Friend ReadOnly Property AttributeValues As New List(Of String)

    End Class

End Namespace
