' Wraps an FhxObject with a usage flag and the list of objects that reference it, exposing the
' wrapped object's type and identifier.
Imports BatchA.DeltaV.Fhx.Model

Public Class UnusedItem

    Public Property FhxObject As FhxObject

    Public ReadOnly Property ObjectType As String
        Get
            ' Yields Nothing while FhxObject is unset, as does Name.
            Return FhxObject?.ObjectType
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return FhxObject?.Identifier
        End Get
    End Property

    ''' <summary>
    ''' Set independently; nothing here derives it from ReferenceCount.
    ''' </summary>
    Public Property IsUsed As Boolean

    Public Property ReferencedBy As New List(Of FhxObject)
    Public ReadOnly Property ReferenceCount As Integer
        Get
            Return ReferencedBy.Count
        End Get
    End Property

End Class
