Imports System.ComponentModel

Public Class MainViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property AppVersion As String
    Public Property Status As String

    ''' <summary>
    ''' The properties raise no notification themselves; callers notify after each change.
    ''' </summary>
    Public Sub Notify(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
