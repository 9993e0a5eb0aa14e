' Switches the main form between its list, single-list, pallet-run, program-settings and
' multi-pallet views, and feeds routines into a multi-pallet run from a barcode scan, a dropped
' .PRG file or a JSON pallet file. Each view handler acts only when its radio button becomes
' checked. It sets the visibility and enabled state of menus, grids and panels, then calls
' SchowTitle, ObjekteFuerBarcodeAktivieren and usually ShowPlayButton, so the title, barcode
' objects and start button follow the chosen view. The scan and drop paths both go through
' RoutineForMultiPallet and then SetPalletValues with the last index of MultiPallet.Pallets.
' APPSetting flags and the shared MultiPallet object decide most of this. Most handlers catch
' exceptions and pass the stack trace to WriteError.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Environment
Imports System.IO
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.UsbBarcodeScanner
Imports PCDMIS_OI.Utils


Imports PCDMIS_OI.CustControl

#End Region

Partial Public Class FrmHaupt
	Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region


	''' <summary>
	''' Shows or hides the barcode start box for the current tab and setting, moves focus, colours
	''' the barcode menu entry, and toggles hover handling on the three job grids. On the tab
	''' matching Lng.Registerkarten(17), visibility changes only while the pallet-run list button is
	''' checked; otherwise the box keeps its previous state.
	''' </summary>
	Private Sub BarcodeAktivieren()
		Dim scanningEnabled As Boolean = True
		Try

			Select Case RegisterKarten.SelectedTab.Text
				Case Lng.Registerkarten(17)
					'Palettenlauf
					If rbtAuflistungPalettenlauf.Checked Then
						tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
					End If
				Case Else
					tbxBarkodeStart.Visible = APPSetting.StartMitBarCodeActiv
			End Select


			' scanningEnabled is always True, so this tests the setting itself. When scanning is
			' off, focus returns to the form and TimerBarcodeActiviert is stopped.
			If APPSetting.StartMitBarCodeActiv = scanningEnabled Then
				tbxBarkodeStart.Focus()
				MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
			Else
				Me.Focus()
				MenueBarcodeFileReadingActivate.BackColor = Color.Red
				TimerBarcodeActiviert.Stop()
			End If

			' While barcode start is active the CellMouseEnter handler is detached from every job
			' grid, and it is attached again when the setting is off.
			For Each dgvJob As DataGridView In {dgvMessauftragEinzell, dgvMessauftragListen, dgvMessauftragListenPalettenlauf}

				If APPSetting.StartMitBarCodeActiv Then
					RemoveHandler dgvJob.CellMouseEnter, AddressOf DgvJob_CellMouseEnter
				Else
					AddHandler dgvJob.CellMouseEnter, AddressOf DgvJob_CellMouseEnter
				End If

			Next
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

#Region "Ansichtsmodus"

#Region "Umschaltung Listen/Einzeldarstellung"

#Region "Rbt_AnsichtListen_CheckedChanged"

	''' <summary>
	''' Handlers only act on Checked = True, so switching views runs only the logic of the newly
	''' selected button, not the one being cleared.
	''' </summary>
	Private Sub Rbt_AnsichtListen_CheckedChanged(
		sender As Object,
		e As EventArgs) _
		Handles rbt_AnsichtListen.CheckedChanged

		Try

			Dim vRbtnAnsichtListen As RadioButton = CType(sender, RadioButton)
			Dim varDgvMessauftragMehrfachlauf As DataGridView = dgvMessauftragMehrfachlauf

			If vRbtnAnsichtListen.Checked Then

				' Inside this branch Checked is True, so "Not Checked" is always False. The
				' multi-run grid, load/remove panel and job menu are hidden, and the list grid and
				' list menus are shown.
				varDgvMessauftragMehrfachlauf.Visible = Not vRbtnAnsichtListen.Checked
				dgvMessauftragListen.Visible = vRbtnAnsichtListen.Checked
				ListeMenu.Visible = vRbtnAnsichtListen.Checked
				NeuMenue.Visible = vRbtnAnsichtListen.Checked
				ListeLadenMenu.Visible = vRbtnAnsichtListen.Checked
				ListeSpeichernMenu.Visible = vRbtnAnsichtListen.Checked
				PanLoadRemove.Visible = Not vRbtnAnsichtListen.Checked
				ImportMenu.Visible = False
				MessauftragMenu.Visible = Not vRbtnAnsichtListen.Checked


				Call SchowTitle()
				Call ObjekteFuerBarcodeAktivieren()

				' In this view the start button is always hidden, unlike the other views, which
				' ask ShowPlayButton.
				butStartPalletRun.Visible = False
				Pic_Gruppe.BorderStyle = BorderStyle.None

			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

#End Region

#Region "Rbt_AnsichtListe_CheckedChanged"

	''' <summary>
	''' Inverse of the list view: the multi-run grid, load/remove panel and job menu are shown. The
	''' list grid, ListeMenu and the fixture grid are hidden, while New/Load/Save stay visible.
	''' </summary>
	Private Sub Rbt_AnsichtListe_CheckedChanged(
		sender As Object,
		e As EventArgs) _
		Handles rbt_AnsichtListe.CheckedChanged

		Try

			Dim vRbtnAnsichtListe As RadioButton = CType(sender, RadioButton)
			Dim varDgvMessauftragMehrfachlauf As DataGridView = dgvMessauftragMehrfachlauf

			If vRbtnAnsichtListe.Checked Then

				varDgvMessauftragMehrfachlauf.Visible = vRbtnAnsichtListe.Checked
				dgvFictureAssignment.Visible = False
				dgvMessauftragListen.Visible = Not vRbtnAnsichtListe.Checked
				ListeMenu.Visible = Not vRbtnAnsichtListe.Checked
				NeuMenue.Visible = vRbtnAnsichtListe.Checked
				ListeLadenMenu.Visible = vRbtnAnsichtListe.Checked
				ListeSpeichernMenu.Visible = vRbtnAnsichtListe.Checked
				PanLoadRemove.Visible = vRbtnAnsichtListe.Checked
				ImportMenu.Visible = False
				MessauftragMenu.Visible = vRbtnAnsichtListe.Checked

				Call SchowTitle()
				Call ObjekteFuerBarcodeAktivieren()

				butStartPalletRun.Visible = ShowPlayButton()

				Pic_Gruppe.BorderStyle = BorderStyle.FixedSingle
			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

#End Region

#Region "rbtAuflistungPalettenlauf_CheckedChanged"

	Private Sub RbtAuflistungPalettenlauf_CheckedChanged(
		sender As Object,
		e As EventArgs) _
		Handles rbtAuflistungPalettenlauf.CheckedChanged

		Try

			Dim rb_AuflistungPalettenlauf As RadioButton = CType(sender, RadioButton)

			' These four menus follow Checked both ways, so clearing this button also hides them.
			' The remaining steps run only when it becomes checked.
			ListeMenu.Visible = rb_AuflistungPalettenlauf.Checked
			NeuMenue.Visible = rb_AuflistungPalettenlauf.Checked
			ListeLadenMenu.Visible = rb_AuflistungPalettenlauf.Checked
			ListeSpeichernMenu.Visible = rb_AuflistungPalettenlauf.Checked

			If rb_AuflistungPalettenlauf.Checked Then

				dgvFictureAssignment.Visible = False
				dgvMessauftragListenPalettenlauf.Visible = True
				ImportMenu.Visible = False
				' The external alignment list and pallet configuration button are disabled in this
				' view. The program-settings view enables them again unless input is locked.
				cbx_ListeDerExtAusrichtungen.Enabled = False
				butConfigPallet.Enabled = False
				Call SchowTitle()
				Call ObjekteFuerBarcodeAktivieren()

				butStartPalletRun.Visible = ShowPlayButton()
			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

#End Region

#Region "rbtAnsichtProgrammeinstellungen_CheckedChanged"

	''' <summary>
	''' Delegates to AnsichtProgrammeinstellungen so the same view switch can also be triggered with
	''' a flag outside the event.
	''' </summary>
	Private Sub RbtAnsichtProgrammeinstellungen_CheckedChanged(
				ByVal sender As Object,
				ByVal e As EventArgs) Handles rbtAnsichtProgrammeinstellungen.CheckedChanged

		Dim rb_AnsichtProgrammeinstellungen As RadioButton = CType(sender, RadioButton)

		Call AnsichtProgrammeinstellungen(rb_AnsichtProgrammeinstellungen.Checked)

	End Sub

	''' <summary>
	''' Closes FrmContext and hides the pallet-run grid before restoring the settings-view menus.
	''' Alignment and pallet configuration are re-enabled only when the parameter lock setting is
	''' off.
	''' </summary>
	Sub AnsichtProgrammeinstellungen(ByVal [checked] As Boolean)

		Try

			If [checked] Then


				CloseForm(FrmContext)

				dgvMessauftragListenPalettenlauf.Visible = False
				ListeMenu.Visible = False
				ImportMenu.Visible = False
				NeuMenue.Visible = True
				ListeLadenMenu.Visible = True
				ListeSpeichernMenu.Visible = True

				If Not APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren Then
					cbx_ListeDerExtAusrichtungen.Enabled = True
					butConfigPallet.Enabled = True
				End If
				' Both buttons read the fixture grid's visibility before the block below may show
				' it. If the grid is shown there, they keep the state they got from its earlier
				' visibility.
				PbSelectAllPlaces.Enabled = dgvFictureAssignment.Visible
				PbDeselectAllPlaces.Enabled = dgvFictureAssignment.Visible

				SchowTitle()

				Dim sName As String = lbl_AusgewaehltesProgramm.Text

				' The fixture grid is shown only when the setting is on, the selected-program
				' label holds the path of an existing file, and the grid already has rows.
				If APPSetting.NachLadenVomProgrammZuVorrichtungWechseln Then
					If IO.File.Exists(sName) Then
						If dgvFictureAssignment.RowCount > 0 Then

							SizeRowsColsFictureAssignment()
							dgvFictureAssignment.Visible = True

						End If
					End If
				End If

				Call ObjekteFuerBarcodeAktivieren()

				butStartPalletRun.Visible = ShowPlayButton()

				tbx_AnzahlDerTeile.Focus()

			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

#End Region

#Region "RbMultiPallet_CheckedChanged"

	''' <summary>
	''' SetMultiPallet suspends and resumes layout itself as well; the nested pairs balance, so
	''' layout runs once the outer ResumeLayout is reached.
	''' </summary>
	Private Sub RbMultiPallet_CheckedChanged(
				sender As Object,
				e As EventArgs) Handles RbMultiPallet.CheckedChanged

		Dim rb As RadioButton = CType(sender, RadioButton)
		RegisterKarten.SuspendLayout()
		Call SetMultiPallet(rb)
		RegisterKarten.ResumeLayout()

	End Sub

	''' <summary>
	''' Every toggle first discards the Pallets list, the multi-pallet file path and
	''' StartPictureShowed. MultiPallet.Use then mirrors the button, and the pallet-run list grid is
	''' hidden.
	''' </summary>
	Private Sub SetMultiPallet(rb As RadioButton)

		RegisterKarten.SuspendLayout()

		Try

			Dim dgv As DataGridView = dgvFictureAssignment
			Dim tDgv As DataGridView = DgvMultiPallet
			Dim tlp As TableLayoutPanel = TlpMultiPallet

			' reset Pallets, MultiPallet filepath and StartPictureShowed
			Pallets = New List(Of Integer)
			MultiPallet.FilePath = Nothing
			StartPictureShowed = False

			MultiPallet.Use = rb.Checked
			If rb.Checked Then

				' The parameter lock setting drives both enable helpers, so locked input leaves
				' variables and pallet controls read-only.
				Dim disable As Boolean =
						APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren

				CloseForm(FrmContext)
				SchowTitle()

				pic_Teil.Visible = False
				ListeMenu.Visible = False
				ImportMenu.Visible = False
				grb_StartOffsets.Visible = True
				grb_PalettenLaufParameter.Visible = True
				grb_BereicheTabelle.Visible = False
				grb_VariablenTabelle.Visible = False

				' parameter inputs for variables
				EingabemoeglichkeitParameterPalettenlauf(disable)

				' parameter inputs for pallets
				PalletControlsEnableState(disable)

				dgvMessauftragListenPalettenlauf.Visible = False

				' Multi-pallet mode takes codes through TbStartCode. Active barcode-from-file
				' reading is switched off via ContextBarcodeActivate and its timer, and
				' tbxBarkodeStart is hidden.
				If APPSetting.StartMitBarCodeActiv Then
					ContextBarcodeActivate(Lng.Menu(44))
					TimerCopyBarcodeFromFile.Enabled = False
				End If

				tbxBarkodeStart.Visible = False
				MenueBarcodeFileReadingActivate.Visible = False
				MRManuelLoaded = False

				' TbStartCode is shown only if DgvRow returns something for the Barcode_Liste
				' column. That column is what TbStartCode_KeyDown matches codes against.
				Dim row = DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste")
				TbStartCode.Visible = row IsNot Nothing

				PbEnabledState(TlpMultiPallet, PbLoadMultiPallet)


				' A Nothing MultiPallet or Pallets makes the comparison Nothing, which counts as
				' False. Only a bound grid with at least one pallet makes the first pallet current
				' and selects its name cell.
				If tDgv.DataSource IsNot Nothing AndAlso
					 MultiPallet?.Pallets?.Count > 0 Then

					Dim p = MultiPallet.Pallets(0)

					If p IsNot Nothing Then

						MultiPallet.CurPallet = p

						Dim palletNameColIndex = tDgv.Columns("PalletName").Index
						Dim alignmentColIndex = tDgv.Columns("Alignment").Index
						Dim startOffsetColIndex = tDgv.Columns("StartOffset").Index
						Dim startCodeColIndex = tDgv.Columns("StartCode").Index

						' The start-offset column appears only when MultiPallet.UseDefinedOffset
						' is set; the start-code column is always shown.
						tDgv.Columns(startOffsetColIndex).Visible = MultiPallet.UseDefinedOffset
						tDgv.Columns(startCodeColIndex).Visible = True

						If Not tDgv.Columns(startOffsetColIndex).Visible AndAlso
							 Not tDgv.Columns(startCodeColIndex).Visible Then
							tDgv.Columns(palletNameColIndex).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
						End If

						SetPalletValues(0)
						Dim cell = tDgv(palletNameColIndex, 0)
						cell.Selected = True

					End If

				End If

				Call TlpMultiPalletHeight(tlp, tDgv)
				tlp.Visible = True

				UseTlpDragDrop(tDgv)

				SizeRowsColsFictureAssignment()

				' With fixture rows present but no pallets listed, SetPalletValues is called with
				' -1 instead of a pallet index.
				If dgv.RowCount > 0 AndAlso
					 tDgv.RowCount <= 0 Then
					SetPalletValues(-1)
				End If

				' The fixture grid is shown only when it has columns to display.
				dgv.Visible = dgv.ColumnCount > 0

				butStartPalletRun.Visible = ShowPlayButton()

				tbx_AnzahlDerTeile.Focus()

			Else

				' Leaving multi-pallet mode with a bound pallet grid resets the program label to
				' "...", drops the current pallet and clears the selection. It also empties the
				' fixture grid to zero columns and rows.
				TbStartCode.Visible = False
				TlpMultiPallet.Visible = False

				If tDgv.DataSource IsNot Nothing Then
					lbl_AusgewaehltesProgramm.Text = "..."
					MultiPallet.CurPallet = Nothing
					tDgv.ClearSelection()
					dgv.ColumnCount = 0
					dgv.RowCount = 0
					dgv.Visible = False
				End If


			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		Finally
			RegisterKarten.ResumeLayout()
			RegisterKarten.PerformLayout()
		End Try


	End Sub

	''' <summary>
	''' In Pan1, the pallet configuration button is always disabled and TbStartCode always enabled.
	''' The program label, selection label and load button follow ProgrammAuswahlSperren, and every
	''' other control is disabled when disable is True.
	''' </summary>
	Sub PalletControlsEnableState(disable As Boolean)

		Try

			For Each ctrl As Control In Pan1.Controls
				If ctrl Is butConfigPallet Then
					ctrl.Enabled = False
				ElseIf ctrl Is TbStartCode Then
					ctrl.Enabled = True
				ElseIf ctrl Is lbl_PPBeschriftung Or
							ctrl Is lbl_AusgewaehltesProgramm Or
							ctrl Is BtLoadRoutine Then
					ctrl.Enabled = Not APPSetting.ProgrammAuswahlSperren
				Else
					ctrl.Enabled = Not disable
				End If
			Next

			' Start-offset controls are handled one level deep: each direct child and that child's
			' own children, not deeper descendants.
			For Each ctrl As Control In grb_StartOffsets.Controls
				ctrl.Enabled = Not disable
				If Not ctrl.HasChildren Then Continue For
				For Each c As Control In ctrl.Controls
					c.Enabled = Not disable
				Next
			Next

			' Only TextBox children of the pallet-run parameter group are affected; labels and
			' other controls keep their state.
			For Each ctrl In grb_PalettenLaufParameter.Controls.OfType(Of TextBox)
				ctrl.Enabled = Not disable
			Next
		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

#End Region

#End Region

#End Region


#Region "Barcodescanner"

	''' <summary>
	''' The scanned text is only placed into TbStartCode. Setting Text does not raise KeyDown, so
	''' the code is processed when Enter arrives there. On failure the scanner is stopped before
	''' logging.
	''' </summary>
	Private Sub BarcodeScanned(sender As Object, e As BarcodeScannedEventArgs)

		Try
			If Not TbStartCode.Focused Then TbStartCode.Focus()

			TbStartCode.Text = e.Barcode

		Catch ex As Exception
			scanner?.Stop()
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

	''' <summary>
	''' Walks down through nested ContainerControl.ActiveControl links and returns the innermost
	''' control. A non-container argument is returned unchanged, and Nothing is returned when a
	''' container has no active control.
	''' </summary>
	Private Function GetFocusedControl(ctr As Control) As Control

		Dim container = TryCast(ctr, ContainerControl)

		Do While (container IsNot Nothing)
			ctr = container.ActiveControl
			container = TryCast(ctr, ContainerControl)
		Loop

		Return ctr

	End Function

	Private Sub TbStartCode_VisibleChanged(sender As Object, e As EventArgs) Handles TbStartCode.VisibleChanged
		Try

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Runs only on Enter with non-blank text while multi-pallet mode is in use. ts keeps the raw
	''' input, and s becomes the start code mapped by MyStartBarcodeString.
	''' </summary>
	Private Sub TbStartCode_KeyDown(sender As Object, e As KeyEventArgs) Handles TbStartCode.KeyDown

		Try


			If e.KeyCode = Keys.Enter Then

				Dim s As String
				Dim tb = CType(sender, CustControl.CustomTextBox)
				Dim ts = tb.Text
				s = tb.Text

				If Not String.IsNullOrWhiteSpace(ts) AndAlso
					MultiPallet.Use Then

					' With a debugger attached, a leading "e" is dropped, so typing "e123" is
					' handled as "123".
					If Debugger.IsAttached AndAlso
						ts.StartsWith("e") Then
						ts = ts.Substring(1)
					End If
					s = MyStartBarcodeString(ts)

					If Not String.IsNullOrEmpty(s) Then

						' Rows whose Barcode_Liste is Nothing are skipped; with duplicate codes
						' the first matching row wins.
						Dim row = dgvMessauftragListenPalettenlauf.Rows.Cast(Of Object).
						Select(Function(r) DirectCast(r, DataGridViewRow)).
						Where(Function(r) CStr(r.Cells("Barcode_Liste").Value) IsNot Nothing AndAlso
													CStr(r.Cells("Barcode_Liste").Value) = s).
						Select(Function(r) r).FirstOrDefault

						If row IsNot Nothing Then

							' The routine path joins the displayed Pfad_Liste and Programm_Liste
							' values, e.g. "C:\R" and "a.PRG" give "C:\R\a.PRG".
							Dim routineName As String = Path.Combine(CStr(row.Cells("Pfad_Liste").FormattedValue),
																	 CStr(row.Cells("Programm_Liste").FormattedValue))
							If DebugMode Then _
							WriteLogFile($"Routine from pallet list = {routineName}", NameOf(TbStartCode_KeyDown))

							If RoutineForMultiPallet(routineName, s) Then
								MultiPallet.CurPallet.ScanCode = ts
								MultiPallet.CurPallet.StartCode = s
								MultiPallet.CurPallet.LoadedUsingScanner = True

								' image assignment
								Dim img = CType(row.Cells("BildPfad_Liste").Value, String)
								If Not String.IsNullOrEmpty(img) Then
									MultiPallet.CurPallet.Image = img
								Else
									MultiPallet.CurPallet.Image = ImageFileRoutineBased(MultiPallet.CurPallet.Routine)
								End If

								SetPalletValues(MultiPallet.Pallets.Count - 1)
							End If

						Else
							' An unmatched code is reported with the mapped value, while an empty
							' mapping below reports the raw input instead.
							StartCodeNotAssigned(s)
						End If

					Else
						If Not String.IsNullOrEmpty(ts) Then
							StartCodeNotAssigned(ts)
						End If
					End If

					' The box is cleared and refocused whatever the outcome, ready for the next
					' scan.
					tb.Text = Nothing
					tb.Focus()
				End If
			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try
	End Sub

	''' <summary>
	''' Handlers are removed before being added, so repeated calls from SetMultiPallet leave at most
	''' one subscription. Removing an unattached handler does nothing. Dropping is allowed only
	''' while program selection is not locked.
	''' </summary>
	Private Sub UseTlpDragDrop(dgv As DataGridView)

		Try

			If dgv IsNot Nothing Then

				' avoid multiple instance call
				RemoveHandler dgv.DragDrop, AddressOf DgvDragDrop
				RemoveHandler dgv.DragEnter, AddressOf DgvDragEnter

				Dim allowDrop As Boolean = (Not APPSetting.ProgrammAuswahlSperren)
				dgv.AllowDrop = allowDrop

				If allowDrop Then
					AddHandler dgv.DragDrop, AddressOf DgvDragDrop
					AddHandler dgv.DragEnter, AddressOf DgvDragEnter
				End If
			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

	Private Sub DgvDragDrop(sender As Object, e As DragEventArgs)

		Try

			Dim dgv = TryCast(sender, DataGridView)
			If dgv IsNot Nothing AndAlso
				 dgv.AllowDrop Then

				' Only the first file with a .PRG extension, in any letter case, is used. Dropping
				' "a.txt", "B.prg" and "c.PRG" loads "B.prg" with no start code.
				Dim dropFiles As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

				If dropFiles.Count > 0 Then
					Dim files As String() = dropFiles.
						Where(Function(x) Path.GetExtension(x).Equals(".PRG", StringComparison.OrdinalIgnoreCase)).
						Select(Function(x) x).ToArray

					If files.Length > 0 Then
						If RoutineForMultiPallet(files(0), Nothing) Then
							SetPalletValues(MultiPallet.Pallets.Count - 1)
						End If
					End If
				End If

			End If

		Catch ex As Exception
			' Any exception sets the drop effect to None before it is logged.
			e.Effect = DragDropEffects.None
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

	Private Sub DgvDragEnter(sender As Object, e As DragEventArgs)
		' Copy is offered only for file drops; other data keeps the default effect None, so the
		' grid refuses it.
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
	End Sub

	''' <summary>
	''' A left click opens a JSON file dialog in the remembered folder, and on OK that folder is
	''' saved back to the setting. The file is read as PalletRun.Root, and only a MultiPallet
	''' section is accepted.
	''' </summary>
	Private Sub PbLoadMultiPallet_MouseDown(sender As Object, e As MouseEventArgs) Handles PbLoadMultiPallet.MouseDown

		Try

			If e.Button = MouseButtons.Left Then

				Using fd As OpenFileDialog = New OpenFileDialog With {
					.Filter = "MultiPallet files (*.json)|*.json",
					.DefaultExt = ".json",
					.InitialDirectory = APPSetting.MultiplePallet.InitDir,
					.Multiselect = False}

				If fd.ShowDialog = DialogResult.OK Then

					APPSetting.MultiplePallet.InitDir = Path.GetDirectoryName(fd.FileName)
					Dim jObj = ReadJsonFile(Of PalletRun.Root)(fd.FileName)

					If jObj?.MultiPallet IsNot Nothing Then

						MultiPallet.Name = jObj.MultiPallet.Name
						MultiPallet.FilePath = fd.FileName
						' A file without a pallet list gets an empty BindingList, so Count below
						' is safe and nothing is selected.
						MultiPallet.Pallets = If(jObj.MultiPallet.Pallets,
												 New BindingList(Of ClsPallets))

						SetMultiPalletDgvSource(MultiPallet.Pallets, 0)

						If MultiPallet.Pallets.Count > 0 Then
							SetPalletValues(0)

							MultiPallet.CurPallet = MultiPallet.Pallets(0)
						End If

					Else
						NotMultiPalletFile()

					End If
				End If
				End Using
			End If

		Catch ex As Exception
			WriteError(ex.StackTrace, True, False)
		End Try

	End Sub

#End Region

End Class
