' Loads a user-interface language from a sectioned text file in the Language folder next to the
' executable and applies it to the main form. LoadLanguage parses the file into the per-section
' string arrays of Lng and records the chosen language. Only then does it call the two private
' routines that copy fixed entries into menus, tab pages, grid headers, labels and tooltips,
' followed by the message texts and the status line. Entries are addressed by their position
' within a section, so the line order of each language file must match the indices used here. The
' three license functions turn license values into entries of the InfoUeber section through the
' shared field cUeber.
Imports System.IO

Module mdlSprache
	''' <summary>
	''' Holds the last text produced by SpracheLizenzVariante, SpracheLizenzArt or
	''' SpracheLizenzDauer. A case that assigns nothing therefore returns whatever the previous call
	''' of any of them left here, or Nothing before the first assignment.
	''' </summary>
	Private cUeber As String

	''' <summary>
	''' Fills Lng from the file named after the language with a .dll extension in the Language
	''' subfolder, falling back to English.dll when the name is empty or the file is missing. If
	''' neither file exists, every section array stays at its single empty slot, Lng.CurLanguage
	''' keeps its old value and no control text is touched. Any exception is logged through
	''' WriteError and ends the load at that point.
	''' </summary>
	Public Sub LoadLanguage(language As String)
		' Name of this method taken from the current stack frame; it is handed to GetFileContent.
		Dim cMethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

		Try
			Dim lblName As String = ""
			Dim cSection As String = ""

			' Each array starts with one slot at index 0 that stays Nothing, so the first line
			' read into a section lands at index 1. This is why every lookup below is 1-based.
			' Resetting here also drops the entries of a previously loaded language.
			Lng.Menu = New String(0) {}
			Lng.ListeDerProzesseEinrichten = New String(0) {}
			Lng.Registerkarten = New String(0) {}
			Lng.BarCode = New String(0) {}
			Lng.PPAbbruch = New String(0) {}
			Lng.Bildanzeige = New String(0) {}
			Lng.Einstellungen = New String(0) {}
			Lng.InfoUeber = New String(0) {}
			Lng.Lizenz = New String(0) {}
			Lng.LicenseRequest = New String(0) {}
			Lng.Passwort = New String(0) {}
			Lng.SpeichernMarkiert = New String(0) {}
			Lng.Startanzeige = New String(0) {}
			Lng.KommentareFuerMSGBOX = New String(0) {}
			Lng.SpeichernLadenMenu = New String(0) {}
			Lng.PalettenlaufKonfigurieren = New String(0) {}
			Lng.PalettenlaufWerteDerVariablen = New String(0) {}
			Lng.Spaltenauswahl = New String(0) {}
			Lng.AnzeigeWarten = New String(0) {}
			Lng.ChangeRoutinePath = New String(0) {}
			Lng.Context = New String(0) {}


			Dim LanguagePath As String = System.IO.Path.Combine(Application.StartupPath, "Language")
			Dim FilePath As String = System.IO.Path.Combine(LanguagePath, language & ".dll")

			' The fallback also overwrites language, so CurLanguage later holds "English" rather
			' than the requested name.
			If (String.IsNullOrEmpty(language) Or Not IO.File.Exists(FilePath)) Then
				language = "English"
				FilePath = System.IO.Path.Combine(LanguagePath, "English.dll")
			End If

			' Checked again because the English fallback file may be missing as well.
			If File.Exists(FilePath) Then
				Dim filecontent() As String = GetFileContent(cMethodName, FilePath, Nothing)
				Dim FileCount As Integer = filecontent.Count - 1

				' Lines are processed in file order, and the current section carries over from one
				' line to the next.
				For LineCount As Integer = 0 To FileCount
					lblName = filecontent(LineCount)
					lblName.Replace(vbCrLf, "")

					' A line counts as a header only when it starts with "[" and ends with "]". A
					' header followed by trailing spaces fails EndsWith and is stored as an
					' ordinary entry of the current section.
					Select Case True
						Case lblName.StartsWith("[") AndAlso lblName.EndsWith("]")
							cSection = lblName.Trim(":"c)

						' Every non-header line, blank ones included, is appended to the array of
						' the current section, so a blank line shifts all following indices by
						' one. Lines before the first header, or under a header not listed below,
						' are dropped. Example: the lines "[Menu]", "Datei", "" and "Liste" give
						' Lng.Menu = {Nothing, "Datei", "", "Liste"}, so Menu(1) is "Datei" and
						' Menu(3) is "Liste". A repeated header keeps appending to the same array.
						Case Else
							Select Case cSection
								'Hauptmaske
								Case "[Menu]"
									' ReDim Preserve grows the array by one while keeping the
									' earlier entries, and UBound then points at the new last
									' slot.
									ReDim Preserve Lng.Menu(UBound(Lng.Menu) + 1)
									Lng.Menu(UBound(Lng.Menu)) = lblName

								Case "[ListeDerProzesseEinrichten]"
									ReDim Preserve Lng.ListeDerProzesseEinrichten(UBound(Lng.ListeDerProzesseEinrichten) + 1)
									Lng.ListeDerProzesseEinrichten(UBound(Lng.ListeDerProzesseEinrichten)) = lblName

								Case "[Registerkarten]"
									ReDim Preserve Lng.Registerkarten(UBound(Lng.Registerkarten) + 1)
									Lng.Registerkarten(UBound(Lng.Registerkarten)) = lblName

								Case "[BarCode]"
									ReDim Preserve Lng.BarCode(UBound(Lng.BarCode) + 1)
									Lng.BarCode(UBound(Lng.BarCode)) = lblName

								Case "[PPAbbruch]"
									ReDim Preserve Lng.PPAbbruch(UBound(Lng.PPAbbruch) + 1)
									Lng.PPAbbruch(UBound(Lng.PPAbbruch)) = lblName

								Case "[Bildanzeige]"
									ReDim Preserve Lng.Bildanzeige(UBound(Lng.Bildanzeige) + 1)
									Lng.Bildanzeige(UBound(Lng.Bildanzeige)) = lblName

								Case "[Einstellungen]"
									ReDim Preserve Lng.Einstellungen(UBound(Lng.Einstellungen) + 1)
									Lng.Einstellungen(UBound(Lng.Einstellungen)) = lblName
								Case "[InfoUeber]"
									ReDim Preserve Lng.InfoUeber(UBound(Lng.InfoUeber) + 1)
									Lng.InfoUeber(UBound(Lng.InfoUeber)) = lblName
								Case "[Lizenz]"
									ReDim Preserve Lng.Lizenz(UBound(Lng.Lizenz) + 1)
									Lng.Lizenz(UBound(Lng.Lizenz)) = lblName
								Case "[LicenseRequest]"
									ReDim Preserve Lng.LicenseRequest(UBound(Lng.LicenseRequest) + 1)
									Lng.LicenseRequest(UBound(Lng.LicenseRequest)) = lblName
								Case "[Passwort]"
									ReDim Preserve Lng.Passwort(UBound(Lng.Passwort) + 1)
									Lng.Passwort(UBound(Lng.Passwort)) = lblName
								Case "[SpeichernMarkiert]"
									ReDim Preserve Lng.SpeichernMarkiert(UBound(Lng.SpeichernMarkiert) + 1)
									Lng.SpeichernMarkiert(UBound(Lng.SpeichernMarkiert)) = lblName
								Case "[Startanzeige]"
									ReDim Preserve Lng.Startanzeige(UBound(Lng.Startanzeige) + 1)
									Lng.Startanzeige(UBound(Lng.Startanzeige)) = lblName
								Case "[KommentareFuerMSGBOX]"
									ReDim Preserve Lng.KommentareFuerMSGBOX(UBound(Lng.KommentareFuerMSGBOX) + 1)
									Lng.KommentareFuerMSGBOX(UBound(Lng.KommentareFuerMSGBOX)) = lblName

								Case "[SpeichernLadenMenu]"
									ReDim Preserve Lng.SpeichernLadenMenu(UBound(Lng.SpeichernLadenMenu) + 1)
									Lng.SpeichernLadenMenu(UBound(Lng.SpeichernLadenMenu)) = lblName
								Case "[PalettenlaufKonfigurieren]"
									ReDim Preserve Lng.PalettenlaufKonfigurieren(UBound(Lng.PalettenlaufKonfigurieren) + 1)
									Lng.PalettenlaufKonfigurieren(UBound(Lng.PalettenlaufKonfigurieren)) = lblName

								Case "[PalettenlaufWerteDerVariablen]"
									ReDim Preserve Lng.PalettenlaufWerteDerVariablen(UBound(Lng.PalettenlaufWerteDerVariablen) + 1)
									Lng.PalettenlaufWerteDerVariablen(UBound(Lng.PalettenlaufWerteDerVariablen)) = lblName

								Case "[Spaltenauswahl]"
									ReDim Preserve Lng.Spaltenauswahl(UBound(Lng.Spaltenauswahl) + 1)
									Lng.Spaltenauswahl(UBound(Lng.Spaltenauswahl)) = lblName

								Case "[AnzeigeWarten]"
									ReDim Preserve Lng.AnzeigeWarten(UBound(Lng.AnzeigeWarten) + 1)
									Lng.AnzeigeWarten(UBound(Lng.AnzeigeWarten)) = lblName

								Case "[ChangeRoutinePath]"
									ReDim Preserve Lng.ChangeRoutinePath(UBound(Lng.ChangeRoutinePath) + 1)
									Lng.ChangeRoutinePath(UBound(Lng.ChangeRoutinePath)) = lblName

								Case "[Context]"
									ReDim Preserve Lng.Context(UBound(Lng.Context) + 1)
									Lng.Context(UBound(Lng.Context)) = lblName

							End Select
					End Select
				Next LineCount

				' Set before the translation routines run, because UebersetzungHauptmaskeLaden
				' picks the checked language menu item from this value.
				Lng.CurLanguage = language

				UebersetzungHauptmaskeLaden()
				UebersetzungRegistriekartenLaden()

				' The status line is filled from WartenAufMessauftrag only after
				' MdlMessages.TextInformationen has run.
				MdlMessages.TextInformationen()
				FrmHaupt.StatusText.Text = WartenAufMessauftrag

			End If

		Catch ex As Exception
			' Only the stack trace is passed to WriteError, not the exception message.
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Copies fixed entries of Lng.Menu, up to index 50, and one entry of Lng.SpeichernLadenMenu
	''' into the main form's menus and group boxes, then marks the current language. If a section is
	''' shorter than an index used here, the IndexOutOfRangeException is caught and logged. Every
	''' assignment after it in this method is then skipped, and those controls keep their previous
	''' text.
	''' </summary>
	Private Sub UebersetzungHauptmaskeLaden()
		Dim cMethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

		Try

			With FrmHaupt
				' Menu indices do not follow the order of the controls; for example, the Extras
				' menu uses entry 15 and the Info menu uses entry 18.
				.DateiMenu.Text = Lng.Menu(1)
				.ListeMenu.Text = Lng.Menu(3)
				.MessauftragMenu.Text = Lng.Menu(14)
				.InfoMenu.Text = Lng.Menu(18)
				.ExtrasMenu.Text = Lng.Menu(15)

				.ProgrammStartenMenu.Text = Lng.Menu(2)
				.BeendenMenu.Text = Lng.Menu(4)

				.NeuMenue.Text = Lng.Menu(5)
				.StartargumentlisteEinrichtenMenu.Text = Lng.Menu(28)
				.ListeSpeichernMenu.Text = Lng.Menu(6)
				.ListeLadenMenu.Text = Lng.Menu(7)
				.ImportMenu.Text = Lng.Menu(8)
				.OeffnenMenu.Text = Lng.Menu(9)
				.SpeichernMenu.Text = Lng.Menu(10)
				.NeuMenu.Text = Lng.Menu(11)
				.ImportierenMenu.Text = Lng.Menu(12)
				.ProgrammeAusOrdnerMenu.Text = Lng.Menu(13)
				.EinstellungenMenu.Text = Lng.Menu(16)
				.SicherheitMenu.Text = Lng.Menu(17)
				.LizenzinfoMenu.Text = Lng.Menu(19)
				.MnuAbout.Text = Lng.Menu(20)
				.ProgrammSchließenMenu.Text = Lng.Menu(21)

				' The language menu caption comes from entry 4 of the SpeichernLadenMenu section,
				' not from the Menu section.
				.SpracheMenu.Text = Lng.SpeichernLadenMenu(4)
				.ProgrammSperrenEndsperrenMenu.Text = Lng.Menu(22)
				.KonfigurierenMenu.Text = Lng.Menu(23)

				.grb_PalettenLaufParameter.Text = Lng.Menu(35)
				.grb_StartOffsets.Text = Lng.Menu(36)
				.lbl_ListeDerExtAusrichtungen.Text = Lng.Menu(37)

				.MnuManual.Text = Lng.Menu(47)
				.MenueBarcodeFileReadingActivate.Text = Lng.Menu(48)

				.MnuChanges.Text = Lng.Menu(50)

				'Sprache Punkten
				.MenuEnglisch.Checked = False
				.MenuDeutsch.Checked = False
				.MenuPolnisch.Checked = False
				.MenuNiederlaendisch.Checked = False
				.MenuFranzoesisch.Checked = False
				.MenuSpanisch.Checked = False

				' The language item texts are hard-coded here rather than read from the file. The
				' current language is shown in its own name, and each other language is named in
				' the current language with its native name in brackets. Both the English and the
				' German name of a language are accepted. A value matching no case leaves every
				' item unchecked and the item texts unchanged, because all items were unchecked
				' just above.
				Select Case Lng.CurLanguage
					Case "English"
						.MenuEnglisch.Checked = True
						.MenuEnglisch.Text = "English"
						.MenuDeutsch.Text = "German (Deutsch)"
						.MenuPolnisch.Text = "Polish (Polski)"
						.MenuNiederlaendisch.Text = "Dutch (Nederlands)"
						.MenuFranzoesisch.Text = "French (Français)"
						.MenuSpanisch.Text = "Spanish (Español)"

					Case "German", "Deutsch"
						.MenuDeutsch.Checked = True
						.MenuDeutsch.Text = "Deutsch"
						.MenuEnglisch.Text = "Englisch (English)"
						.MenuPolnisch.Text = "Polnisch (Polski)"
						.MenuNiederlaendisch.Text = "Niederländisch (Nederlands)"
						.MenuFranzoesisch.Text = "Französisch (Français)"
						.MenuSpanisch.Text = "Spanisch (Español)"

					Case "Polish", "Polnisch"
						.MenuPolnisch.Checked = True
						.MenuPolnisch.Text = "Polski"
						.MenuDeutsch.Text = "Niemiecki (Deutsch)"
						.MenuEnglisch.Text = "Angielski (Englisch)"
						.MenuNiederlaendisch.Text = "Holenderski (Nederlands)"
						.MenuFranzoesisch.Text = "Francuski (Français)"
						.MenuSpanisch.Text = "Hiszpański (Español)"

					Case "Dutch", "Niederlaendisch"
						.MenuNiederlaendisch.Checked = True
						.MenuNiederlaendisch.Text = "Nederlands"
						.MenuDeutsch.Text = "Duits (Deutsch)"
						.MenuEnglisch.Text = "Engels (Englisch)"
						.MenuPolnisch.Text = "Pools (Polski)"
						.MenuFranzoesisch.Text = "Frans (Français)"
						.MenuSpanisch.Text = "Spaans (Español)"

					Case "French", "Franzoesisch"
						.MenuFranzoesisch.Checked = True
						.MenuFranzoesisch.Text = "Français"
						.MenuNiederlaendisch.Text = "Néerlandais (Nederlands)"
						.MenuDeutsch.Text = "Allemand (Deutsch)"
						.MenuEnglisch.Text = "Anglais (Englisch)"
						.MenuPolnisch.Text = "Polonais (Polski)"
						.MenuSpanisch.Text = "Espagnol (Español)"

					Case "Spanish", "Spanisch"
						.MenuSpanisch.Checked = True
						.MenuSpanisch.Text = "Español"
						.MenuFranzoesisch.Text = "Francés (Français)"
						.MenuNiederlaendisch.Text = "Holandés (Nederlands)"
						.MenuDeutsch.Text = "Alemán (Deutsch)"
						.MenuEnglisch.Text = "Inglés (Englisch)"
						.MenuPolnisch.Text = "Polaco (Polski)"

				End Select

			End With

			' Writes a log entry only in debug mode.
			If DebugMode Then WriteLogFile("PRC: " & cMethodName & "; FirstFormTranslated = done", "UebersetzungHauptmaskeLaden")
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Copies entries of Lng.Registerkarten, up to index 61, plus single entries of
	''' Lng.Einstellungen, Lng.Menu and Lng.Context, into the tab pages, labels, grid headers, hints
	''' and tooltips of FrmHaupt. Each tab page and its matching label share one entry. As in the
	''' menu routine, the first failing lookup ends the method through the catch.
	''' </summary>
	Private Sub UebersetzungRegistriekartenLaden()
		Dim cMethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

		Try

			With FrmHaupt
				.EinzelllaufRegister.Text = Lng.Registerkarten(1)
				.LblSingle.Text = Lng.Registerkarten(1)
				.MehrfacheLaufRegister.Text = Lng.Registerkarten(2)
				.LblMulti.Text = Lng.Registerkarten(2)
				.tbx_PPFilter.Hint = Lng.Registerkarten(3)
				.PalettenLaufRegister.Text = Lng.Registerkarten(17)
				.LblPallet.Text = Lng.Registerkarten(17)
				.RemotePanelRegister.Text = Lng.Registerkarten(38)
				.LblRemote.Text = Lng.Registerkarten(38)
				.LblSeachBy.Text = Lng.Einstellungen(96)
				Dim cbSearchBy As CustControl.CustomComboBox = .CbSearchBy
				SetSearchSource(cbSearchBy)

				' Grid columns are looked up by name. If a name is not present, Columns returns
				' Nothing, setting HeaderText throws, and every control after it keeps its old
				' text.
				.dgvMessauftragEinzell.Columns("Nummer_Einzell").HeaderText = Lng.Registerkarten(4)
				.dgvMessauftragEinzell.Columns("Grafik_Einzell").HeaderText = Lng.Registerkarten(5)
				.dgvMessauftragEinzell.Columns("Programm_Einzell").HeaderText = Lng.Registerkarten(6)
				.dgvMessauftragEinzell.Columns("Pfad_Einzell").HeaderText = Lng.Registerkarten(7)
				.dgvMessauftragEinzell.Columns("Barcode_Einzell").HeaderText = Lng.Registerkarten(8)
				.dgvMessauftragEinzell.Columns("BildPfad_Einzell").HeaderText = Lng.Registerkarten(9)

				.dgvMessauftragMehrfachlauf.Columns("Nummer_Mehrfach").HeaderText = Lng.Registerkarten(11)
				.dgvMessauftragMehrfachlauf.Columns("Programm_Mehrfach").HeaderText = Lng.Registerkarten(12)
				.dgvMessauftragMehrfachlauf.Columns("Pfad_Mehrfach").HeaderText = Lng.Registerkarten(13)
				.dgvMessauftragMehrfachlauf.Columns("Freigabe_Mehrfach").HeaderText = Lng.Registerkarten(14)
				.dgvMessauftragMehrfachlauf.Columns("Kommentar_Mehrfach").HeaderText = Lng.Registerkarten(30)


				.dgvMessauftragListen.Columns("Nummer_Liste").HeaderText = Lng.Registerkarten(31)
				.dgvMessauftragListen.Columns("Grafik_Liste").HeaderText = Lng.Registerkarten(32)
				.dgvMessauftragListen.Columns("Liste_Liste").HeaderText = Lng.Registerkarten(33)
				.dgvMessauftragListen.Columns("Pfad_Liste").HeaderText = Lng.Registerkarten(34)
				' Entry 8 serves as the barcode header in several grids. The list grid and the
				' pallet grid reuse entries 31, 32 and 34 under column names of the same spelling.
				.dgvMessauftragListen.Columns("Barcode_Liste").HeaderText = Lng.Registerkarten(8)

				.dgvMessauftragListenPalettenlauf.Columns("Nummer_Liste").HeaderText = Lng.Registerkarten(31)
				.dgvMessauftragListenPalettenlauf.Columns("Grafik_Liste").HeaderText = Lng.Registerkarten(32)
				.dgvMessauftragListenPalettenlauf.Columns("Programm_Liste").HeaderText = Lng.Registerkarten(6)
				.dgvMessauftragListenPalettenlauf.Columns("Pfad_Liste").HeaderText = Lng.Registerkarten(34)
				.dgvMessauftragListenPalettenlauf.Columns("Barcode_Liste").HeaderText = Lng.Registerkarten(8)

				.rbt_AnsichtListe.Text = Lng.Registerkarten(35)
				.rbt_AnsichtListen.Text = Lng.Registerkarten(36)
				.grp_Anzeigemodus.Text = Lng.Registerkarten(37)
				.grpAnzeigemodusPalettenlauf.Text = Lng.Registerkarten(37)
				.rbtAnsichtProgrammeinstellungen.Text = Lng.Menu(40)
				.rbtAuflistungPalettenlauf.Text = Lng.Menu(41)

				.Lbl_SpannplatzRichtungBeschriftung.Text = Lng.Registerkarten(18)
				.Lbl_ReihenRichtungBeschriftung.Text = Lng.Registerkarten(19)
				.Lbl_Anzahl.Text = Lng.Registerkarten(20)
				.Lbl_Offset.Text = Lng.Registerkarten(21)

				.lbl_PPBeschriftung.Text = Lng.Registerkarten(22)
				.Lbl_AktuellerLauf.Text = Lng.Registerkarten(23)


				.Lbl_AnzahlDerTeile.Text = Lng.Registerkarten(26)
				.cbx_ProgrammAmEndeSchliessen.Text = Lng.Registerkarten(27)
				.cbx_VariableCurRunImPPAktuallisieren.Text = Lng.Registerkarten(28)
				.cbx_KommentarVariableAktuallisieren.Text = Lng.Registerkarten(29)

				' Entry 52 is a template containing {0}; here it is shown with 00:00:00 in that
				' place.
				.LblTimeRemaining.Text = Lng.Registerkarten(52).Replace("{0}", "00:00:00")
				.LblCurrentPlace.Text = Lng.Registerkarten(53)
				' For entry 60 the placeholder and the space before it are both removed, so a text
				' such as "Pallet {0}" becomes "Pallet".
				.LblCurrentPallet.Text = Lng.Registerkarten(60).Replace(" {0}", "")

				' All tooltips go through the single ToolTipFirst component, one SetToolTip call
				' per control.
				.ToolTipFirst.SetToolTip(.but_PPHinzu, Lng.Registerkarten(15))
				.ToolTipFirst.SetToolTip(.but_MessungStarten, Lng.Registerkarten(16))
				.ToolTipFirst.SetToolTip(.BtLoadRoutine, Lng.Registerkarten(24))
				.ToolTipFirst.SetToolTip(.but_Palettenprogramm_Start, Lng.Registerkarten(25))

				.ToolTipFirst.SetToolTip(.cbx_ListeDerExtAusrichtungen, Lng.Menu(49))

				.LblEraseHit.Text = Lng.Registerkarten(42)
				.LblContinue.Text = Lng.Registerkarten(40)
				.LblStop.Text = Lng.Registerkarten(41)
				.LblCancel.Text = Lng.Registerkarten(39)
				.LblPause.Text = Lng.Registerkarten(54)

				.ToolTipFirst.SetToolTip(.PbDeselectAllPlaces, Lng.Registerkarten(49))
				.ToolTipFirst.SetToolTip(.PbSelectAllPlaces, Lng.Registerkarten(51))

				.ToolTipFirst.SetToolTip(.butEraseHit, Lng.Registerkarten(42))
				.ToolTipFirst.SetToolTip(.butContinue, Lng.Registerkarten(40))
				.ToolTipFirst.SetToolTip(.butStop, Lng.Registerkarten(41))
				.ToolTipFirst.SetToolTip(.butCancel, Lng.Registerkarten(39))
				.ToolTipFirst.SetToolTip(.ChkAllPlaces, Lng.Registerkarten(49))

				.ToolTipFirst.SetToolTip(.BtClearList, Lng.Context(19))
				.ToolTipFirst.SetToolTip(.BtClearUnlocked, Lng.Context(20))
				.ToolTipFirst.SetToolTip(.BtClearLocked, Lng.Context(21))


				With .DgvMultiPallet
					' DgvMultiPallet headers are set only when the grid already has columns and
					' the first pallet of MultiPallet is not Nothing; otherwise the grid keeps its
					' current headers. Each of the four columns is found by name first and then
					' addressed by its index.
					If .ColumnCount > 0 Then
						Dim cPallet As PalletRun.Multi.ClsPallets = MultiPallet.Pallets(0)
						If cPallet IsNot Nothing Then
							Dim iNameStelle As Integer = .Columns("PalletName").Index
							Dim iAlignStelle As Integer = .Columns("Alignment").Index
							Dim iOffsetStelle As Integer = .Columns("StartOffset").Index
							Dim iCodeStelle As Integer = .Columns("StartCode").Index

							.Columns(iNameStelle).HeaderText = Lng.Registerkarten(61)
							.Columns(iAlignStelle).HeaderText = Lng.Menu(37)
							.Columns(iOffsetStelle).HeaderText = Lng.Menu(36)
							.Columns(iCodeStelle).HeaderText = Lng.Registerkarten(8)
						End If
					End If
				End With

				.TbStartCode.Hint = Lng.Registerkarten(10)
				.RbMultiPallet.Text = Lng.Registerkarten(56)
				.TbMultiPalletName.Hint = Lng.Registerkarten(58)
				.ToolTipFirst.SetToolTip(.PbLoadMultiPallet, Lng.Registerkarten(57))
				.ToolTipFirst.SetToolTip(.PbSaveMultiPallet, Lng.Registerkarten(59))

			End With

			If DebugMode Then WriteLogFile("PRC: " & cMethodName & "; TabsTranslated = done", "UebersetzungRegistriekartenLaden")
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub


	''' <summary>
	''' Maps LicenseValid.Volume 1, 2 and 3 to InfoUeber entries 13, 14 and 15. Any other value
	''' returns the current cUeber unchanged, and an exception returns "".
	''' </summary>
	Public Function SpracheLizenzVariante() As String
		Try
			Select Case LicenseValid.Volume
				Case 1
					cUeber = Lng.InfoUeber(13)
				Case 2
					cUeber = Lng.InfoUeber(14)
				Case 3
					cUeber = Lng.InfoUeber(15)
			End Select
			Return cUeber
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return ""
	End Function

	''' <summary>
	''' Maps LicenseValid.Type 1 and 2 to InfoUeber entries 16 and 17, and type 3 to entry 26 rather
	''' than 18. Other values return the current cUeber unchanged. The result is logged in debug
	''' mode, and an exception returns "".
	''' </summary>
	Public Function SpracheLizenzArt() As String
		Dim cMethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

		Try
			Select Case LicenseValid.Type
				Case 1
					cUeber = Lng.InfoUeber(16)
				Case 2
					cUeber = Lng.InfoUeber(17)
				Case 3
					cUeber = Lng.InfoUeber(26)
			End Select
			If DebugMode Then WriteLogFile("PRC: " & cMethodName & "; LicType = " & cUeber, "SpracheLizenzArt")
			Return cUeber
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return ""
	End Function

	''' <summary>
	''' Returns InfoUeber entry 18 when ExpiryDate equals "unbegrenzt" in any letter case, and
	''' otherwise the raw ExpiryDate text. For example, "UNBEGRENZT" becomes entry 18, while a date
	''' string is passed through as it is. Unlike the other two functions, it assigns cUeber on
	''' every path that does not throw. If ExpiryDate is Nothing, ToLower throws, and the catch
	''' leads to "".
	''' </summary>
	Public Function SpracheLizenzDauer() As String
		Dim cMethodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

		Try
			If LicenseValid.ExpiryDate.ToLower = "unbegrenzt" Then
				cUeber = Lng.InfoUeber(18)
			Else
				cUeber = LicenseValid.ExpiryDate
			End If
			If DebugMode Then WriteLogFile("PRC: " & cMethodName & "; LicDuration = " & cUeber, "SpracheLizenzDauer")
			Return cUeber
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
		Return ""
	End Function
End Module
