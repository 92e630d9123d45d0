Namespace Model

    Public Class FhxUsageReference

        ''' <summary>
        ''' The object that refers to the result's object.
        ''' </summary>
        Public Property FhxObject As FhxObject

        Public ReadOnly Property DisplayName As String
            Get
                Return FhxObject?.Identifier
            End Get
        End Property

    End Class

End Namespace
