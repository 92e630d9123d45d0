Imports System.Reflection

Public Class AppInfo

    ''' <summary>
    ''' The program name and the assembly's version in three parts, from the project file.
    ''' </summary>
    Public Shared Function GetAppVersionString() As String
        Return $"DVUnused v{Assembly.GetExecutingAssembly().GetName().Version.ToString(3)}"
    End Function

End Class
