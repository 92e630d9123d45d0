Namespace Model

    Public Class FhxDocument

        Public Property FilePath As String
        ''' <summary>
        ''' The lines without line breaks; each object's StartLine and EndLine index into them.
        ''' </summary>
        Public Property SourceLines As String()
        Public Property Objects As New List(Of FhxObject)

    End Class

End Namespace
