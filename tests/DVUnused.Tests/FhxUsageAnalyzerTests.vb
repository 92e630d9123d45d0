Imports BatchA.DeltaV.Fhx
Imports Xunit

Public Class FhxUsageAnalyzerTests

    <Fact>
    Public Sub Analyze_FindsUsedAndUnusedCandidatesAcrossFiles()
        ' The library holds one used and one unused candidate; the second file refers to
        ' VALVE_CLASS in lowercase, so the match must ignore case and work across documents.
        Dim library = FhxLoaderTests.WriteFhx("MODULE_CLASS NAME=""VALVE_CLASS"" CATEGORY=""Library/Module Classes""
{
}
FUNCTION_BLOCK_DEFINITION NAME=""SPARE_CTRL"" CATEGORY=""Library/Composite Templates""
{
}
")
        Dim area = FhxLoaderTests.WriteFhx("MODULE_INSTANCE TAG=""XV-101"" MODULE_CLASS=""valve_class""
{
}
")

        Dim results = FhxUsageAnalyzer.Analyze({FhxLoader.Load(library), FhxLoader.Load(area)})

        ' Results follow load order: documents in array order, then objects in file order.
        Assert.Equal({"VALVE_CLASS", "SPARE_CTRL", "XV-101"}, results.Select(Function(r) r.FhxObject.Identifier))
        Dim used = results(0)
        Assert.True(used.IsCandidate AndAlso used.IsUsed)
        Assert.Equal("Used", used.Status)
        Assert.Equal("Module Class", used.DisplayType)
        Assert.Equal(IO.Path.GetFileName(library), used.SourceFile)
        Assert.Equal(1, used.ReferenceCount)
        Assert.Equal("XV-101", used.ReferencedBy(0).DisplayName)
        Dim unused = results(1)
        Assert.True(unused.IsCandidate AndAlso Not unused.IsUsed)
        Assert.Equal("Unused", unused.Status)
        Assert.Equal("Composite Block", unused.DisplayType)
        ' MODULE_INSTANCE is not a candidate, so its raw keyword serves as DisplayType.
        Assert.False(results(2).IsCandidate)
        Assert.Equal("MODULE_INSTANCE", results(2).DisplayType)
    End Sub

    <Fact>
    Public Sub Analyze_CountsOnlyQuotedAttributeValuesOfOtherObjects()
        ' The SET inside STATES is skipped as a self-reference; NAMES_ONLY mentions STATES only in
        ' a comment, as NAME and TAG values, and as STATES_2, none of which count; TWICE counts
        ' once despite two values that differ in case.
        Dim path = FhxLoaderTests.WriteFhx("ENUMERATION_SET NAME=""STATES""
{
  SET=""STATES""
}
MODULE_CLASS NAME=""NAMES_ONLY""
{
  /* SET=""STATES"" */
  ATTRIBUTE NAME=""STATES"" SET=""STATES_2""
  MODULE TAG=""STATES""
  {
  }
}
MODULE_CLASS NAME=""TWICE""
{
  SET=""STATES""
  PARAMETER SET=""states""
}
")

        Dim states = FhxUsageAnalyzer.Analyze({FhxLoader.Load(path)})(0)

        Assert.Equal({"TWICE"}, states.ReferencedBy.Select(Function(r) r.DisplayName))
    End Sub

End Class
