Imports System.Windows
Imports System.Windows.Controls
Imports BatchA.DeltaV.Fhx
Imports BatchA.DeltaV.Fhx.Model

Partial Public Class SourceWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Missing inputs return silently and leave the window unfilled.
    ''' </summary>
    Public Sub ShowObject(ByVal result As FhxUsageResult, ByVal document As FhxDocument)
        If result Is Nothing OrElse result.FhxObject Is Nothing OrElse document Is Nothing Then
            Return
        End If

        Dim fhxObj As FhxObject = result.FhxObject

        Me.Title = $"{fhxObj.ObjectType} {fhxObj.Identifier}"
        ' The header repeats the title and adds only the file name of the document's path, not its
        ' folder.
        ObjectText.Text = $"{fhxObj.ObjectType} {fhxObj.Identifier}    [{System.IO.Path.GetFileName(document.FilePath)}]"

        ' StartLine and EndLine are zero-based indexes into SourceLines; a negative, inverted or
        ' past-the-end range shows a placeholder instead.
        If document.SourceLines Is Nothing OrElse fhxObj.StartLine < 0 OrElse fhxObj.EndLine < fhxObj.StartLine OrElse fhxObj.StartLine >= document.SourceLines.Length Then
            SourceText.Text = "Source text is not available."
            Return
        End If

        ' An end past the last source line is clamped rather than rejected, so with 100 lines and
        ' EndLine 120 the text stops at index 99.
        Dim lastLine As Integer = Math.Min(fhxObj.EndLine, document.SourceLines.Length - 1)

        ' Both ends are inclusive: StartLine 10 and lastLine 12 take three lines, joined with the
        ' platform newline.
        SourceText.Text = String.Join(Environment.NewLine, document.SourceLines.Skip(fhxObj.StartLine).Take(lastLine - fhxObj.StartLine + 1))
        ' Each call starts the view at the first shown line, whatever was scrolled to before.
        SourceText.CaretIndex = 0
        SourceText.ScrollToHome()
    End Sub

    Private Sub Copy_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' An empty source box leaves the clipboard unchanged.
        If SourceText.Text.Length = 0 Then
            Return
        End If

        Clipboard.SetText(SourceText.Text)
    End Sub

    Private Sub Close_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
