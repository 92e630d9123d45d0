Imports System.IO
Imports System.Text
Imports BatchA.DeltaV.Fhx
Imports Xunit

Public Class FhxLoaderTests

    ''' <summary>
    ''' Writes the text to a new temporary file as UTF-16 with a byte-order mark, as FHX exports are.
    ''' </summary>
    Friend Shared Function WriteFhx(ByVal text As String) As String
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), $"{Guid.NewGuid()}.fhx")
        ' Encoding.Unicode writes UTF-16 little-endian with its byte-order mark, which
        ' ReadAllLines detects.
        File.WriteAllText(path, text, Encoding.Unicode)
        Return path
    End Function

    <Fact>
    Public Sub Load_FindsTopLevelNamedBlocks()
        ' The text hides braces and quotes in comments, in a string and behind an escaped quote in
        ' a multi-line string, and it includes SCHEMA, which has no NAME or TAG.
        Dim path = WriteFhx("/* Version: 14.3.1.7466.xr */
SCHEMA
 user=""ADMIN"" time=1765879200/* ""16-Dec-2026 10:00:00"" */
{
  MAJOR_VERSION=14
}
FUNCTION_BLOCK_DEFINITION NAME=""VALVE_CTRL"" CATEGORY=""Library/Composite Templates""
 user=""ADMIN"" time=1765879200/* ""16-Dec-2026 10:00:00"" { */
{
  DESCRIPTION=""Valve {open/close} logic""
  FUNCTION_BLOCK NAME=""CALC1"" DEFINITION=""CALC""
  {
    EXPRESSION=""IF '^/IN.CV' = \""}\"" THEN
  '^/OUT.CV' := 1;
END_IF;""
  }
}
MODULE_INSTANCE TAG=""XV-101"" PLANT_AREA=""AREA_A"" MODULE_CLASS=""VALVE_CLASS"" CATEGORY=""""
{
  DESCRIPTION=""Feed valve""
}
")

        Dim document = FhxLoader.Load(path)

        Assert.Equal(path, document.FilePath)
        ' The text spans indices 0 to 20; the final line break adds no empty line.
        Assert.Equal(21, document.SourceLines.Length)
        Assert.Equal("/* Version: 14.3.1.7466.xr */", document.SourceLines(0))
        ' SCHEMA is dropped because it has neither NAME nor TAG; Category is empty for XV-101
        ' because CATEGORY="" keeps an empty string; lines are zero-based, with 6 the keyword line
        ' and 16 the closing brace.
        Assert.Equal({"FUNCTION_BLOCK_DEFINITION|VALVE_CTRL|Library/Composite Templates|6|16", "MODULE_INSTANCE|XV-101||17|20"},
                     document.Objects.Select(Function(o) $"{o.ObjectType}|{o.Identifier}|{o.Category}|{o.StartLine}|{o.EndLine}"))
        Assert.All(document.Objects, Sub(o) Assert.Equal(path, o.SourceFilePath))
    End Sub

    <Fact>
    Public Sub Load_ThrowsWithFileAndLineOnUnbalancedText()
        Dim unclosed = WriteFhx("MODULE_CLASS NAME=""A""
{
}
MODULE_CLASS NAME=""B""
{
  DESCRIPTION=""}""
")
        Dim stray = WriteFhx("MODULE_CLASS NAME=""A""
{
}
}
")
        Dim unclosedString = WriteFhx("MODULE_CLASS NAME=""A"" DESCRIPTION=""{
}
")

        ' Line numbers in the messages are one-based: the unclosed block is reported at B's
        ' keyword line, the stray brace at its own line, and the unclosed string where it opens.
        Assert.Contains($"{unclosed}, line 4:", Assert.ThrowsAny(Of Exception)(Function() FhxLoader.Load(unclosed)).Message)
        Assert.Contains($"{stray}, line 4:", Assert.ThrowsAny(Of Exception)(Function() FhxLoader.Load(stray)).Message)
        Assert.Contains($"{unclosedString}, line 1:", Assert.ThrowsAny(Of Exception)(Function() FhxLoader.Load(unclosedString)).Message)
    End Sub

End Class
