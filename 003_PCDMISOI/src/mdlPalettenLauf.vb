''' <summary>
''' Keeps a pallet grid of clamping places in step with the measuring run:
''' StarteinstellungenPalettenlauf and PalettenDateiSchreiben set the shared offsets dX, dY and dZ
''' for the current place, and MyMeasurePlaceRowCol, GetRowNumber and GetPartInRowRowNumber map
''' place numbers to grid cells along a serpentine path that starts at the bottom row.
''' PalettenprogrammStarten copies the selected routine and its side files to "_copy" names on the
''' first place, then PalettenLaufVorbereiten loads that copy with events detached. The program list
''' grid is filled from and written to semicolon-separated lines in the order program, path,
''' barcode, image path, release flag. Each row's release state lives only in its text colour
''' between loading and saving.
''' </summary>
Partial Module mdlPalettenLauf

	''' <summary>
	''' Scratch colour shared by the list loader and the row inserter; it holds the colour chosen
	''' for the row being written.
	''' </summary>
	Dim TextFarbe As Color
	Private StartBild As Image
#Region "Palettenlauf"

	''' <summary>
	''' Names the six columns by position, so the grid must already have at least six columns in
	''' this order before any later code can address them by name.
	''' </summary>
	Public Sub PalettenlaufProgrammeListeFormatierung()
		Try
			With FrmHaupt.dgvMessauftragListenPalettenlauf
				.Columns(0).Name = "Nummer_Liste"
				.Columns(1).Name = "Grafik_Liste"
				.Columns(2).Name = "Programm_Liste"
				.Columns(3).Name = "Pfad_Liste"
				.Columns(4).Name = "BildPfad_Liste"
				.Columns(5).Name = "Barcode_Liste"

				' Only the picture column may be resized by the user, and rows cannot be deleted
				' with the keyboard.
				.Columns("Nummer_Liste").Resizable = DataGridViewTriState.[False]
				.Columns("Nummer_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				.Columns("Grafik_Liste").Resizable = DataGridViewTriState.[True]
				.Columns("Grafik_Liste").DefaultCellStyle.NullValue = Nothing
				.Columns("Programm_Liste").Resizable = DataGridViewTriState.[False]
				.Columns("Pfad_Liste").Resizable = DataGridViewTriState.[False]
				.Columns("Pfad_Liste").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				.Columns("BildPfad_Liste").Resizable = DataGridViewTriState.[False]
				.Columns("Barcode_Liste").Resizable = DataGridViewTriState.[False]

				Dim Grafik As DataGridViewImageCell
				' Row 0 must exist; the start picture scaled to 200 pixels wide serves as the
				' placeholder preview.
				Grafik = .Item("Grafik_Liste", 0)
				Grafik.Value = PicResizeByWidth(APPAdresse & "Start.jpg", 200)
				.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
				.Rows(0).Height = PictureSize.Palettenlauf.Hoehe
				.AllowUserToDeleteRows = False
			End With
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub
	''' <summary>
	''' Maps the two direction labels to axes: the clamping-place axis goes into dX, the row axis
	''' into dY, and the leftover axis into dZ. For example, "ZX" gives dX = StartOffsetZ, dY =
	''' StartOffsetX and dZ = StartOffsetY. A pair not listed, such as "XX", leaves dX, dY and dZ as
	''' they were.
	''' </summary>
	Public Sub StarteinstellungenPalettenlauf()
		Try
			Select Case FrmHaupt.Lbl_SpannplatzRichtung.Text & FrmHaupt.Lbl_ReihenRichtung.Text
				Case "XY"
					dX = APPSetting.StartOffsetX
					dY = APPSetting.StartOffsetY
					dZ = APPSetting.StartOffsetZ
				Case "XZ"
					dX = APPSetting.StartOffsetX
					dY = APPSetting.StartOffsetZ
					dZ = APPSetting.StartOffsetY
				Case "YZ"
					dX = APPSetting.StartOffsetY
					dY = APPSetting.StartOffsetZ
					dZ = APPSetting.StartOffsetX
				Case "YX"
					dX = APPSetting.StartOffsetY
					dY = APPSetting.StartOffsetX
					dZ = APPSetting.StartOffsetZ
				Case "ZX"
					dX = APPSetting.StartOffsetZ
					dY = APPSetting.StartOffsetX
					dZ = APPSetting.StartOffsetY
				Case "ZY"
					dX = APPSetting.StartOffsetZ
					dY = APPSetting.StartOffsetY
					dZ = APPSetting.StartOffsetX
			End Select
			' The text boxes are converted to numbers implicitly; non-numeric input throws, the
			' error is logged, and the steps below are skipped.
			APPSetting.Anzahl_X = FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text
			APPSetting.Anzahl_Y = FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text
			APPSetting.Offset_X = FrmHaupt.tbx_SpannplatzRichtungOffset.Text
			APPSetting.Offset_Y = FrmHaupt.tbx_ReihenRichtungOffset.Text
			APPSetting.AktuellerLaufPalette = FrmHaupt.tbx_AktuellerLauf.Text
			' Place 1 keeps the start offsets set above; any later place has them recomputed by
			' walking the grid.
			If APPSetting.AktuellerLaufPalette <> 1 Then
				PalettenDateiSchreiben()
			End If
			' The two calls below run only when a coordinate system for the pallet offset is
			' named, and they run after dX, dY and dZ hold the current place's offset.
			If Not String.IsNullOrEmpty(WKSFuerPalettenVersatz) Then
				VariablenInHP2Schreiben()
				ElementKoordinatenUmrechnen()
			End If
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Walks the places in serpentine order until the counter reaches tbx_AktuellerLauf, leaving dX
	''' and dY at that place. Example: StartOffsetX 0, Offset_X 10, 3 places per row. Place 2 gives
	''' dX 10. Place 4 ends the first row at dX 20, adds Offset_Y to dY, turns to "Minus" and adds
	''' 10 (giving 30), then subtracts 10, so place 4 sits at dX 20 in the next row.
	''' </summary>
	Private Sub PalettenDateiSchreiben()
		Try
			Dim Richtung As String = "Plus"
			Dim Zeile As Integer
			Dim Spalte As Integer
			Select Case FrmHaupt.Lbl_SpannplatzRichtung.Text & FrmHaupt.Lbl_ReihenRichtung.Text
				Case "XY"
					' dX starts one step before the start offset because the loop adds Offset_X
					' before checking the first place.
					dX = APPSetting.StartOffsetX - APPSetting.Offset_X
					dY = APPSetting.StartOffsetY
					dZ = APPSetting.StartOffsetZ
				Case "XZ"
					dX = APPSetting.StartOffsetX - APPSetting.Offset_X
					dY = APPSetting.StartOffsetZ
					dZ = APPSetting.StartOffsetY
				Case "YZ"
					dX = APPSetting.StartOffsetY - APPSetting.Offset_X
					dY = APPSetting.StartOffsetZ
					dZ = APPSetting.StartOffsetX
				Case "YX"
					dX = APPSetting.StartOffsetY - APPSetting.Offset_X
					dY = APPSetting.StartOffsetX
					dZ = APPSetting.StartOffsetZ
				Case "ZX"
					dX = APPSetting.StartOffsetZ - APPSetting.Offset_X
					dY = APPSetting.StartOffsetX
					dZ = APPSetting.StartOffsetY
				Case "ZY"
					dX = APPSetting.StartOffsetZ - APPSetting.Offset_X
					dY = APPSetting.StartOffsetY
					dZ = APPSetting.StartOffsetX
			End Select
			Zeile = 0
			For Spalte = 1 To FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text
				For Platz As Integer = 1 To FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text
					Zeile += 1
					Select Case Richtung
						Case "Plus"
							dX = dX + APPSetting.Offset_X
						Case "Minus"
							dX = dX - APPSetting.Offset_X
					End Select
					' GoTo leaves both loops at once. If the run number is beyond rows times
					' places, the loops finish and the offsets end one step past the last row.
					If Zeile = CInt(FrmHaupt.tbx_AktuellerLauf.Text) Then
						GoTo Raus
					End If
				Next
				dY = dY + APPSetting.Offset_Y
				Select Case Richtung
					Case "Plus"
						Richtung = "Minus"
						' This compensates the first step of the reversed row, so the turning
						' place keeps the same X as the last place of the previous row.
						dX = dX + APPSetting.Offset_X
					Case "Minus"
						Richtung = "Plus"
						dX = dX - APPSetting.Offset_X
				End Select
			Next Spalte
Raus:
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Returns False as soon as any place after the current one is released in ReleaseStatus. A
	''' missing key defaults to 1 and counts as released. Returns True when none follows or when
	''' reading fails.
	''' </summary>
	Private Function IsLastMeasuredPart() As Boolean
		Try
			For partCounter = APPSetting.AktuellerLaufPalette + 1 To AnzahlProgramme
				Dim partEnabled = IniRead("ReleaseStatus", partCounter, 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
				If partEnabled Then Return False
			Next
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return True
	End Function

	''' <summary>
	''' Zero-based grid indices of a clamping place: Row is the grid row and Col the grid column.
	''' </summary>
	Structure RowCol
		Public Col As Integer
		Public Row As Integer
	End Structure

	''' <summary>
	''' Grid rows are counted from the bottom: with 3 offset rows, grid row index 2 gives 1. If
	''' there is no current row, APPSetting.CurRow is returned instead.
	''' </summary>
	Public Function GetRowNumber(dgv As DataGridView) As Integer
		Try
			With APPSetting
				Return (APPSetting.ReihenRichtungAnzahlDerVersaetze - dgv.CurrentRow.Index)
			End With
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return APPSetting.CurRow
	End Function

	''' <summary>
	''' Gives the place's position within its row along the serpentine path. Example with 3 rows and
	''' 4 places: row index 2 gives nRow 0 (even), so column 1 yields 2; row index 1 gives nRow 1
	''' (odd), so column 1 yields 4 - 1 = 3.
	''' </summary>
	Public Function GetPartInRowRowNumber(dgv As DataGridView) As Integer
		Try
			Dim nPlacesInRow As Integer = APPSetting.SpannplatzRichtungAnzahlDerVersaetze
			Dim nRow = (APPSetting.ReihenRichtungAnzahlDerVersaetze - dgv.CurrentRow.Index) - 1
			Dim col = dgv.CurrentCell.ColumnIndex
			If nRow Mod 2 = 0 Then
				Return col + 1
			End If
			Return nPlacesInRow - col
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return APPSetting.PartNumberInRow
	End Function

	''' <summary>
	''' Counts places from the bottom row upward, going left to right and then right to left in
	''' turn. Example with 2 rows and 3 columns: place 1 is Row 1, Col 0; place 4 is Row 0, Col 2;
	''' place 6 is Row 0, Col 0. A number beyond the grid, or a failure, returns the default RowCol
	''' (0, 0).
	''' </summary>
	Private Function MyMeasurePlaceRowCol(PlaceNumber As Integer) As RowCol
		Try
			Dim result As New RowCol
			Dim currentPlaceNumber = 0
			Dim nPlacesInRow, nRowsInPallet As Integer
			nRowsInPallet = IniRead("Settings", "RowCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
			nPlacesInRow = IniRead("Settings", "ColumnCount", 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
			Dim Richtung = "Plus"
			Dim ZeileAkt = -1
			Dim SpalteAkt = nRowsInPallet - 1
			For Zeile = nRowsInPallet - 1 To 0 Step -1
				For Spalte = 0 To nPlacesInRow - 1
					currentPlaceNumber += 1
					Select Case Richtung
						Case "Plus"
							ZeileAkt += 1
						Case "Minus"
							ZeileAkt -= 1
					End Select
					If PlaceNumber = currentPlaceNumber Then
						result.Row = SpalteAkt
						result.Col = ZeileAkt
						Return result
					End If
				Next
				SpalteAkt = SpalteAkt - 1
				Select Case Richtung
					Case "Plus"
						Richtung = "Minus"
						' Setting the counter one past the last column means the first decrement
						' lands on column nPlacesInRow - 1.
						ZeileAkt = nPlacesInRow
					Case "Minus"
						Richtung = "Plus"
						ZeileAkt = -1
				End Select
			Next Zeile
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Reads whether the current place is released (default True), finds its cell, and shows the
	''' in-action picture only if the cell already holds a value and the place is released.
	''' </summary>
	Public Sub AktuellesProgrammUndFreigabeLesenPalettenlauf(dgv As DataGridView)
		Try
			With APPSetting
				.FicturePlaceResetPalettenlauf = IniRead("ReleaseStatus", APPSetting.AktuellerLaufPalette, True, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
			End With
			Dim placeRowCol = MyMeasurePlaceRowCol(APPSetting.AktuellerLaufPalette)

			' Both bounds are checked so that a RowCol beyond the grid does not index outside it.
			If dgv.RowCount - 1 >= placeRowCol.Row And dgv.ColumnCount - 1 >= placeRowCol.Col Then
				FixturePicturePalettenlauf = dgv.Rows(placeRowCol.Row).Cells(placeRowCol.Col).Value
				If FixturePicturePalettenlauf IsNot Nothing AndAlso APPSetting.FicturePlaceResetPalettenlauf Then
					Dim picPath As String = $"{APPSetting.FolderAlleUserEinstellungen}Files\PalletPictures\CMM_In_Action.png"
					ShowImageFromFile(dgv, placeRowCol.Col, placeRowCol.Row, picPath, -1)

					Dim row = dgv.Rows(placeRowCol.Row)
					Dim h = row.Height
					' The row height is briefly reduced and restored around the selection, so the
					' final height is unchanged.
					row.Height = h * 0.9
					dgv.CurrentCell = dgv(placeRowCol.Col, placeRowCol.Row)
					row.Height = h
					APPSetting.CurRow = GetRowNumber(dgv)
					APPSetting.PartNumberInRow = GetPartInRowRowNumber(dgv)
				End If
			End If

			' This runs on every path that does not throw, making the "_copy" routine the one to
			' be measured.
			ProgrammVerzeichnis = PPcopie

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Copies each existing file to name_copy.ext in the same folder, overwriting any earlier copy;
	''' for example Part.PRG becomes Part_copy.PRG. Sources that are absent are skipped. Returns
	''' False only if a copy is missing afterwards or an exception occurs.
	''' </summary>
	Private Function CopyExists(list As List(Of String)) As Boolean
		Try
			For Each fileName In list
				If IO.File.Exists(fileName) Then
					Dim folder = IO.Path.GetDirectoryName(fileName)
					Dim name As New Text.StringBuilder
					name.Append(IO.Path.GetFileNameWithoutExtension(fileName))
					name.Append("_copy")
					name.Append(IO.Path.GetExtension(fileName))
					Dim fileCopy = IO.Path.Combine(folder, name.ToString)
					FileIO.FileSystem.CopyFile(fileName, fileCopy, True)
					If Not IO.File.Exists(fileCopy) Then
						Return False
					End If
				End If
			Next
			Return True
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return False
	End Function

	''' <summary>
	''' A selection of three characters or fewer counts as no program. Copies are made only on the
	''' start place; on any other place the function returns False without loading anything.
	''' </summary>
	Public Function PalettenprogrammStarten() As Boolean
		Try
			Auswahl = FrmHaupt.lbl_AusgewaehltesProgramm.Text
			If Auswahl.Length <= 3 Then
				Return False
			End If
			If APPSetting.AktuellerLaufPalette = StartSpannplatz Then
				If APPSetting.MessungMitLokalerProgrammKopie Then
					ProgrammVerzeichnis = Auswahl
					' Auswahl takes whatever ProgrammVerzeichnis holds after the call, so all
					' paths below are derived from the local copy.
					FrmHaupt.ProgrammKopieBereitstellen(ProgrammVerzeichnis)
					Auswahl = ProgrammVerzeichnis
				End If
				Dim pathAndNameWoExt = IO.Path.Combine(IO.Path.GetDirectoryName(Auswahl), IO.Path.GetFileNameWithoutExtension(Auswahl))
				PPcopie = $"{pathAndNameWoExt}{"_copy"}.PRG"
				Dim MRAuswahlKopie = String.Format("{0}.MiniRoutines.xml", pathAndNameWoExt)
				Dim MRAuswahl = String.Format("{0}{1}.MiniRoutines.xml", pathAndNameWoExt, "_copy")
				Dim QDDAuswahlKopie = String.Format("{0}.QdasData.xml", pathAndNameWoExt)
				Dim QDDAuswahl = String.Format("{0}{1}.QdasData.xml", pathAndNameWoExt, "_copy")
				' The result of UserPermission decides whether copying happens; when it is False,
				' MRNotFound is set and the run does not start.
				Dim hasPermission As Boolean = UserPermission(PPcopie, "FileCopy", 5000)

				If IO.File.Exists(Auswahl) Then
					If hasPermission Then
						' The routine is copied together with its files of the same base name and
						' the extensions P2X, CAD, cfg, val and ce_cfg.
						If Not CopyExists(New List(Of String) From {Auswahl, IO.Path.ChangeExtension(Auswahl, ".P2X"), IO.Path.ChangeExtension(Auswahl, ".CAD"), IO.Path.ChangeExtension(Auswahl, ".cfg"), IO.Path.ChangeExtension(Auswahl, ".val"), IO.Path.ChangeExtension(Auswahl, ".ce_cfg")}) Then
							MRNotFound = True
							Return False
						End If
						ProgrammVerzeichnis = PPcopie
						If Not IO.File.Exists(MRAuswahlKopie) Then MRAuswahlKopie = IO.Path.Combine(IO.Path.GetDirectoryName(Auswahl), IO.Path.GetFileNameWithoutExtension(Auswahl) & ".MiniRoutines.xml")
						If IO.File.Exists(MRAuswahlKopie) Then
							IO.File.Copy(MRAuswahlKopie, MRAuswahl, True)
						End If
						If Not IO.File.Exists(QDDAuswahlKopie) Then QDDAuswahlKopie = IO.Path.Combine(IO.Path.GetDirectoryName(Auswahl), IO.Path.GetFileNameWithoutExtension(Auswahl) & ".QdasData.xml")
						If IO.File.Exists(QDDAuswahlKopie) Then
							IO.File.Copy(QDDAuswahlKopie, QDDAuswahl, True)
							' After copying, the QdasData file's PartData entry K1802 is pointed
							' at the copied routine.
							XmlChangeValue(QDDAuswahl, "PartData", "K1802", PPcopie)
						End If
					Else
						MRNotFound = True
						Return False
					End If
					PPcopie = $"{pathAndNameWoExt}{"_copy"}.PRG"
					Return PalettenLaufVorbereiten()
				Else
					InfoProgrammNichtGefunden(Auswahl)
					Return False
				End If
			End If
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		Finally
			' The wait form is closed on every exit, including early returns, but only if its
			' handle exists.
			If FrmWarten?.IsHandleCreated Then FrmWarten.Close()
		End Try
		Return False
	End Function

	''' <summary>
	''' Loads ProgrammVerzeichnis and then writes the pallet structure into it. True is returned
	''' only when the routine loads, an active part program exists, AlleParameterGefunden succeeds
	''' and StrukturInsProgrammSchreiben returns True.
	''' </summary>
	Public Function PalettenLaufVorbereiten() As Boolean
		Dim ed = FrmHaupt.PCD_Events
		Dim em = FrmHaupt.Pcd_EventsMaschine
		Dim mesSet As Boolean
		Try
			'Zur Sicherheit vorher übergebenes Teil freigeben
			PCD.Part = Nothing
			If Not FrmHaupt.LoadRoutine(ProgrammVerzeichnis, False) Then
				MRNotFound = True
				' Finally still runs after this return, so the saved event handlers are restored
				' here too.
				ResetJob()
				Return False
			End If
			Threading.Thread.Sleep(100)
			RunAddOns(APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.Use,
			          APPSetting.UseAddOns.UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod,
			          Lng.KommentareFuerMSGBOX(102), "After Part Program Was Open")
			If PCD.App Is Nothing Then
				' If no application object is held, the running automation server is attached
				' through COM and given up to 300 to become ready.
				PCD.App = GetObject("", "PCDLRN.Application")
				PCD.App?.WaitUntilReady(300)
			End If
			PCD.Part = PCD.App?.ActivePartProgram
			If PCD.Part IsNot Nothing Then
				mesSet = PCD.Part.EditWindow.Visible

				' Events stay detached while the edit window is hidden and switched to command
				' mode; the Finally block reattaches the saved handlers and restores the window's
				' visibility.
				FrmHaupt.PCD_Events = Nothing ' EVENTS abklemmen
				FrmHaupt.Pcd_EventsMaschine = Nothing ' EVENTS abklemmen

				PCD.Part.EditWindow.Visible = False
				PCD.Part.EditWindow.CommandMode() 'um sicherzustellen, das alle Fenster zu sind

				If AlleParameterGefunden() Then
					Return StrukturInsProgrammSchreiben()
				End If
			End If
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		Finally
			FrmHaupt.PCD_Events = ed
			FrmHaupt.Pcd_EventsMaschine = em
			If PCD.Part IsNot Nothing Then PCD.Part.EditWindow.Visible = mesSet
		End Try
		Return False
	End Function

	''' <summary>
	''' Returns the start picture, loaded once into memory and shared by all rows.
	''' </summary>
	Private Function StartBildLaden() As Image
		If StartBild Is Nothing Then
			Using img As Image = Image.FromFile(APPAdresse & "Start.jpg")
				StartBild = New Bitmap(img)
			End Using
		End If
		Return StartBild
	End Function

	''' <summary>
	''' Expects lines of the form program;path;barcode;image path;status. A line with fewer than
	''' four fields throws, which stops loading the remaining lines.
	''' </summary>
	Public Sub SchaltflaechePalettenprogrammListeLaden()
		Dim meName As String = New StackTrace().GetFrame(0).GetMethod().Name
		Try
			Dim dateiName As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "PalettenprogrammeListe.ini")
			With FrmHaupt.dgvMessauftragListenPalettenlauf
				.Columns("Grafik_Liste").Width = PictureSize.Palettenlauf.Breite
				.Rows(0).Height = PictureSize.Palettenlauf.Hoehe
				Dim dateiInhalt As String() = GetFileContent(meName, dateiName, Nothing)

				Dim iZaehler As Integer

				If dateiInhalt.Length > 0 Then
					.SuspendLayout()
					' Rows are grown one per line and written at iZaehler - 1, so one extra row
					' always stays after the last entry.
					.RowCount = 1
					For Each zeile In dateiInhalt
						Dim zelle() As String = zeile.Split(";"c)
						.RowCount += 1
						iZaehler += 1
						.Item("Programm_Liste", iZaehler - 1).Value = zelle(0)
						.Item("Pfad_Liste", iZaehler - 1).Value = zelle(1)
						.Item("BildPfad_Liste", iZaehler - 1).Value = zelle(3)

						' The barcode and release status are read only when there are exactly five
						' fields; status 1 gives the blocked colour, and anything else, or four
						' fields, gives the released colour.
						If zelle.Length = 5 Then
							.Item("Barcode_Liste", iZaehler - 1).Value = zelle(2)
							TextFarbe = IIf(zelle(4) = 1, APPSetting.FarbeGesperrt, APPSetting.FarbeFrei)
						Else
							TextFarbe = APPSetting.FarbeFrei
						End If
						.Rows(iZaehler - 1).DefaultCellStyle.ForeColor = TextFarbe
						If IO.File.Exists(zelle(3)) Then
							Dim Grafik As DataGridViewImageCell
							Grafik = .Item("Grafik_Liste", iZaehler - 1)
							Grafik.Value = PicResizeByWidth(zelle(3), 200)

							.Item("BildPfad_Liste", iZaehler - 1).Value = zelle(3)
						Else
							' A missing picture falls back to the start image loaded at full size,
							' not scaled like found pictures.
							.Item("Grafik_Liste", iZaehler - 1).Value = StartBildLaden()
						End If
					Next
					.ResumeLayout()
				End If
			End With
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub
	''' <summary>
	''' Rebuilds the list with one empty, released row placed before index AktuelleZeile. Each row's
	''' status is recovered from its text colour, where FarbeFrei or black means released.
	''' </summary>
	Public Sub ZeilePalettenlaufHinzufuegen(AktuelleZeile)
		Try
			Dim dgv As DataGridView = FrmHaupt.dgvMessauftragListenPalettenlauf
			Dim status As Integer
			For index As Integer = 0 To dgv.RowCount - 1
				' Every array is grown before the write that follows, because status runs one
				' ahead of index after an insertion.
				ReDim Preserve ListeProgramm(status), ListePfadProgramm(status), ListeBC(status), ListeBild(status), ListStatus(status)

				If index = AktuelleZeile Then
					ListeProgramm(status) = ""
					ListePfadProgramm(status) = ""
					ListeBC(status) = ""
					ListeBild(status) = ""
					ListStatus(status) = 0
					status += 1
					ReDim Preserve ListeProgramm(status), ListePfadProgramm(status), ListeBC(status), ListeBild(status), ListStatus(status)
				End If

				ListeProgramm(status) = CStr(dgv.Rows(index).Cells("Programm_Liste").Value)
				ListePfadProgramm(status) = CStr(dgv.Rows(index).Cells("Pfad_Liste").Value)
				ListeBC(status) = CStr(dgv.Rows(index).Cells("Barcode_Liste").Value)
				ListeBild(status) = CStr(dgv.Rows(index).Cells("BildPfad_Liste").Value)
				Dim rowColor As Color = dgv.Rows(index).DefaultCellStyle.ForeColor
				If rowColor = APPSetting.FarbeFrei OrElse rowColor = Color.Black Then
					ListStatus(status) = 0
				Else
					ListStatus(status) = 1
				End If

				status += 1
			Next
			' Starting from 1 row and adding one row per entry leaves status + 1 rows; the
			' decrement at the end brings the count back to status.
			dgv.RowCount = 1
			For index As Integer = 0 To status - 1
				dgv.RowCount += 1
				dgv.Item("Programm_Liste", index).Value = ListeProgramm(index)
				dgv.Item("Pfad_Liste", index).Value = ListePfadProgramm(index)
				dgv.Item("Barcode_Liste", index).Value = ListeBC(index)
				dgv.Item("BildPfad_Liste", index).Value = ListeBild(index)

				If ListStatus(index) = 0 Then
					TextFarbe = APPSetting.FarbeFrei
				Else
					TextFarbe = APPSetting.FarbeGesperrt
				End If
				dgv.Rows(index).DefaultCellStyle.ForeColor = TextFarbe
				'Bild erzeugen
				If IO.File.Exists(ListeBild(index)) Then
					Dim Grafik As DataGridViewImageCell
					Grafik = dgv.Item("Grafik_Liste", index)
					Grafik.Value = PicResizeByWidth(ListeBild(index), 200)
					dgv.Item("BildPfad_Liste", index).Value = ListeBild(index)
				Else
					dgv.Item("Grafik_Liste", index).Value = StartBildLaden()
				End If
			Next
			dgv.RowCount -= 1
			ReDim ListeProgramm(0), ListePfadProgramm(0), ListeBC(0), ListeBild(0)
			dgv = Nothing
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub
	''' <summary>
	''' Writes only after the user confirms a .SIP file and at least one row has a program name,
	''' then records that file as the loaded list and refreshes the window title.
	''' </summary>
	Public Sub ListeSpeichernPalettenlauf()
		Dim meName As String = New StackTrace().GetFrame(0).GetMethod().Name
		Try
			Dim freigabe As Integer
			Using SaveFileDlg As New SaveFileDialog With {.Filter = Lng.SpeichernLadenMenu(2) & " (*.SIP)|*.SIP||", .InitialDirectory = Listenpfad, .RestoreDirectory = True, .FileName = ""}
				If SaveFileDlg.ShowDialog = DialogResult.OK Then
					Dim dgv As DataGridView = FrmHaupt.dgvMessauftragListenPalettenlauf

					If dgv.RowCount > 1 Then
						Dim lines As New List(Of String)
						For Each dgvr As DataGridViewRow In dgv.Rows
							If dgvr.IsNewRow Then Continue For
							Dim status As Color = dgvr.DefaultCellStyle.ForeColor
							' The release flag is taken from the row colour: FarbeFrei or black
							' gives 0, and any other colour gives 1.
							If status = APPSetting.FarbeFrei OrElse status = Color.Black Then freigabe = 0 Else freigabe = 1
							If Not String.IsNullOrEmpty(dgvr.Cells("Programm_Liste").FormattedValue) Then
								lines.Add(String.Join(";"c, dgvr.Cells("Programm_Liste").FormattedValue,
								                      dgvr.Cells("Pfad_Liste").FormattedValue,
								                      dgvr.Cells("Barcode_Liste").FormattedValue,
								                      dgvr.Cells("BildPfad_Liste").FormattedValue,
								                      freigabe))
							End If
						Next
						If lines.Count > 0 Then
							WriteFileContent(meName, SaveFileDlg.FileName, lines, Nothing)
							APPSetting.GeladeneListe.Palettenlauf = SaveFileDlg.FileName

							FrmHaupt.SchowTitle()
						End If
					End If
				End If
			End Using
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub
	''' <summary>
	''' Saves the grid to the fixed list file that the loader reads, using the same field order.
	''' With no named rows, an empty list is written, which clears that file.
	''' </summary>
	Public Sub SchaltflaechePalettenprogrammListeSpeichern()
		Dim meName As String = New StackTrace().GetFrame(0).GetMethod().Name
		Try
			Dim freigabe As Integer
			Dim dgv As DataGridView = FrmHaupt.dgvMessauftragListenPalettenlauf
			Dim lines As New List(Of String)

			If dgv.RowCount > 1 Then
				For Each dgvr As DataGridViewRow In dgv.Rows
					If dgvr.IsNewRow Then Continue For
					If Not String.IsNullOrEmpty(dgvr.Cells("Programm_Liste").FormattedValue) Then
						Dim status As Color = dgvr.DefaultCellStyle.ForeColor
						If status = APPSetting.FarbeFrei OrElse status = Color.Black Then freigabe = 0 Else freigabe = 1
						lines.Add(String.Join(";"c, dgvr.Cells("Programm_Liste").FormattedValue,
												dgvr.Cells("Pfad_Liste").FormattedValue,
												dgvr.Cells("Barcode_Liste").FormattedValue,
												dgvr.Cells("BildPfad_Liste").FormattedValue,
												freigabe))
					End If
				Next
			End If
			Dim datei As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "PalettenprogrammeListe.ini")
			WriteFileContent(meName, datei, lines, Nothing)
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

#End Region

	''' <summary>
	''' Appends to PalletPlaces every place number from 1 to rows times columns whose ReleaseStatus
	''' is true, where a missing key counts as released. Example: 2 rows and 3 columns with places 1
	''' and 2 disabled gives FirstPalletPlace 3 when the list started empty.
	''' </summary>
	Public Sub GetPalletPlaces()
		Try
			Dim iniFile As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
			Dim nPlacesInRow As Integer
			Dim nRowsInPallet As Integer = IniRead("Settings", "RowCount", 1, iniFile)
			nPlacesInRow = IniRead("Settings", "ColumnCount", 1, iniFile)

			Dim numberOfMeasurePlaces = nRowsInPallet * nPlacesInRow
			For number = 1 To numberOfMeasurePlaces
				Dim enabled = IniRead("ReleaseStatus", number, True, iniFile)
				If enabled Then PalletPlaces.Add(number)
			Next
			If PalletPlaces?.Count > 0 Then
				FirstPalletPlace = PalletPlaces(0)
			End If
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	'zur schnelleren anzeige des palettenbildes
	Public Function PalletPlaceBlocked(place As PCDMIS_OI.PalletRun.Multi.ClsPlace, cell As DataGridViewImageCell) As Boolean
		' A tag starting with "BlockedForMeasure" or "NotEnabled" (compared case-sensitively)
		' blocks the place. The tags green, yellow or red (compared case-insensitively) block it
		' only when place.Use is False. Any other tag, an empty tag, a null argument or an error
		' gives False.
		Try
			If cell IsNot Nothing AndAlso place IsNot Nothing Then
				Dim tag = cell.Tag?.ToString
				If Not String.IsNullOrEmpty(tag) Then
					Dim HelpEnum As StringComparison = StringComparison.InvariantCultureIgnoreCase
					If tag.StartsWith("BlockedForMeasure") OrElse tag.StartsWith("NotEnabled") Then Return True
					If tag.Equals("green", HelpEnum) OrElse tag.Equals("yellow", HelpEnum) OrElse tag.Equals("red", HelpEnum) Then Return Not place.Use
					Return False
				End If
			End If
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return False
	End Function
End Module
