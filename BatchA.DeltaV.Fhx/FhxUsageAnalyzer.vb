Imports BatchA.DeltaV.Fhx.Model

Public Class FhxUsageAnalyzer

    ''' <summary>
    ''' The candidate object types, the definitions that other objects use by name, and their
    ''' display names.
    ''' </summary>
    Private Shared ReadOnly CandidateTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"FUNCTION_BLOCK_DEFINITION", "Composite Block"},
        {"MODULE_CLASS", "Module Class"},
        {"MODULE_TEMPLATE", "Module Template"},
        {"ENUMERATION_SET", "Named Set"},
        {"BATCH_EQUIPMENT_PHASE_CLASS", "Phase Class"}
    }

    ''' <summary>
    ''' Returns one result per object of every document, in load order. A candidate is referenced
    ''' by each other object with an attribute other than NAME and TAG whose quoted value is the
    ''' candidate's identifier, ignoring case.
    ''' </summary>
    Public Shared Function Analyze(ByVal documents As IEnumerable(Of FhxDocument)) As List(Of FhxUsageResult)
        Dim results As New List(Of FhxUsageResult)

        For Each document In documents
            For Each fhxObj In document.Objects
                Dim displayType As String = Nothing
                Dim isCandidate = CandidateTypes.TryGetValue(fhxObj.ObjectType, displayType)
                results.Add(New FhxUsageResult() With {
                    .FhxObject = fhxObj,
                    .IsCandidate = isCandidate,
                    .DisplayType = If(isCandidate, displayType, fhxObj.ObjectType)
                })
            Next
        Next

        Dim candidates = results.Where(Function(result) result.IsCandidate).ToLookup(Function(result) result.FhxObject.Identifier, StringComparer.OrdinalIgnoreCase)

        For Each referrer In results
            ' Distinct values make an object that mentions a candidate twice count once.
            For Each value In referrer.FhxObject.AttributeValues.Distinct(StringComparer.OrdinalIgnoreCase)
                For Each candidate In candidates(value)
                    If candidate.FhxObject IsNot referrer.FhxObject Then
                        candidate.ReferencedBy.Add(New FhxUsageReference() With {.FhxObject = referrer.FhxObject})
                    End If
                Next
            Next
        Next

        Return results
    End Function

End Class
