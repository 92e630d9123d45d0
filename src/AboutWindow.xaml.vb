Imports System.Windows

Partial Public Class AboutWindow

    Public Sub New()
        InitializeComponent()
        ' Shows the program name and the three-part assembly version, for example DVUnused v1.2.3.
        VersionText.Text = AppInfo.GetAppVersionString()
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub

End Class
