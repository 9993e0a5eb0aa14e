Imports System.ComponentModel
Imports System.IO
Imports PCDMIS_OI.CustControl
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.PalletRun.Mdl_MultiPalletHelper
Imports PCDMIS_OI.Utils
Imports System.Math

Partial Public Class FrmHaupt
    Inherits Form

    ''' <summary>
    ''' Switches the page into or out of multi-pallet mode according to rb.Checked. Checking hides
    ''' the single-part controls, shows the offset and parameter groups, applies the parameter lock
    ''' and reselects the first pallet already held in MultiPallet.Pallets. Unchecking hides the
    ''' pallet table, clears the current pallet and empties the image assignment grid.
    ''' </summary>
    Private Sub SetMultiPallet(rb As RadioButton)
        ' Layout stays suspended while many controls change visibility at once; the Finally block
        ' always resumes it and forces one layout pass, even after an exception has been logged.
        RegisterKarten.SuspendLayout()

        Try
#Region "Local const"
            Dim dgvImageAssiged = dgvFictureAssignment
            Dim dgvPallets = DgvMultiPallet
            Dim tlpPallets = TlpMultiPallet
#End Region

            ' This resets the form's own integer list, not MultiPallet.Pallets, so pallets loaded
            ' earlier survive a switch out of and back into multi-pallet mode.
            Pallets = New List(Of Integer)

            ' With FilePath cleared, the save dialog's suggested name (Path.GetFileName of
            ' FilePath) is Nothing until the set is loaded or saved again.
            MultiPallet.FilePath = Nothing
            StartPictureShowed = False

            ' TbStartCode_KeyDown ignores Enter unless Use is True, so scanning only adds pallets
            ' while this radio button is checked.
            MultiPallet.Use = rb.Checked

            UpdateSavePlaceStatusVisibility()

            If rb.Checked Then
                ' The lock setting is read once and passed to both helpers, so parameter entry and
                ' control enabling follow the same value.
                Dim parametersBlock As Boolean = APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren

                CloseForm(FrmContext)

                SchowTitle()

                pic_Teil.Visible = False
                ListeMenu.Visible = False
                ImportMenu.Visible = False

                grb_StartOffsets.Visible = True
                grb_PalettenLaufParameter.Visible = True
                grb_BereicheTabelle.Visible = False  'Alt : True
                grb_VariablenTabelle.Visible = False

                EingabemoeglichkeitParameterPalettenlauf(parametersBlock)
                PalletControlsEnableState(parametersBlock)

                dgvMessauftragListenPalettenlauf.Visible = False

                If APPSetting.StartMitBarCodeActiv Then
                    ObjekteFuerBarcodeAktivieren()
                End If
                ' The old barcode box stays hidden whatever StartMitBarCodeActiv says; scanned
                ' codes are written into TbStartCode by BarcodeScanned instead.
                tbxBarkodeStart.Visible = False

                MenueBarcodeFileReadingActivate.Visible = False
                MRManuelLoaded = False

                ' The start code box is shown only when DgvRow returns a non-Nothing result for
                ' "Barcode_Liste" on the pallet-run list grid.
                TbStartCode.Visible = DgvRow(dgvMessauftragListenPalettenlauf, "Barcode_Liste") IsNot Nothing

                ' A USB scanner types into the form; BarcodeScanned puts each scan into TbStartCode.
                If scanner Is Nothing Then
                    scanner = New UsbBarcodeScanner.BarcodeScanner(Me)
                    AddHandler scanner.BarcodeScanned, AddressOf BarcodeScanned
                End If
                scanner.Start()

                'MultiPallet
                PalletRun.Mdl_MultiPalletHelper.PbEnabledState(TlpMultiPallet, PbLoadMultiPallet)
                ' Pallets?.Count yields Nothing when the list is Nothing, and Nothing > 0 gives a
                ' Nothing Boolean that AndAlso treats as False, so an unbound grid, a missing list
                ' or an empty list all skip the selection.
                If dgvPallets.DataSource Is Nothing = False AndAlso MultiPallet?.Pallets?.Count > 0 Then
                    Dim pall = MultiPallet.Pallets(0)
                    If pall IsNot Nothing Then
                        MultiPallet.CurPallet = pall
                        ' Columns are looked up by the ClsPallets property names, so the grid
                        ' columns must carry those names; a missing column returns Nothing, .Index
                        ' then throws, and the Catch logs it.
                        Dim colPalletName = dgvPallets.Columns(NameOf(ClsPallets.PalletName)).Index
                        Dim colAlignment = dgvPallets.Columns(NameOf(ClsPallets.Alignment)).Index
                        Dim colStartOffset = dgvPallets.Columns(NameOf(ClsPallets.StartOffset)).Index
                        Dim colStartCode = dgvPallets.Columns(NameOf(ClsPallets.StartCode)).Index
                        ' The start offset column follows UseDefinedOffset, while the start code
                        ' column is always shown.
                        dgvPallets.Columns(colStartOffset).Visible = MultiPallet.UseDefinedOffset
                        dgvPallets.Columns(colStartCode).Visible = True

                        If Not dgvPallets.Columns(colStartOffset).Visible AndAlso Not dgvPallets.Columns(colStartCode).Visible Then
                            dgvPallets.Columns(colPalletName).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        End If

                        ' The first pallet's values are loaded into the editors before its name
                        ' cell is selected.
                        SetPalletValues(0)
                        dgvPallets(colPalletName, 0).Selected = True
                    End If
                End If

                TlpMultiPalletHeight(tlpPallets, dgvPallets)
                tlpPallets.Visible = True
                ' Called on every mode switch; UseTlpDragDrop removes its handlers before adding
                ' them, so repeated switches never stack drop handlers.
                UseTlpDragDrop(dgvPallets)
                SizeRowsColsFictureAssignment()

                ' The image grid can still hold rows from a previous routine while no pallet rows
                ' exist; in that case SetPalletValues is called with -1.
                If dgvImageAssiged.RowCount > 0 AndAlso dgvPallets.RowCount <= 0 Then
                    SetPalletValues(-1)
                End If

                dgvImageAssiged.Visible = dgvImageAssiged.ColumnCount > 0
                ' Saving is possible only when the image assignment grid has rows.
                PbSaveMultiPallet.Enabled = (dgvImageAssiged.RowCount > 0)

                butStartPalletRun.Visible = ShowPlayButton()

                tbx_AnzahlDerTeile.Focus()
            Else
                TbStartCode.Visible = False
                TlpMultiPallet.Visible = False
                scanner?.Stop()

                ' Cleanup runs only for a bound pallet grid; the label is reset to "...", and zero
                ' columns and rows collapse the image grid before it is hidden.
                If dgvPallets.DataSource Is Nothing = False Then
                    lbl_AusgewaehltesProgramm.Text = "..."
                    MultiPallet.CurPallet = Nothing
                    dgvPallets.ClearSelection()
                    dgvImageAssiged.ColumnCount = 0
                    dgvImageAssiged.RowCount = 0
                    dgvImageAssiged.Visible = False
                End If
            End If

        Catch ex As Exception
            ' Only the stack trace is passed to the log, not the exception message.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        Finally
            RegisterKarten.ResumeLayout()
            RegisterKarten.PerformLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the parameter lock to the pallet page. Most direct children of Pan1 follow disable,
    ''' but butConfigPallet is always disabled and TbStartCode is always enabled, so scanning keeps
    ''' working while everything else is locked. The start offset group and the parameter text boxes
    ''' then follow the same flag.
    ''' </summary>
    Public Sub PalletControlsEnableState(disable As Boolean)
        Try
            For Each ctrMainPanel As Control In Pan1.Controls
                If ctrMainPanel Is butConfigPallet Then
                    ctrMainPanel.Enabled = False

                ElseIf ctrMainPanel Is TbStartCode Then
                    ctrMainPanel.Enabled = True

                ElseIf (ctrMainPanel Is lbl_PPBeschriftung Or
                    ctrMainPanel Is lbl_AusgewaehltesProgramm Or
                    ctrMainPanel Is BtLoadRoutine) Then

                    ctrMainPanel.Enabled = Not APPSetting.ProgrammAuswahlSperren

                Else
                    ctrMainPanel.Enabled = Not disable

                End If
            Next

            ' Every direct child of the start offset group is enabled or disabled together with
            ' the main panel.
            For Each ctr As Control In grb_StartOffsets.Controls
                ctr.Enabled = Not disable

                If ctr.HasChildren Then
                    For Each c As Control In ctr.Controls
                        c.Enabled = Not disable
                    Next
                End If
            Next

            ' OfType keeps only TextBox instances (including derived types) directly inside the
            ' parameter group; labels and other controls there keep their current state.
            Dim controlParameters = grb_PalettenLaufParameter.Controls.OfType(Of TextBox)()

            For Each ctr In controlParameters
                ctr.Enabled = Not disable
            Next

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the USB scanner: it only moves focus to TbStartCode and puts the barcode there.
    ''' The routine lookup and the pallet creation run later, in TbStartCode_KeyDown, when Enter
    ''' reaches that box.
    ''' </summary>
    Private Sub BarcodeScanned(sender As Object, e As UsbBarcodeScanner.BarcodeScannedEventArgs)
        Try
            If Not TbStartCode.Focused Then
                TbStartCode.Focus()
            End If

            TbStartCode.Text = e.Barcode
        Catch ex As Exception
            ' After any exception here the scanner is stopped, if there is one, and stays stopped;
            ' the error is then logged.
            scanner?.Stop()
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the ActiveControl chain down through nested ContainerControls until it reaches a
    ''' control that is not a container. For example, a form whose active control is a user control
    ''' holding a focused text box returns that text box. A container with no active control makes
    ''' the result Nothing.
    ''' </summary>
    Private Function GetFocusedControl(ctr As Control) As Control
        Dim container = TryCast(ctr, ContainerControl)

        While container IsNot Nothing
            ctr = container.ActiveControl
            container = TryCast(ctr, ContainerControl)

        End While

        Return ctr
    End Function

    Private Sub TbStartCode_VisibleChanged(sender As Object, e As EventArgs) Handles TbStartCode.VisibleChanged
    End Sub

    ''' <summary>
    ''' On Enter, turns the typed or scanned text into a start code and looks for the first matching
    ''' row of the pallet-run list. When one is found, a pallet is added for that row's program. The
    ''' scan code, the start code, the scanner flag and an image path are then written to
    ''' MultiPallet.CurPallet, and the last pallet is shown. Text that matches no row is reported
    ''' through StartCodeNotAssigned.
    ''' </summary>
    Private Sub TbStartCode_KeyDown(sender As Object, e As KeyEventArgs) Handles TbStartCode.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                Dim scanCode = DirectCast(sender, CustomTextBox).Text
                Dim startCode = DirectCast(sender, CustomTextBox).Text

                If Not String.IsNullOrWhiteSpace(scanCode) AndAlso MultiPallet.Use Then

                    ' Only when a debugger is attached, a leading lowercase "e" is removed, so
                    ' "e123" is processed as "123" and a lone "e" becomes an empty scan code.
                    If System.Diagnostics.Debugger.IsAttached AndAlso scanCode.StartsWith("e") Then
                        scanCode = scanCode.Substring(1)
                    End If

                    ' An empty or Nothing result from MyStartBarcodeString takes the ElseIf
                    ' branch, which reports the raw scan code. The stripped code from a lone "e"
                    ' is empty and is not reported.
                    startCode = MyStartBarcodeString(scanCode)
                    If Not String.IsNullOrEmpty(startCode) Then
                        Dim pathRoutine As String

                        ' FirstOrDefault takes the first row that ContainsTextBoxValue accepts;
                        ' later rows with the same code are never used.
                        Dim Row As DataGridViewRow = (From r In dgvMessauftragListenPalettenlauf.Rows.Cast(Of DataGridViewRow)()
                                                      Where ContainsTextBoxValue(r, startCode)
                                                      Select r).FirstOrDefault

                        If Not Row Is Nothing Then
                            ' The routine path joins the folder cell and the program cell, so
                            ' "Prg" and "Part.PRG" give "Prg\Part.PRG".
                            pathRoutine = Path.Combine(Row.Cells("Pfad_Liste").FormattedValue, Row.Cells("Programm_Liste").FormattedValue)

                            If DebugMode Then Mdl_ErrorLog.WriteLogFile($"Routine from pallet list = {pathRoutine}", NameOf(TbStartCode_KeyDown))

                            ' The codes below are stored only when the pallet was actually
                            ' appended; a failed add leaves the list unchanged.
                            If RoutineForMultiPallet(pathRoutine, startCode) Then
                                MultiPallet.CurPallet.ScanCode = scanCode
                                MultiPallet.CurPallet.StartCode = startCode
                                MultiPallet.CurPallet.LoadedUsingScanner = True
                                ' The image comes from the list row when its BildPfad_Liste cell
                                ' is filled; otherwise it is derived from the routine by
                                ' ImageFileRoutineBased.
                                Dim imagePath = CType(Row.Cells("BildPfad_Liste").Value, String)
                                If Not String.IsNullOrEmpty(imagePath) Then
                                    MultiPallet.CurPallet.Image = imagePath
                                Else
                                    MultiPallet.CurPallet.Image = mdlFunktionenBerechnungen.ImageFileRoutineBased(MultiPallet.CurPallet.Routine)
                                End If

                                SetPalletValues(MultiPallet.Pallets.Count - 1)
                            End If

                        Else
                            ' When no list row matches, the converted start code is reported, not
                            ' the raw scan.
                            StartCodeNotAssigned(startCode)
                        End If

                    ElseIf Not String.IsNullOrEmpty(scanCode) Then
                        StartCodeNotAssigned(scanCode)

                    End If

                    ' The box is cleared and refocused after every accepted Enter, whether or not
                    ' a pallet was added, so the next scan starts from empty text.
                    DirectCast(sender, CustomTextBox).Text = Nothing
                    DirectCast(sender, CustomTextBox).Focus()
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Removes both drop handlers first, which does nothing if they are not attached, and re-adds
    ''' them only when program selection is not locked. Repeated calls therefore leave at most one
    ''' subscription. AllowDrop is set to the same flag, which DgvDragDrop checks again.
    ''' </summary>
    Private Sub UseTlpDragDrop(dgv As DataGridView)
        Try
            If dgv IsNot Nothing Then
                RemoveHandler dgv.DragDrop, AddressOf DgvDragDrop
                RemoveHandler dgv.DragEnter, AddressOf DgvDragEnter

                Dim dragNDropIsAllowed As Boolean = APPSetting.ProgrammAuswahlSperren = False

                dgv.AllowDrop = dragNDropIsAllowed
                If dragNDropIsAllowed Then

                    AddHandler dgv.DragDrop, AddressOf DgvDragDrop
                    AddHandler dgv.DragEnter, AddressOf DgvDragEnter
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Of the dropped files only the first .PRG is used, matched without regard to case: "a.txt",
    ''' "B.prg", "c.PRG" selects "B.prg". Without any .PRG nothing happens. A dropped routine is
    ''' added without a start code, and the newly appended last pallet is then shown.
    ''' </summary>
    Private Sub DgvDragDrop(sender As Object, e As DragEventArgs)
        Try
            Dim myDgv = TryCast(sender, DataGridView)

            If myDgv IsNot Nothing AndAlso myDgv.AllowDrop Then
                Dim files = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

                If files.Count > 0 Then
                    'get the first prg file
                    Dim prgFiles = files.Where(Function(x) Path.GetExtension(x).Equals(".PRG", StringComparison.OrdinalIgnoreCase)).Select(Function(x) x).ToArray
                    If prgFiles.Length > 0 Then
                        If RoutineForMultiPallet(prgFiles(0)) Then
                            SetPalletValues(MultiPallet.Pallets.Count - 1)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' After a failure the drop effect is set to None before the error is logged.
            e.Effect = DragDropEffects.None
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect; other data keeps the default None, so the grid does not
    ''' accept it.
    ''' </summary>
    Private Sub DgvDragEnter(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub


    ''' <summary>
    ''' A left click opens a JSON pallet set and replaces the current name, path and pallet list
    ''' with its contents. The grid is rebound from index 0 and the first pallet is shown and made
    ''' current. A file that reads as Nothing or has no MultiPallet section is rejected through
    ''' NotMultiPalletFile.
    ''' </summary>
    Private Sub PbLoadMultiPallet_MouseDown(sender As Object, e As MouseEventArgs) Handles PbLoadMultiPallet.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                Using ofd As New OpenFileDialog With {
                    .Filter = $"MultiPallet files (*.json)|*.json",
                    .DefaultExt = ".json",
                    .InitialDirectory = APPSetting.MultiplePallet.InitDir,
                    .Multiselect = False
                }

                If ofd.ShowDialog = DialogResult.OK Then
                    ' The folder is remembered before the content is checked, so the next dialog
                    ' opens in the same place even after a rejected file.
                    APPSetting.MultiplePallet.InitDir = Path.GetDirectoryName(ofd.FileName)
                    Dim data = Mdl_JsonHandling.ReadJsonFile(Of PalletRun.Root)(ofd.FileName)
                    If data Is Nothing OrElse data.MultiPallet Is Nothing Then
                        NotMultiPalletFile()

                    Else
                        MultiPallet.Name = data.MultiPallet.Name
                        MultiPallet.FilePath = ofd.FileName
                        ' A file whose pallet list is null gets a new empty BindingList instead of
                        ' a Nothing list.
                        MultiPallet.Pallets = If(data.MultiPallet.Pallets, New BindingList(Of ClsPallets))
                        SetMultiPalletDgvSource(MultiPallet.Pallets, 0)
                        If MultiPallet.Pallets.Count > 0 Then
                            SetPalletValues(0)
                            MultiPallet.CurPallet = MultiPallet.Pallets(0)
                        Else
                            MultiPallet.CurPallet = Nothing
                        End If

                    End If
                End If
                End Using
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shared add path for the scanner, drag and drop, and the picker (routine Nothing). It loads
    ''' the routine's .val values into the shared editors, rebuilds the image grid and appends one
    ''' pallet built from the current APPSetting values. Returns True only when a pallet was
    ''' appended; a cancelled picker or any exception returns False.
    ''' </summary>
    Private Function RoutineForMultiPallet(routine As String, Optional startCode As String = Nothing) As Boolean
        ' The method's own name is passed to GetFileContent as the caller name.
        Dim nameOfSub As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            If routine Is Nothing Then
                Dim openFileDialog As New OpenFileDialog() With {
                    .Filter = Lng.SpeichernLadenMenu(3) & "  (*.PRG)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                    .FileName = "",
                    .InitialDirectory = PfadPalettenlaufStarten,
                    .Multiselect = False
                }

                If openFileDialog.ShowDialog() = DialogResult.OK Then
                    routine = openFileDialog.FileName
                    ' The remembered start folder always ends with a backslash.
                    PfadPalettenlaufStarten = Path.GetDirectoryName(openFileDialog.FileName) & "\"
                End If
            End If

            If routine IsNot Nothing Then
                lbl_AusgewaehltesProgramm.Text = routine

                ' The shared text boxes and settings are overwritten below, so the values of the
                ' pallet being edited are saved first whenever at least one pallet exists.
                If MultiPallet.Pallets.Count > 0 Then
                    SavePreviewValues()
                End If

                ' Any existing "ForTestReleasedList.ini" in the all-users settings folder is
                ' deleted on every add.
                Dim pathTempFile = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
                If File.Exists(pathTempFile) Then
                    File.Delete(pathTempFile)
                End If

                ' oldCount is both the new pallet's index and one less than its number: with 2
                ' pallets the new one gets PalletNumber 3, sits at index 2, and 2 is passed to
                ' CalculatedPlaces and SetMultiPalletDgvSource.
                Dim oldCount = MultiPallet.Pallets.Count

                ' The TextChanged handlers are detached so the programmatic writes below do not
                ' trigger them; AddPalletHandlers reattaches them once the image grid is rebuilt.
                RemovePalletHandlers()

#Region "LoadVal"
                ' The .val file sits beside the routine: "Part.PRG" becomes "Part.val".
                Dim filePath As String = Path.ChangeExtension(routine, ".val")
                mdlFunktionenBerechnungen.ValDateiLesen(filePath, False)
                LetzteEingabenPalettenlaufEinstellungenLaden(filePath)
#End Region

#Region "TextBox SetValue"
                tbx_StartOffsetX.Text = APPSetting.StartOffsetX
                tbx_StartOffsetY.Text = APPSetting.StartOffsetY
                tbx_StartOffsetZ.Text = APPSetting.StartOffsetZ

                Lbl_SpannplatzRichtung.Text = APPSetting.SpannplatzRichtung
                Lbl_ReihenRichtung.Text = APPSetting.ReihenRichtung
                tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = APPSetting.SpannplatzRichtungAnzahlDerVersaetze
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = APPSetting.ReihenRichtungAnzahlDerVersaetze
                tbx_SpannplatzRichtungOffset.Text = APPSetting.SpannplatzRichtungOffset
                tbx_ReihenRichtungOffset.Text = APPSetting.ReihenRichtungOffset

                tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
                ' The part count is the product of the two offset counts, for example 4 places by
                ' 3 rows gives 12.
                tbx_AnzahlDerTeile.Text = APPSetting.SpannplatzRichtungAnzahlDerVersaetze * APPSetting.ReihenRichtungAnzahlDerVersaetze
#End Region

                ' The image grid is rebuilt before the pallet is added, because CalculatedPlaces
                ' reads the places of the new pallet from this grid.
                CreateFictureAssignmentDGV(-1, -1)

                AddPalletHandlers()

                ' Only the .cfg path is stored on the pallet; the file is not read here.
                Dim cfgFile As String = Path.ChangeExtension(routine, ".cfg")

#Region "Add pallet"

                ' The new pallet is a snapshot of the current APPSetting offsets and grid values.
                ' Its Image stays Nothing here and is set afterwards only on the scanner path, and
                ' its .val content is copied into TempValFile.
                MultiPallet.Pallets.Add(New ClsPallets() With {
                                        .PalletNumber = oldCount + 1,
                                        .PalletName = Path.GetFileNameWithoutExtension(routine),
                                        .StartCode = startCode,
                                        .StartOffset = New ClsStartOffset() With {
                                            .ID = Nothing,
                                            .X = APPSetting.StartOffsetX,
                                            .Y = APPSetting.StartOffsetY,
                                            .Z = APPSetting.StartOffsetZ
                                        },
                                        .Routine = routine,
                                        .Alignment = WKSFuerPalettenVersatz,
                                        .Image = Nothing,
                                        .Columns = New ClsGrid() With {
                                            .Axis = APPSetting.SpannplatzRichtung,
                                            .Count = APPSetting.SpannplatzRichtungAnzahlDerVersaetze,
                                            .Offset = APPSetting.SpannplatzRichtungOffset
                                        },
                                        .Rows = New ClsGrid() With {
                                            .Axis = APPSetting.ReihenRichtung,
                                            .Count = APPSetting.ReihenRichtungAnzahlDerVersaetze,
                                            .Offset = APPSetting.ReihenRichtungOffset
                                        },
                                        .Place = New BindingList(Of ClsPlace)(),
                                        .TempValFile = New ClsFile() With {
                                            .Content = MdlFiles.GetFileContent(nameOfSub, filePath, Nothing)
                                        },
                                        .CfgFile = cfgFile,
                                        .TempData = New List(Of String)})

                ' The empty Place list from the constructor is replaced by places computed from
                ' the rebuilt image grid for index oldCount.
                MultiPallet.Pallets.Last.Place = PalletRun.Mdl_MultiPalletHelper.CalculatedPlaces(dgvFictureAssignment, oldCount)

                SetMultiPalletDgvSource(MultiPallet.Pallets, oldCount)
#End Region

                Return True
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Must detach exactly the handlers that AddPalletHandlers attaches; one missing here would be
    ''' attached again on every add, so its handler would run more than once.
    ''' </summary>
    Private Sub RemovePalletHandlers()
        RemoveHandler tbx_StartOffsetX.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_StartOffsetY.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_StartOffsetZ.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
        RemoveHandler tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged
        RemoveHandler tbx_SpannplatzRichtungOffset.TextChanged, AddressOf Tbx_SpannplatzRichtungOffset_TextChanged
        RemoveHandler tbx_ReihenRichtungOffset.TextChanged, AddressOf Tbx_ReihenRichtungOffset_TextChanged
        RemoveHandler tbx_AktuellerLauf.TextChanged, AddressOf Tbx_AktuellerLauf_TextChanged
        RemoveHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged
    End Sub

    Private Sub AddPalletHandlers()
        AddHandler tbx_StartOffsetX.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_StartOffsetY.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_StartOffsetZ.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
        AddHandler tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged
        AddHandler tbx_SpannplatzRichtungOffset.TextChanged, AddressOf Tbx_SpannplatzRichtungOffset_TextChanged
        AddHandler tbx_ReihenRichtungOffset.TextChanged, AddressOf Tbx_ReihenRichtungOffset_TextChanged
        AddHandler tbx_AktuellerLauf.TextChanged, AddressOf Tbx_AktuellerLauf_TextChanged
        AddHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged

    End Sub

    ''' <summary>
    ''' Saves the whole pallet set as JSON, but only when Freigabe is set and the left button is
    ''' pressed. It stores the editor values first, suggests the previous file name, and normalizes
    ''' each pallet's codes before writing. Places that are not in use are reset to Undefined, and
    ''' the result is written as a Root object, the same shape the load handler reads.
    ''' </summary>
    Private Sub PbSaveMultiPallet_MouseDown(sender As Object, e As MouseEventArgs) Handles PbSaveMultiPallet.MouseDown
        Try
            If Freigabe = False Then
                Exit Sub
            End If
            If e.Button = MouseButtons.Left AndAlso MultiPallet IsNot Nothing Then

                ' A blank set name is replaced by "MultiPallet1" before saving.
                If String.IsNullOrWhiteSpace(TbMultiPalletName.Text) Then
                    TbMultiPalletName.Text = "MultiPallet1"
                End If

                SavePreviewValues()

                Dim Dialog As New SaveFileDialog With {
                    .Filter = $"MultiPallet file (*.json)|*.json",
                    .DefaultExt = ".json",
                    .InitialDirectory = APPSetting.MultiplePallet.InitDir,
                    .FileName = System.IO.Path.GetFileName(MultiPallet.FilePath),
                    .AddExtension = True
                }
                If Dialog.ShowDialog() = DialogResult.OK Then
                    APPSetting.MultiplePallet.InitDir = Path.GetDirectoryName(Dialog.FileName)
                    MultiPallet.FilePath = Dialog.FileName

                    Dim dgv = DgvMultiPallet
                    Dim tmp = MultiPallet.Pallets(MultiPallet.Pallets.IndexOf(MultiPallet.CurPallet))
                    Dim colIndex = dgv.Columns(NameOf(ClsPallets.PalletName)).Index

                    ' The name cell of the current grid row is selected, which requires a current
                    ' cell to exist.
                    dgv(colIndex, dgv.CurrentCell.RowIndex).Selected = True

                    For Each pallet In MultiPallet.Pallets
                        RecalculateStartAndScanCodes(pallet)

                        ' Places not in use lose any earlier result and are saved as Undefined.
                        For i = 0 To pallet.Place.Count - 1
                            If Not pallet.Place(i).Use Then
                                pallet.Place(i).Result = ClsPlace.EResult.Undefined
                            End If
                        Next
                    Next

                    Dim root As New PalletRun.Root With {.MultiPallet = MultiPallet}
                    Mdl_JsonHandling.WriteJsonFile(Of PalletRun.Root)(Dialog.FileName, root, False)
                End If

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Brings a pallet's scan code and start code into a consistent pair before saving. An empty
    ''' start code clears both codes. A missing scan code copies the start code. When the start code
    ''' differs from MyStartBarcodeString of the scan code, the start code is replaced by
    ''' MyStartBarcodeString of the old start code.
    ''' </summary>
    Private Sub RecalculateStartAndScanCodes(pallet As ClsPallets)
        Try
            If pallet IsNot Nothing Then
                If String.IsNullOrEmpty(pallet.StartCode) Then
                    pallet.ScanCode = Nothing
                    pallet.StartCode = Nothing
                End If

                ' After the first step a pallet with start code "X" and no scan code gets scan
                ' code "X", so both are set for the comparison below.
                If pallet.ScanCode Is Nothing Then
                    pallet.ScanCode = pallet.StartCode
                End If

                Dim scanCode = pallet.ScanCode
                Dim startCode = pallet.StartCode

                If Not String.IsNullOrEmpty(scanCode) AndAlso Not String.IsNullOrEmpty(startCode) Then
                    If Not MyStartBarcodeString(scanCode).Equals(startCode) Then
                        Dim tmp = MyStartBarcodeString(startCode)

                        pallet.ScanCode = scanCode
                        pallet.StartCode = tmp
                    End If
                Else
                    ' Reached when one code is empty: a scan code that is not Nothing then sets
                    ' the start code to MyStartBarcodeString of the scan code.
                    If pallet.ScanCode IsNot Nothing Then
                        pallet.StartCode = MyStartBarcodeString(scanCode)
                    End If
                End If
            End If

        Catch ex As Exception
            ' An exception leaves the pallet partly updated; the save loop carries on with the
            ' next pallet.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
