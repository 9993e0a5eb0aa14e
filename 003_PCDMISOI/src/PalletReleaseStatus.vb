#Region "Imports"

Imports Newtonsoft.Json

Imports PCDMIS_OI.MdlDeclarations
Imports PCDMIS_OI.Mdl_ErrorLog
Imports PCDMIS_OI.Mdl_SettingsIniFile

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

#End Region

Module PalletReleaseStatus

	''' <summary>
	''' Removes the whole ReleaseStatus settings section from the value file; blank names and
	''' missing files are ignored.
	''' </summary>
	Public Sub DeleteFixtureReleaseStatusFromVal(ByVal valFile As String)
		Try
			If String.IsNullOrWhiteSpace(valFile) Then Exit Sub
			If File.Exists(valFile) = False Then Exit Sub
			Dim Key As String = "ReleaseStatus settings"
			Dim section As String = Nothing
			Dim comment As String = Nothing
			DeleteSection(Key, section, comment, valFile)
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Three-state input: Nothing leaves the file untouched, False deletes the saved section,
	''' and True copies the current place states from ForTestReleasedList.ini.
	''' </summary>
	Public Sub SaveFixtureReleaseStatusToValFile(ByVal valFile As String,
										  ByVal savePlaceStatus As Boolean?)
		Try
			If savePlaceStatus.HasValue = False Then Exit Sub
			If String.IsNullOrWhiteSpace(valFile) Then Exit Sub
			If Not savePlaceStatus Then
				DeleteFixtureReleaseStatusFromVal(valFile)
				Exit Sub
			End If
			Dim releasedListPath As String = Path.Combine(
						APPSetting.FolderAlleUserEinstellungen,
														  "ForTestReleasedList.ini")
			If File.Exists(releasedListPath) = False Then Exit Sub
			' Row and column counts fall back to the application settings when the ini lacks
			' them, and are clamped to at least 1.
			Dim rows As Integer = Math.Max(
					1, CInt(
						IniRead("Settings",
							"RowCount",
							APPSetting.ReihenRichtungAnzahlDerVersaetze,
							releasedListPath)))
			Dim columns As Integer = Math.Max(
					1, CInt(
						IniRead("Settings",
							"ColumnCount",
							APPSetting.SpannplatzRichtungAnzahlDerVersaetze,
							releasedListPath)))
			' For example, 2 rows and 3 columns write Place1 to Place6.
			Dim placeCount As Integer = rows * columns
			IniWrite("ReleaseStatus settings",
					 "RowCount",
					 rows,
					 valFile)
			IniWrite("ReleaseStatus settings",
					 "ColumnCount",
					 columns,
					 valFile)
			For i As Integer = 1 To placeCount
				' Each place defaults to released when the ini has no entry, and is written as
				' True or False after conversion.
				IniWrite("ReleaseStatus settings",
						 $"Place{i}",
						 CStr(CBool(IniRead("ReleaseStatus",
											i,
											True,
											releasedListPath))),
						 valFile)
			Next i
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Returns True only if a Place entry appears inside the ReleaseStatus section; any other
	''' header ends that section, so Place keys elsewhere are ignored.
	''' </summary>
	Public Function HasAnySavedPlaceStatusInVal(ByVal valFile As String) As Boolean
		Try
			If String.IsNullOrWhiteSpace(valFile) OrElse File.Exists(valFile) = False Then
				Return False
			End If

			Dim inReleaseStatus As Boolean = False
			For Each line In File.ReadLines(valFile)
				Dim trimmed As String = line.Trim()

				If trimmed.StartsWith("[") AndAlso trimmed.EndsWith("]") Then
					inReleaseStatus = trimmed.Equals("[ReleaseStatus settings]",
													 StringComparison.OrdinalIgnoreCase)
				ElseIf inReleaseStatus AndAlso
						Regex.IsMatch(trimmed, "^Place\d+\s*=", RegexOptions.IgnoreCase) Then
					Return True
				End If
			Next

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return False
	End Function

	''' <summary>
	''' Returns every non-blank trimmed line of the first ReleaseStatus section, including
	''' RowCount and ColumnCount, and stops at the next header; the result has the form that
	''' AppendSavedPlaceStatusToValFile takes.
	''' </summary>
	Public Function GetSavedPlaceStatusValuesFromVal(ByVal valFile As String) As List(Of String)
		Dim values As New List(Of String)
		Try
			If String.IsNullOrWhiteSpace(valFile) OrElse File.Exists(valFile) = False Then
				Return values
			End If

			Dim inReleaseStatus As Boolean = False
			For Each line In File.ReadLines(valFile)
				Dim trimmed As String = line.Trim()

				If trimmed.StartsWith("[") AndAlso trimmed.EndsWith("]") Then
					If inReleaseStatus Then Exit For
					inReleaseStatus = trimmed.Equals("[ReleaseStatus settings]",
														StringComparison.OrdinalIgnoreCase)
				ElseIf inReleaseStatus AndAlso Not String.IsNullOrWhiteSpace(trimmed) Then
					values.Add(trimmed)
				End If
			Next

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return values
	End Function

	Public Sub AppendSavedPlaceStatusToValFile(ByVal valFile As String,
											   ByVal savedPlaceStatus As IEnumerable(Of String))
		Try
			If String.IsNullOrWhiteSpace(valFile) OrElse savedPlaceStatus Is Nothing Then
				Exit Sub
			End If

			If File.Exists(valFile) = False Then Exit Sub

			Dim preparedLines As New List(Of String)
			For Each line In savedPlaceStatus
				' Only key=value lines are kept, so blank lines and any headers passed in are
				' dropped.
				If String.IsNullOrWhiteSpace(line) = False AndAlso line.Contains("=") Then
					preparedLines.Add(line.Trim())
				End If
			Next

			If preparedLines.Count = 0 Then Exit Sub

			Dim fileEncoding As Encoding = System.Text.Encoding.Default
			Dim needsLineBreak As Boolean = False
			' Peek makes the reader inspect the byte order mark, so the append below keeps the
			' file's existing encoding.
			Using reader As New StreamReader(valFile, True)
				reader.Peek()
				fileEncoding = reader.CurrentEncoding
			End Using

			Using inputStream As New FileStream(valFile,
												FileMode.Open,
												FileAccess.Read,
												FileShare.ReadWrite)
				If inputStream.Length > 0 Then
					inputStream.Seek(-1, SeekOrigin.End)
					Dim lastByte As Integer = inputStream.ReadByte()
					' A file that does not end in LF or CR gets a line break first, so the new
					' header starts on its own line; an empty file gets none.
					needsLineBreak = lastByte <> 10 AndAlso lastByte <> 13
				End If
			End Using

			Using writer As New StreamWriter(valFile, True, fileEncoding)
				If needsLineBreak Then writer.WriteLine()
				writer.WriteLine("[ReleaseStatus settings]")
				For Each line In preparedLines
					writer.WriteLine(line)
				Next
			End Using

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

End Module
