<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainWindow
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''ClearBeforeImportCheckBox Name field
    '''</summary>
    Friend WithEvents ClearBeforeImportCheckBox As System.Windows.Controls.CheckBox
    
    '''<summary>
    '''ResultFilter Name field
    '''</summary>
    Friend WithEvents ResultFilter As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''ObjectTypeFilter Name field
    '''</summary>
    Friend WithEvents ObjectTypeFilter As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''CategoryFilter Name field
    '''</summary>
    Friend WithEvents CategoryFilter As System.Windows.Controls.ComboBox
    
    '''<summary>
    '''NameFilter Name field
    '''</summary>
    Friend WithEvents NameFilter As System.Windows.Controls.TextBox
    
    '''<summary>
    '''LoadedFilesText Name field
    '''</summary>
    Friend WithEvents LoadedFilesText As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''ResultsGrid Name field
    '''</summary>
    Friend WithEvents ResultsGrid As System.Windows.Controls.DataGrid
    
    '''<summary>
    '''ReferenceHeader Name field
    '''</summary>
    Friend WithEvents ReferenceHeader As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''ReferencesGrid Name field
    '''</summary>
    Friend WithEvents ReferencesGrid As System.Windows.Controls.DataGrid
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.8.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/DVUnused;V1.0.1;component/mainwindow.xaml", System.UriKind.Relative)
        
        #ExternalSource("././MainWindow.xaml", 1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "10.0.8.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        Select Case connectionId
        Case 1
            Me.ClearBeforeImportCheckBox = CType(target,System.Windows.Controls.CheckBox)
            Return
        Case 2
            Me.ResultFilter = CType(target,System.Windows.Controls.ComboBox)
            Return
        Case 3
            
            #ExternalSource("././MainWindow.xaml", 54)
            AddHandler CType(target,System.Windows.Controls.ComboBox).SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ResultFilter_SelectionChanged)
            
            #End ExternalSource
            Return
        Case 4
            Me.ObjectTypeFilter = CType(target,System.Windows.Controls.ComboBox)
            Return
        Case 5
            
            #ExternalSource("././MainWindow.xaml", 57)
            AddHandler CType(target,System.Windows.Controls.ComboBox).SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ObjectTypeFilter_SelectionChanged)
            
            #End ExternalSource
            Return
        Case 6
            Me.CategoryFilter = CType(target,System.Windows.Controls.ComboBox)
            Return
        Case 7
            
            #ExternalSource("././MainWindow.xaml", 58)
            AddHandler CType(target,System.Windows.Controls.ComboBox).SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.CategoryFilter_SelectionChanged)
            
            #End ExternalSource
            Return
        Case 8
            Me.NameFilter = CType(target,System.Windows.Controls.TextBox)
            Return
        Case 9
            
            #ExternalSource("././MainWindow.xaml", 59)
            AddHandler CType(target,System.Windows.Controls.TextBox).TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.NameFilter_TextChanged)
            
            #End ExternalSource
            Return
        Case 10
            Me.LoadedFilesText = CType(target,System.Windows.Controls.TextBlock)
            Return
        Case 11
            Me.ResultsGrid = CType(target,System.Windows.Controls.DataGrid)
            Return
        Case 12
            
            #ExternalSource("././MainWindow.xaml", 72)
            AddHandler CType(target,System.Windows.Controls.DataGrid).SelectionChanged, New System.Windows.Controls.SelectionChangedEventHandler(AddressOf Me.ResultsGrid_SelectionChanged)
            
            #End ExternalSource
            
            #ExternalSource("././MainWindow.xaml", 72)
            AddHandler CType(target,System.Windows.Controls.DataGrid).MouseDoubleClick, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.ResultsGrid_MouseDoubleClick)
            
            #End ExternalSource
            Return
        Case 13
            Me.ReferenceHeader = CType(target,System.Windows.Controls.TextBlock)
            Return
        Case 14
            Me.ReferencesGrid = CType(target,System.Windows.Controls.DataGrid)
            Return
        Case Else
            Me._contentLoaded = true
            Return
        End Select
    End Sub
End Class
