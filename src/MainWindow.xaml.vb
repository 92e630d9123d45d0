' Main window of a WPF tool that loads DeltaV FHX files, runs a usage analysis over all of them
' together, and lets the user filter, inspect, copy and export the results. Loading fills
' _loadedDocuments. RunAnalysis then replaces _usageResults, rebuilds the type and category
' drop-downs and calls RefreshResults, which applies the show, type, category and name filters to
' fill ResultsGrid. Selecting a result fills ReferencesGrid, and double-clicks on either grid open
' a SourceWindow for a loaded document. Status text is shared through _vm, and each change sets
' Status and then calls Notify("Status").
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports BatchA.DeltaV.Fhx
Imports BatchA.DeltaV.Fhx.Model

Public Class MainWindow

	''' <summary>
	''' View model bound as the DataContext; Status changes reach the UI only after Notify("Status")
	''' is called.
	''' </summary>
	Private ReadOnly _vm As New MainViewModel
	''' <summary>
	''' Documents kept in load order; analysis, the file label, export, the file list and the
	''' source-window lookups all read this list.
	''' </summary>
	Private ReadOnly _loadedDocuments As New List(Of FhxDocument)
	''' <summary>
	''' Not ReadOnly because RunAnalysis replaces the whole list with the analyzer's output rather
	''' than filling it.
	''' </summary>
	Private _usageResults As New List(Of FhxUsageResult)

	Public Sub New()
		InitializeComponent()
		' Set before DataContext is assigned, so the first binding pass already sees the version
		' and status.
		_vm.AppVersion = AppInfo.GetAppVersionString()
		_vm.Status = "Ready."
		DataContext = _vm
	End Sub

	Private Sub OpenFhx_Click(sender As Object, e As RoutedEventArgs)
		Dim dlg As New Microsoft.Win32.OpenFileDialog() With {
			.Title = "Open DeltaV FHX Files",
			.Filter = "DeltaV FHX files (*.fhx)|*.fhx|All files (*.*)|*.*",
			.Multiselect = True
		}

		If Not dlg.ShowDialog() Then Exit Sub

		Try
			' IsChecked is a nullable Boolean, so only an explicit True clears; both lists are
			' emptied so the next analysis covers only the files being opened now.
			If ClearBeforeImportCheckBox.IsChecked = True Then
				_loadedDocuments.Clear()
				_usageResults.Clear()
			End If

			For Each fileName In dlg.FileNames
				' Paths are compared case-insensitively, so re-opening an already loaded file is
				' skipped and its in-memory copy is kept rather than re-read.
				If Not _loadedDocuments.Any(Function(doc) String.Equals(doc.FilePath, fileName, StringComparison.OrdinalIgnoreCase)) Then
					' If a load throws, files added earlier in the same selection stay loaded, but
					' the label refresh and analysis below are skipped.
					_loadedDocuments.Add(FhxLoader.Load(fileName))
				End If
			Next

			RefreshLoadedFiles()
			' Analysis always runs over every loaded document, not just the new ones.
			RunAnalysis()
		Catch ex As Exception
			MessageBox.Show(ex.Message, "DVUnused", MessageBoxButton.OK, MessageBoxImage.Error)
			_vm.Status = "Error loading FHX file."
			_vm.Notify("Status")
		End Try
	End Sub

	Private Sub RefreshLoadedFiles()
		If _loadedDocuments.Count = 0 Then
			LoadedFilesText.Text = "No FHX files loaded."
		ElseIf _loadedDocuments.Count = 1 Then
			LoadedFilesText.Text = Path.GetFileName(_loadedDocuments(0).FilePath)
		Else
			LoadedFilesText.Text = $"{_loadedDocuments.Count} FHX files loaded."
		End If
	End Sub

	Private Sub RunAnalysis()
		' With no documents there is nothing to analyze, so the results list and grid are emptied
		' and the filters are left as they are.
		If _loadedDocuments.Count = 0 Then
			_usageResults.Clear()
			ResultsGrid.ItemsSource = Nothing
			Exit Sub
		End If

		'Analyze and update results
		_usageResults = FhxUsageAnalyzer.Analyze(_loadedDocuments)
		RefreshObjectTypeFilter()
		RefreshCategoryFilter()
		RefreshResults()
	End Sub

	Private Sub RefreshResults()
		' Any reference details belong to the old grid selection, so they are reset before the
		' grid is refilled.
		ReferenceHeader.Text = "Referenced by:"
		ReferencesGrid.ItemsSource = Nothing

		If _usageResults Is Nothing OrElse _usageResults.Count = 0 Then
			ResultsGrid.ItemsSource = Nothing
			UpdateStatus(0)
			Exit Sub
		End If

		' Only candidate results are ever shown; non-candidates are never listed here or counted
		' in the status.
		Dim query = _usageResults.Where(Function(result) result.IsCandidate)

		' Index 0 keeps unused items, index 1 keeps used ones, and any other index keeps both,
		' matching GetSelectedResultFilterName.
		Select Case ResultFilter.SelectedIndex
			Case 0
				query = query.Where(Function(result) Not result.IsUsed)
			Case 1
				query = query.Where(Function(result) result.IsUsed)
		End Select

		' A null selection (for example while the list is being rebuilt) or the "All Types" entry
		' applies no type filter; the type filter matches DisplayType, not the raw ObjectType.
		Dim selectedObjectType = TryCast(ObjectTypeFilter.SelectedItem, String)
		If Not String.IsNullOrWhiteSpace(selectedObjectType) AndAlso
		   Not String.Equals(selectedObjectType, "All Types", StringComparison.OrdinalIgnoreCase) Then
			query = query.Where(Function(result) String.Equals(result.DisplayType, selectedObjectType, StringComparison.OrdinalIgnoreCase))
		End If

		Dim selectedCategory = TryCast(CategoryFilter.SelectedItem, String)
		If Not String.IsNullOrWhiteSpace(selectedCategory) AndAlso
		   Not String.Equals(selectedCategory, "All Categories", StringComparison.OrdinalIgnoreCase) Then
			query = query.Where(Function(result) String.Equals(result.FhxObject.Category, selectedCategory, StringComparison.OrdinalIgnoreCase))
		End If

		' Case-insensitive substring match on the identifier, so "pump" matches "FIC_PUMP_01".
		Dim nameFilterText = NameFilter.Text.Trim()
		If nameFilterText.Length > 0 Then
			query = query.Where(Function(result) result.FhxObject.Identifier.IndexOf(nameFilterText, StringComparison.OrdinalIgnoreCase) >= 0)
		End If

		' Sorted by raw ObjectType and then Identifier; a new list is bound each time, which
		' resets the grid selection.
		Dim results = query.OrderBy(Function(result) result.FhxObject.ObjectType).ThenBy(Function(result) result.FhxObject.Identifier).ToList()
		ResultsGrid.ItemsSource = results
		UpdateStatus(results.Count)
	End Sub

	Private Sub ResultFilter_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
		'Ignore load-time notifications fired before the grid is initialized
		If ResultsGrid Is Nothing Then Return
		RefreshResults()
	End Sub

	Private Sub ResultsGrid_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
		Dim selectedResult = TryCast(ResultsGrid.SelectedItem, FhxUsageResult)
		If selectedResult Is Nothing Then
			ReferenceHeader.Text = "Referenced by:"
			ReferencesGrid.ItemsSource = Nothing
		Else
			ReferenceHeader.Text = $"{selectedResult.DisplayType} {selectedResult.FhxObject.Identifier} is referenced by:"

			' An empty reference list binds Nothing rather than an empty list, leaving the grid
			' blank.
			If selectedResult.ReferencedBy.Count = 0 Then
				ReferencesGrid.ItemsSource = Nothing
			Else
				ReferencesGrid.ItemsSource = selectedResult.ReferencedBy _
					.OrderBy(Function(item) item.FhxObject.ObjectType) _
					.ThenBy(Function(item) item.DisplayName) _
					.ToList()
			End If
		End If
	End Sub

	Private Sub ExportExcel_Click(sender As Object, e As RoutedEventArgs)
		' ItemsSource is Nothing when no analysis has produced results.
		If ResultsGrid.ItemsSource Is Nothing Then
			MessageBox.Show("There are no results to export.", "DVUnused", MessageBoxButton.OK, MessageBoxImage.Information)
			Exit Sub
		End If

		' Reads the grid's Items view, so the export holds exactly the filtered rows in their
		' displayed order, including any column sort the user applied.
		Dim export = ResultsGrid.Items.Cast(Of FhxUsageResult)().ToList()
		If export.Count = 0 Then
			MessageBox.Show("There are no results to export.", "DVUnused", MessageBoxButton.OK, MessageBoxImage.Information)
			Exit Sub
		End If

		Dim dlg As New Microsoft.Win32.SaveFileDialog() With {
			.Title = "Export DVUnused Results",
			.Filter = "Excel Workbook (*.xlsx)|*.xlsx",
			.DefaultExt = ".xlsx",
			.AddExtension = True,
			.FileName = $"DVUnused-{GetSelectedResultFilterName()}.xlsx"
		}

		If Not dlg.ShowDialog() Then Exit Sub

		Try
			Using workbook As New ClosedXML.Excel.XLWorkbook()
				Dim summarySheet = workbook.Worksheets.Add("Summary")
				' Summary counts come from the full analysis, not from the filtered export; the
				' exported row count is written separately below.
				Dim candidateCount = _usageResults.Where(Function(result) result.IsCandidate).Count()
				Dim usedCount = _usageResults.Where(Function(result) result.IsCandidate AndAlso result.IsUsed).Count()
				Dim unusedCount = candidateCount - usedCount
				summarySheet.Cell(1, 1).Value = "DVUnused Analysis Summary"
				summarySheet.Cell(1, 1).Style.Font.Bold = True
				summarySheet.Cell(1, 1).Style.Font.FontSize = 14
				summarySheet.Cell(3, 1).Value = "Loaded FHX Files"
				summarySheet.Cell(3, 2).Value = _loadedDocuments.Count
				summarySheet.Cell(4, 1).Value = "Candidates"
				summarySheet.Cell(4, 2).Value = candidateCount
				summarySheet.Cell(5, 1).Value = "Used"
				summarySheet.Cell(5, 2).Value = usedCount
				summarySheet.Cell(6, 1).Value = "Unused"
				summarySheet.Cell(6, 2).Value = unusedCount
				summarySheet.Cell(7, 1).Value = "Exported Results"
				summarySheet.Cell(7, 2).Value = export.Count
				summarySheet.Cell(9, 1).Value = "Show Filter"
				summarySheet.Cell(9, 2).Value = GetSelectedResultFilterName()
				summarySheet.Cell(10, 1).Value = "Type Filter"
				summarySheet.Cell(10, 2).Value = If(ObjectTypeFilter.SelectedItem Is Nothing, "All Types", ObjectTypeFilter.SelectedItem.ToString())
				summarySheet.Cell(11, 1).Value = "Category Filter"
				summarySheet.Cell(11, 2).Value = If(CategoryFilter.SelectedItem Is Nothing, "All Categories", CategoryFilter.SelectedItem.ToString())
				summarySheet.Cell(12, 1).Value = "Name Filter"
				summarySheet.Cell(12, 2).Value = NameFilter.Text
				summarySheet.Cell(14, 1).Value = "Source Files"
				summarySheet.Cell(14, 1).Style.Font.Bold = True

				' Source file names are listed one per row, starting directly under the "Source
				' Files" heading.
				Dim summaryRow = 15
				For Each doc In _loadedDocuments
					summarySheet.Cell(summaryRow, 1).Value = Path.GetFileName(doc.FilePath)
					summaryRow += 1
				Next

				summarySheet.Column(1).Width = 26
				summarySheet.Column(2).Width = 55

				Dim resultsSheet = workbook.Worksheets.Add("DVUnused")

				resultsSheet.Cell(1, 1).Value = "Status"
				resultsSheet.Cell(1, 2).Value = "Object Type"
				resultsSheet.Cell(1, 3).Value = "Name"
				resultsSheet.Cell(1, 4).Value = "Category"
				resultsSheet.Cell(1, 5).Value = "Source File"
				resultsSheet.Cell(1, 6).Value = "Reference Count"

				' Row 1 holds headers; data starts at row 2, in the same column order used by
				' CopyRow_Click.
				Dim row = 2
				For Each item In export
					resultsSheet.Cell(row, 1).Value = item.Status
					resultsSheet.Cell(row, 2).Value = item.FhxObject.ObjectType
					resultsSheet.Cell(row, 3).Value = item.FhxObject.Identifier
					resultsSheet.Cell(row, 4).Value = item.FhxObject.Category
					resultsSheet.Cell(row, 5).Value = item.SourceFile
					resultsSheet.Cell(row, 6).Value = item.ReferenceCount
					row += 1
				Next

				resultsSheet.Range(1, 1, 1, 6).Style.Font.Bold = True
				resultsSheet.SheetView.FreezeRows(1)
				' RangeUsed spans the header and every data row, and export is known to hold at
				' least one row here.
				resultsSheet.RangeUsed().SetAutoFilter()
				resultsSheet.Column(1).Width = 12
				resultsSheet.Column(2).Width = 34
				resultsSheet.Column(3).Width = 50
				resultsSheet.Column(4).Width = 45
				resultsSheet.Column(5).Width = 30
				resultsSheet.Column(6).Width = 16

				Dim referencesSheet = workbook.Worksheets.Add("References")
				referencesSheet.Cell(1, 1).Value = "Object Type"
				referencesSheet.Cell(1, 2).Value = "Object Name"
				referencesSheet.Cell(1, 3).Value = "Referenced By Type"
				referencesSheet.Cell(1, 4).Value = "Referenced By"
				referencesSheet.Cell(1, 5).Value = "Source File"

				' Reused as the write cursor for the references sheet; each result gets one row
				' per referencing object, so a result with no references adds no rows.
				row = 2
				For Each item In export
					For Each reference In item.ReferencedBy.OrderBy(Function(entry) entry.FhxObject.ObjectType).ThenBy(Function(entry) entry.DisplayName)
						referencesSheet.Cell(row, 1).Value = item.FhxObject.ObjectType
						referencesSheet.Cell(row, 2).Value = item.FhxObject.Identifier
						referencesSheet.Cell(row, 3).Value = reference.FhxObject.ObjectType
						referencesSheet.Cell(row, 4).Value = reference.DisplayName
						referencesSheet.Cell(row, 5).Value = Path.GetFileName(reference.FhxObject.SourceFilePath)
						row += 1
					Next
				Next

				referencesSheet.Range(1, 1, 1, 5).Style.Font.Bold = True
				referencesSheet.SheetView.FreezeRows(1)
				' Row stays at 2 when no reference rows were written, so the auto filter is only
				' set when there is data beneath the header.
				If row > 2 Then
					referencesSheet.Range(1, 1, row - 1, 5).SetAutoFilter()
				End If
				referencesSheet.Column(1).Width = 34
				referencesSheet.Column(2).Width = 50
				referencesSheet.Column(3).Width = 34
				referencesSheet.Column(4).Width = 60
				referencesSheet.Column(5).Width = 30

				' Failures such as a locked target file surface in the Catch below, and the status
				' is then left unchanged.
				workbook.SaveAs(dlg.FileName)
			End Using

			_vm.Status = $"{export.Count} result(s) exported to {Path.GetFileName(dlg.FileName)}."
			_vm.Notify("Status")
		Catch ex As Exception
			MessageBox.Show(ex.Message, "DVUnused", MessageBoxButton.OK, MessageBoxImage.Error)
		End Try
	End Sub

	''' <summary>
	''' Maps the show-filter index to the label used in the export file name and on the summary
	''' sheet; any index other than 0 or 1 is treated as "All".
	''' </summary>
	Private Function GetSelectedResultFilterName() As String
		Select Case ResultFilter.SelectedIndex
			Case 0
				Return "Unused"
			Case 1
				Return "Used"
			Case Else
				Return "All"
		End Select
	End Function

	Private Sub LoadedFiles_Click(sender As Object, e As RoutedEventArgs)
		If _loadedDocuments.Count = 0 Then
			MessageBox.Show(Me, "No FHX files are currently loaded.", "Loaded FHX Files", MessageBoxButton.OK, MessageBoxImage.Information)
			Exit Sub
		End If

		Dim lines As New List(Of String)

		' Numbered from 1 for display, in load order.
		For index = 0 To _loadedDocuments.Count - 1
			lines.Add($"{index + 1}. {Path.GetFileName(_loadedDocuments(index).FilePath)}")
		Next

		MessageBox.Show(Me,
			String.Join(Environment.NewLine, lines),
			"Loaded FHX Files",
			MessageBoxButton.OK,
			MessageBoxImage.Information)
	End Sub

	Private Sub RefreshObjectTypeFilter()
		' The current selection is captured first because Items.Clear drops it.
		Dim selectedType = TryCast(ObjectTypeFilter.SelectedItem, String)

		ObjectTypeFilter.Items.Clear()
		ObjectTypeFilter.Items.Add("All Types")

		' Distinct case-insensitively over candidates only and sorted, so "All Types" always stays
		' at index 0.
		For Each objectType In _usageResults _
			.Where(Function(result) result.IsCandidate) _
			.Select(Function(result) result.DisplayType) _
			.Distinct(StringComparer.OrdinalIgnoreCase) _
			.OrderBy(Function(value) value)
			ObjectTypeFilter.Items.Add(objectType)
		Next

		' Contains uses plain string equality, so the old choice is restored only if the same
		' spelling is still present; otherwise the filter falls back to "All Types".
		If Not String.IsNullOrWhiteSpace(selectedType) AndAlso ObjectTypeFilter.Items.Contains(selectedType) Then
			ObjectTypeFilter.SelectedItem = selectedType
		Else
			ObjectTypeFilter.SelectedIndex = 0
		End If
	End Sub

	Private Sub ObjectTypeFilter_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
		If ResultsGrid Is Nothing Then Return
		RefreshResults()
	End Sub

	Private Sub NameFilter_TextChanged(sender As Object, e As TextChangedEventArgs)
		If ResultsGrid Is Nothing Then Return
		RefreshResults()
	End Sub

	Private Sub RefreshCategoryFilter()
		Dim selectedCategory = TryCast(CategoryFilter.SelectedItem, String)

		CategoryFilter.Items.Clear()
		CategoryFilter.Items.Add("All Categories")

		' Blank categories are left out, so results without a category are visible only under "All
		' Categories".
		For Each category In _usageResults _
			.Where(Function(result) result.IsCandidate AndAlso Not String.IsNullOrWhiteSpace(result.FhxObject.Category)) _
			.Select(Function(result) result.FhxObject.Category) _
			.Distinct(StringComparer.OrdinalIgnoreCase) _
			.OrderBy(Function(value) value)
			CategoryFilter.Items.Add(category)
		Next

		' Same restore rule as the type filter: keep the previous category if it still exists,
		' otherwise select "All Categories".
		If Not String.IsNullOrWhiteSpace(selectedCategory) AndAlso CategoryFilter.Items.Contains(selectedCategory) Then
			CategoryFilter.SelectedItem = selectedCategory
		Else
			CategoryFilter.SelectedIndex = 0
		End If
	End Sub

	Private Sub CategoryFilter_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
		If ResultsGrid Is Nothing Then Return
		RefreshResults()
	End Sub

	''' <summary>
	''' Update the MainViewModel's application status with some summary information.
	''' </summary>
	''' <param name="visibleCount">The number of results shown in the results grid.</param>
	Private Sub UpdateStatus(visibleCount As Integer)
		' No analysis results means nothing to summarize, so the plain ready message is shown.
		If _usageResults Is Nothing OrElse _usageResults.Count = 0 Then
			_vm.Status = "Ready."
			_vm.Notify("Status")
			Exit Sub
		End If

		Dim candidateCount = _usageResults.Where(Function(result) result.IsCandidate).Count()
		Dim usedCount = _usageResults.Where(Function(result) result.IsCandidate AndAlso result.IsUsed).Count()
		Dim unusedCount = candidateCount - usedCount
		' For example, 40 candidates with 25 used gives "… 40 candidates: 25 used, 15 unused",
		' with visibleCount taken from the filtered grid.
		_vm.Status = $"{visibleCount} shown | {candidateCount} candidates: {usedCount} used, {unusedCount} unused | {_loadedDocuments.Count} FHX file(s) loaded"
		_vm.Notify("Status")
	End Sub

	Private Sub CopyName_Click(sender As Object, e As RoutedEventArgs)
		Dim selectedResult = TryCast(ResultsGrid.SelectedItem, FhxUsageResult)
		If selectedResult IsNot Nothing Then
			Clipboard.SetText(selectedResult.FhxObject.Identifier)
		End If
	End Sub

	Private Sub CopyRow_Click(sender As Object, e As RoutedEventArgs)
		Dim selectedResult = TryCast(ResultsGrid.SelectedItem, FhxUsageResult)
		If selectedResult IsNot Nothing Then
			' Same columns and order as the results sheet, joined with tabs so the text pastes
			' into a spreadsheet as one row.
			Dim cells = {
				selectedResult.Status,
				selectedResult.FhxObject.ObjectType,
				selectedResult.FhxObject.Identifier,
				selectedResult.FhxObject.Category,
				selectedResult.SourceFile,
				selectedResult.ReferenceCount.ToString()
			}

			Clipboard.SetText(String.Join(vbTab, cells))
		End If
	End Sub

	Private Sub ResultsGrid_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
		Dim selectedResult = TryCast(ResultsGrid.SelectedItem, FhxUsageResult)
		' An object without a source path cannot be shown, so the double-click is ignored.
		If selectedResult IsNot Nothing AndAlso selectedResult.FhxObject IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(selectedResult.FhxObject.SourceFilePath) Then
			' The source document is found by a case-insensitive path match against the currently
			' loaded documents.
			Dim sourceDoc = _loadedDocuments.FirstOrDefault(
				Function(doc) String.Equals(doc.FilePath, selectedResult.FhxObject.SourceFilePath, StringComparison.OrdinalIgnoreCase))

			If sourceDoc Is Nothing Then
				MessageBox.Show(Me, "The source FHX file is no longer available in the current analysis.", "DVUnused", MessageBoxButton.OK, MessageBoxImage.Information)
				Exit Sub
			End If

			' ShowObject is called before ShowDialog because ShowDialog blocks until the window
			' closes.
			Dim sourceWindow As New SourceWindow() With {.Owner = Me}

			sourceWindow.ShowObject(selectedResult, sourceDoc)
			sourceWindow.ShowDialog()
		End If
	End Sub

	Private Sub Exit_Click(sender As Object, e As RoutedEventArgs)
		Close()
	End Sub

	Private Sub About_Click(sender As Object, e As RoutedEventArgs)
		Try
			Dim dlg As New AboutWindow() With {.Owner = Me}
			dlg.ShowDialog()
		Catch ex As Exception
			' If the About window cannot be created or shown, the version string and the error
			' text are shown in a message box instead.
			MessageBox.Show(Me, $"{AppInfo.GetAppVersionString()}{Environment.NewLine}About dialog is unavailable.{Environment.NewLine}{ex.Message}",
				"About DVUnused",
				MessageBoxButton.OK,
				MessageBoxImage.Information)
		End Try
	End Sub

	Private Sub License_Enter_Click(sender As Object, e As RoutedEventArgs)
		Dim currentApp = TryCast(Application.Current, App)
		If currentApp IsNot Nothing Then
			' The dialog's returned status is shown unless a license is now present, in which case
			' it is replaced with the licensee summary.
			Dim licenseStatus = currentApp.ReplaceLicenseViaDialog()
			_vm.Status = licenseStatus
			If currentApp.CurrentLicense IsNot Nothing Then
				_vm.Status = $"Licensed to {currentApp.CurrentLicense.LicenseUser} - {currentApp.CurrentLicense.Organisation}, expires {currentApp.CurrentLicense.ExpiresUtc:dd-MMM-yyyy}."
			End If
			_vm.Notify("Status")
		End If
	End Sub

	Private Sub ReferencesGrid_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
		Dim selectedReference = TryCast(ReferencesGrid.SelectedItem, FhxUsageReference)

		If selectedReference IsNot Nothing AndAlso selectedReference.FhxObject IsNot Nothing Then
			' Located by the referencing object's own source path, which can differ from the file
			' of the selected result.
			Dim sourceDoc = _loadedDocuments.FirstOrDefault(Function(item) String.Equals(item.FilePath, selectedReference.FhxObject.SourceFilePath, StringComparison.OrdinalIgnoreCase))

			If sourceDoc Is Nothing Then
				MessageBox.Show(Me,
					"The source FHX file for this reference is not currently loaded.",
					"Source",
					MessageBoxButton.OK,
					MessageBoxImage.Information)
				Exit Sub
			End If

			Dim sourceWindow As New SourceWindow() With {.Owner = Me}

			' ShowObject expects a usage result, so the referencing object is wrapped in a new one
			' with only FhxObject set and the other members left at their defaults.
			Dim targetResult As New FhxUsageResult() With {.FhxObject = selectedReference.FhxObject}
			sourceWindow.ShowObject(targetResult, sourceDoc)
			sourceWindow.ShowDialog()
		End If
	End Sub
End Class
