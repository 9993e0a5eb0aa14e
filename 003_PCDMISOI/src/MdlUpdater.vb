Imports LORROTIX

Module MdlUpdater
	Public Const UpdateRootUrlDefault As String = "https://downloads.example/PC-DMIS_Solution_Modules"

	Public Sub ShowUpdateAvailable(
	ByVal updater As LORROTIX.Updater,
	ByVal lbUpdate As Label,
	ByVal tlpUpdate As Control)
		Try

			If updater Is Nothing OrElse updater.DownloadVersion Is Nothing Then Exit Sub

			'// Versionsnummer extrahieren
			Dim version = updater.DownloadVersion.ToString()
			' Drops everything up to and including the first dot, so a version of 2.5.1 shows
			' as 5.1; a version without a dot is shown whole.
			Dim dotindex = version.IndexOf("."c)
			Dim numberout =
			If(dotindex >= 0, version.Substring(dotindex + 1), version)

			'// Text im Label mit Versionsnummer aktualisieren
			If lbUpdate IsNot Nothing Then
				' The label text is expected to hold a {0} placeholder; once it has been
				' replaced, later calls find no placeholder and leave the text unchanged.
				lbUpdate.Text = lbUpdate.Text.Replace("{0}", numberout)
			End If

			'// Update-Zeile anzeigen, falls in TableLayoutPanel
			If tlpUpdate IsNot Nothing Then
				'// Falls die Zeile via RowStyles versteckt wird: Zeile einblenden
				Dim tlp As TableLayoutPanel = TryCast(tlpUpdate.Parent, TableLayoutPanel)
				If tlp IsNot Nothing Then
					Dim rowIndex = tlp.GetRow(tlpUpdate)
					If rowIndex >= 0 AndAlso rowIndex < tlp.RowStyles.Count Then
						Dim rs = tlp.RowStyles(rowIndex)
						'// Nur sichtbar machen, wenn sie vorher "weg" war (Prozentzeilen haben Height=0 nicht immer)...
						'// Hier gehen wir davon aus, dass die Row als fixe Hoehe (Absolute) gesetzt werden darf:
						If rs.Height <= 0 Then
							' A collapsed row gets a fixed height taken from the control, or
							' 30 pixels when the control itself has no height yet.
							rs.SizeType = SizeType.Absolute
							rs.Height = If(tlpUpdate.Height > 0, tlpUpdate.Height, 30)
						End If
					End If
				End If

				tlpUpdate.Visible = True
			End If

		Catch ex As Exception
			WriteError(ex.Message, False, False)
		End Try
	End Sub

	'// Hilfsfunktion zum Pruefen auf Update, laeuft asynchron im Hintergrund
	Public Async Function CheckUpdateAsync(
		ByVal owner As Form,
		ByVal lbUpdate As Label,
		ByVal tlpUpdate As Control) As Task(Of LORROTIX.Updater)

		' Declared outside the Try so the caller still gets the updater when the check throws,
		' or Nothing if construction failed.
		Dim updater As LORROTIX.Updater = Nothing
		Try
			'// Updater in Hintergrund-Thread ausfuehren
			'//  - ConfigureAwait(False): Wir sind nicht sicher im UI-Thread, daher kein Kontextwechsel zurueck
			Dim rootUrl = APPSetting.UpdateRootUrl
			Dim appName = "PC-DMIS_Operator_Interface"
			Dim updateurl = String.Format("{0}/{1}/", rootUrl, appName)
			updater = New LORROTIX.Updater(updateurl)
			Dim hasUpdate = Await Task.Run(Function() updater.CheckForUpdateAsync()).ConfigureAwait(False)
			updater.UpdateAvailable = hasUpdate

			If Not hasUpdate Then Return updater

			'// UI-Update auf UI-Thread
			If owner IsNot Nothing AndAlso owner.IsHandleCreated AndAlso Not owner.IsDisposed Then
				' BeginInvoke needs a live window handle, hence the checks above; it queues
				' the label and row update onto the UI thread and returns without waiting.
				owner.BeginInvoke(
				New Action(
				Sub()
					ShowUpdateAvailable(updater, lbUpdate, tlpUpdate)
				End Sub))
			End If

		Catch ex As Exception
			WriteError(ex.Message, False, False)
		End Try
		Return updater
	End Function
End Module
