Imports System.IO
Imports System.Windows

Class App

    Private Shared ReadOnly StoredLicensePath As String =
        Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "DVUnused", "license.lic")

    ''' <summary>
    ''' Nothing while no license has been accepted.
    ''' </summary>
    Public Property CurrentLicense As AppLicense

    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        MyBase.OnStartup(e)
        If File.Exists(StoredLicensePath) Then
            Try
                CurrentLicense = AppLicense.Load(StoredLicensePath)
            Catch
                ' A refused stored license leaves CurrentLicense Nothing.
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks for a license file and, when Load accepts it, stores a copy and makes it current.
    ''' Returns the text for the status bar.
    ''' </summary>
    Public Function ReplaceLicenseViaDialog() As String
        Dim dlg As New Microsoft.Win32.OpenFileDialog() With {
            .Title = "Enter License",
            .Filter = "DVUnused license (*.lic)|*.lic"
        }

        If Not dlg.ShowDialog() Then Return "License entry cancelled."

        Dim license As AppLicense
        Try
            license = AppLicense.Load(dlg.FileName)
        Catch ex As Exception
            Return $"License not accepted: {ex.Message}"
        End Try

        Directory.CreateDirectory(Path.GetDirectoryName(StoredLicensePath))
        File.Copy(dlg.FileName, StoredLicensePath, True)
        CurrentLicense = license
        Return "License installed."
    End Function

End Class
