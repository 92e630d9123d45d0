Imports System.IO

Namespace Model

    ''' <summary>
    ''' One row per loaded object; ReferencedBy is filled only for candidates, so a non-candidate
    ''' always reports Unused with a count of zero.
    ''' </summary>
    Public Class FhxUsageResult

        Public Property FhxObject As FhxObject
        Public Property IsCandidate As Boolean
        Public Property DisplayType As String
        Public ReadOnly Property ReferencedBy As New List(Of FhxUsageReference)

        ''' <summary>
        ''' Worked out on each read, so it reflects references added after the object was built.
        ''' </summary>
        Public ReadOnly Property IsUsed As Boolean
            Get
                Return ReferencedBy.Count > 0
            End Get
        End Property

        Public ReadOnly Property Status As String
            Get
                Return If(IsUsed, "Used", "Unused")
            End Get
        End Property

        Public ReadOnly Property SourceFile As String
            Get
                ' Only the file name, without its folder; Nothing when FhxObject is Nothing.
                Return Path.GetFileName(FhxObject?.SourceFilePath)
            End Get
        End Property

        Public ReadOnly Property ReferenceCount As Integer
            Get
                Return ReferencedBy.Count
            End Get
        End Property

    End Class

End Namespace
