' Handles a measurement routine in the PCDLRN application from this form. LoadRoutine and
' OpenRoutine attach to the application over COM and open a routine file, and CloseRoutine and
' AlleProgrammeGeschlossen close part programs again. A click in the single-run list goes through
' ProgrammMitMausStarten, which first closes every open part program and then hands off to
' ProgrammEinzellStarten; after a run, BereicheNachMessungFreigeben re-enables the form for the
' current run type. The pallet part draws a grid of fixture places whose size and released or
' blocked status live in ForTestReleasedList.ini, mapped to cells through MeasurePlace. Shared
' state sits in PCD (App, Parts, Part), the event holders PCD_Events and Pcd_EventsMaschine, and
' APPSetting flags, and errors go to WriteError instead of being thrown.
Imports System.IO
Imports System.Threading

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Beenden der Software, mögliche Fehler im PCDLRN.EXE schließen"

    ''' <summary>
    ''' Returns the form to its idle state after a run: it resets the remote buttons, clears the
    ''' program folder, re-enables menus and barcode entry and zeroes the progress. It then resets
    ''' the counters for the run type. A Lauftyp other than the three listed skips the tab change
    ''' and counter reset but still clears the wait cursor and recomputes the play button.
    ''' </summary>
    Public Sub BereicheNachMessungFreigeben()

        Try
            RemotePanelButtonsDefaultValues()

            ProgrammVerzeichnis = ""
            LblRemote.Visible = False

            ObjectEnabled(DateiMenu, True)
            ObjectEnabled(ListeMenu, True)
            ObjectEnabled(ExtrasMenu, True)
            ObjectEnabled(InfoMenu, True)

            ValueSetzen(PP_Fortschritt, "0")

            ObjectEnabled(tbxBarkodeStart, True)
            ObjectEnabled(MenueBarcodeFileReadingActivate, True)

            Select Case APPSetting.Lauftyp

                Case "Einfachlauf"
                    ' Single runs go back to tab 0 with no row selected in the single-run list.
                    RegisterKarten.SelectTab(0)
                    APPSetting.WirdGemessen = False
                    PartTerminationType = -1

                    dgvMessauftragEinzell.ClearSelection()

                Case "Mehrfachlauf"

                    ObjectEnabled(MessauftragMenu, True)

                    RegisterKarten.SelectTab(1)
                    APPSetting.WirdGemessen = False
                    PartTerminationType = -1

                    ' -1 marks no current run, while the visible run counter and the start fixture
                    ' place go back to place 1.
                    AktuellerLauf = -1

                    tbx_AktuellerLauf.Text = 1
                    StartSpannplatz = 1

                Case "Palettenlauf"

                    ObjectEnabled(MessauftragMenu, True)
                    ObjectEnabled(TlpMultiPallet, True)
                    ObjectEnabled(grpAnzeigemodusPalettenlauf, True)

                    ObjectEnabled(cbx_ListeDerExtAusrichtungen, True)
                    ObjectEnabled(lbl_AusgewaehltesProgramm, True)

                    ObjectEnabled(grb_PalettenLaufParameter, True)
                    ObjectEnabled(grb_StartOffsets, True)
                    ObjectEnabled(BtLoadRoutine, True)

                    ' When MultiPallet is Nothing, ?. makes the comparison Nothing, which If
                    ' treats as false, so the Else branch runs.
                    If MultiPallet?.Use = True Then

                        ' hier entschärfe, was over updating in 'TabControlExtension' erzeugt
                        RemoveHandler RegisterKarten.Selecting, AddressOf RegisterKarten_Selecting
                        RemoveHandler RegisterKarten.Selected, AddressOf RegisterKarten_Selected
                        RemoveHandler RegisterKarten.SelectedIndexChanged, AddressOf RegisterMenu_SelectedIndexChanged

                        ' While the three handlers are detached, this tab switch raises none of
                        ' them, so SetLabelColor is called directly to do what
                        ' RegisterMenu_SelectedIndexChanged would have done.
                        RegisterKarten.SelectTab(2)
                        mdlTabControl.SetLabelColor(RegisterKarten, RegisterKarten.Parent)

                        AddHandler RegisterKarten.Selecting, AddressOf RegisterKarten_Selecting
                        AddHandler RegisterKarten.Selected, AddressOf RegisterKarten_Selected
                        AddHandler RegisterKarten.SelectedIndexChanged, AddressOf RegisterMenu_SelectedIndexChanged
                        'Ende

                        PbImage.Enabled = True
                    Else
                        ' multipallet false
                        RegisterKarten.SelectTab(2)
                    End If

                    APPSetting.WirdGemessen = False
                    PartTerminationType = -1

                    ' -1 marks no current pallet run, matching AktuellerLauf for multiple runs.
                    APPSetting.AktuellerLaufPalette = -1

            End Select

            Use_WaitCursor(False)

            butStartPalletRun.Visible = ShowPlayButton()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Click and double-click call the same loader with opposite flags, so with
    ''' ProgrammMitDoppelklickStarten set only a double-click can start a program, and otherwise
    ''' only a single click.
    ''' </summary>
    Private Sub DgvMessauftragEinzell_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragEinzell.CellMouseClick
        LoadMRbyMouseClickSingle(Not APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

    Private Sub Grt_MessauftragEinzell_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragEinzell.CellMouseDoubleClick
        LoadMRbyMouseClickSingle(APPSetting.ProgrammMitDoppelklickStarten, e)
    End Sub

    Private Sub LoadMRbyMouseClickSingle(canLoad As Boolean, ByVal e As DataGridViewCellMouseEventArgs)
        Try
            ' MessauftragAusgeloest makes a second click event that arrives before the first one
            ' returns exit at once.
            If (MessauftragAusgeloest = True) Then Exit Sub
            MessauftragAusgeloest = True
            CloseForm(FrmContext)


            ' In barcode start mode a click never starts a program; it only moves focus to the
            ' barcode box and highlights the barcode menu item.
            If APPSetting.StartMitBarCodeActiv = True Then
                tbxBarkodeStart.Focus()
                MenueBarcodeFileReadingActivate.BackColor = Color.GreenYellow
            Else
                If canLoad Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        ' Index -1 is a header cell, so only a left click on a data cell of the
                        ' Grafik_Einzell column reaches ProgrammMitMausStarten.
                        If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
                            If dgvMessauftragEinzell.Columns(e.ColumnIndex).Name = "Grafik_Einzell" Then

                                ProgrammMitMausStarten(e)
                            End If
                        End If
                    End If
                End If
            End If

            MessauftragAusgeloest = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_MessauftragEinzell_CellMouseDown(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragEinzell.CellMouseDown
        Try
            Dim dgv As DataGridView = sender

            ' A press on the column header row (-1) does nothing here except reset
            ' ChangeFirstCaption. Deleting is switched off on every row press and switched back on
            ' as Freigabe allows only for a left press on the row header.
            If e.RowIndex <> -1 Then
                GewaehlteZeile = e.RowIndex
                dgv.AllowUserToDeleteRows = False
                Select Case e.Button
                    Case MouseButtons.Left

                        If e.ColumnIndex = -1 Then
                            dgv.AllowUserToDeleteRows = Freigabe
                        End If

                    Case MouseButtons.Right

                        ' A right press on any data column after the first opens the single-run
                        ' setup when settings are unlocked or no settings password is set. Column
                        ' 0 does nothing, and the row header (-1) shows the row's picture instead.
                        If e.ColumnIndex > 0 Then
                            If Freigabe = True Or APPSetting.EinstellungenPasswort = "" Then
                                GestartetAus = "Barcode_Einzell"
                                DgvSingleRunSetup(sender, New String() {CStr(e.RowIndex), CStr(e.ColumnIndex)}, False)
                            Else
                                InfoEinstellungenImGespaertenZustand()
                            End If
                        Else
                            If e.ColumnIndex = -1 Then
                                PicWithRMClick = True

                                KeineSchaltflaechen = True
                                Bildanzeigen(sender, e.RowIndex)
                            End If
                        End If

                End Select
            End If
            ChangeFirstCaption = False

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' This returns True also when no application is attached. False comes only from an exception.
    ''' With saveRoutine the routine is saved under its own name before it is closed.
    ''' </summary>
    Public Function CloseRoutine(Optional saveRoutine As Boolean = False) As Boolean

        Try

            If (Not IsNothing(PCD.App)) Then

                ' With no active part program, only the event holders are cleared and the label is
                ' reset, and True is still returned.
                PCD.Part = PCD.App.ActivePartProgram
                If (Not PCD.Part Is Nothing) Then
                    PCD_Events = PCD.App.ApplicationEvents
                    Pcd_EventsMaschine = PCD.Part.ActiveMachine

                    Thread.Sleep(10)

                    Dim visible = PCD.App.Visible
                    If visible = False Then PCD.App.Minimize()

                    Dim strName As String = PCD.Part.Name
                    If saveRoutine Then
                        ' The routine is saved under its current full name with the first schema
                        ' that GetAvailableSchemasForSaveAs(True) returns.
                        PCD.Part.SaveAs3(PCD.Part.FullName, PCD.Part.GetAvailableSchemasForSaveAs(True)(0), False)
                    End If
                    PCD.Part.Close()

                    ' Polls until the closed program's name no longer resolves in PartPrograms, up
                    ' to 51 checks with 100 ms pauses (about 5.1 s). The loop ends either way and
                    ' the method still returns True. PCD.Part is dropped after the first failed
                    ' check.
                    For i = 0 To 50

                        If IsNothing(PCD.App.PartPrograms.Item(strName)) = True Then Exit For
                        Thread.Sleep(100)

                        PCD.Part = Nothing

                    Next


                End If

                PCD_Events = Nothing
                Pcd_EventsMaschine = Nothing

                ' BeginInvoke posts the label update to the UI thread without waiting for it, so
                ' the caller is not held up by the UI.
                LblCurrentPlace.BeginInvoke(CType(Sub() LblCurrentPlace.Text = $"{Lng.Registerkarten(53)} ", ThreadStart))

            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
        Return False
    End Function


    Private Function AlleProgrammeGeschlossen() As Boolean
        Try

            ' ?. leaves PCD.Parts Nothing when no application is attached; then, as with an empty
            ' collection, nothing is closed and True is returned.
            PCD.Parts = PCD.App?.PartPrograms
            If (Not IsNothing(PCD.Parts)) Then
                If PCD.Parts.Count > 0 Then
                    ' The application's visibility is read before CloseAll and written back
                    ' afterwards, after a fresh check that PCD.App is still set.
                    Dim visible = PCD.App.Visible

                    PCD.Parts.CloseAll()

                    Thread.Sleep(200)

                    If Not PCD.App Is Nothing Then
                        PCD.App.Visible = visible
                    End If

                    PCD_Events = Nothing
                    Pcd_EventsMaschine = Nothing

                    ' Unlike CloseRoutine, Invoke waits for the label update, and the thread then
                    ' sleeps for Zeit_ProgrammEnde milliseconds before returning.
                    LblCurrentPlace.Invoke(CType(Sub() LblCurrentPlace.Text = $"{Lng.Registerkarten(53)} {""}", ThreadStart))
                    Thread.Sleep(APPSetting.Zeit_ProgrammEnde)


                End If
            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
        Return False

    End Function

#End Region

    ''' <summary>
    ''' Opens fileName on machine "OFFLINE" when offline and on "CMM1" otherwise, after showing the
    ''' wait form and getting the application object. It returns OpenRoutine's result, or False when
    ''' the file is missing, no application or part program collection is obtained, or an exception
    ''' occurs.
    ''' </summary>
    Public Function LoadRoutine(fileName As String, offline As Boolean) As Boolean


        ' The window state is saved before the form is minimized, and the Finally block restores
        ' it on every path, including the successful Return inside the Try.
        Dim formState As FormWindowState = Me.WindowState
        Try
            If System.IO.File.Exists(fileName) Then
                If Not FrmWarten.IsHandleCreated Then
                    FrmWarten.Show()
                End If

                PCD_Events = Nothing
                Pcd_EventsMaschine = Nothing

                PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)
                ' WaitUntilReady is skipped through ?. when GetObject yields Nothing, and the
                ' check below then ends with False.
                PCD.App?.WaitUntilReady(300)

                If Not PCD.App Is Nothing Then
                    PCD_Events = PCD.App.ApplicationEvents

                    Dim strMaschine As String = "CMM1"
                    If offline Then strMaschine = "OFFLINE"

                    PCD.Parts = PCD.App.PartPrograms
                    If Not PCD.Parts Is Nothing Then
                        Me.WindowState = FormWindowState.Minimized
                        Return OpenRoutine(fileName, strMaschine)

                    End If
                End If

            End If
        Catch ex As Exception
            If Debugger.IsAttached Then Debugger.Break()
            WriteError(ex.StackTrace, True, False)
        Finally
            ' Invoke is used when the call comes from another thread, since the form's WindowState
            ' must be set on its own thread.
            If InvokeRequired Then
                Invoke(CType(Sub() WindowState = formState, ThreadStart))
            Else
                Me.WindowState = formState
            End If
        End Try
        Return False

    End Function


    ''' <summary>
    ''' FileInfo.Length throws when the file does not exist, which lands in the Catch and gives
    ''' False. True comes only when Open returned a part program, checked after a 100 ms pause.
    ''' </summary>
    Private Function OpenRoutine(routine As String, machine As String) As Boolean
        Try
            Dim fi As New System.IO.FileInfo(routine)

            If fi.Length > 0 Then
                PCD.Part = PCD.Parts.Open(routine, machine)
                Thread.Sleep(100)
                Return (Not PCD.Part Is Nothing)

            Else
                ' A zero-byte routine is refused with an error box and not opened, and False is
                ' returned.
                MessageBox.Show("Measurement routine is empty",
                                $"{Application.ProductName} {AppVersion}",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1,
                                MessageBoxOptions.DefaultDesktopOnly)
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False

    End Function


    Private Sub ProgrammMitMausStarten(ByVal e As DataGridViewCellMouseEventArgs)
        Try
            ' And does not short-circuit, so AlleProgrammeGeschlossen runs and closes every open
            ' part program even when barcode start is active or the column is a header. The start
            ' goes ahead only if all three conditions hold.
            If APPSetting.StartMitBarCodeActiv = False And e.ColumnIndex > -1 And AlleProgrammeGeschlossen() Then

                APPSetting.ErsteVariablenEingabeUebernommen = False

                FrmVariableEinzelUndMehrfachlaufEinrichten.Opacity = 1

                With dgvMessauftragEinzell
                    StartRowSingleType = e.RowIndex
                    ' StartRowSingleType is recorded for any row, but a row with an empty
                    ' Programm_Einzell cell starts nothing.
                    If Not .Rows(e.RowIndex).Cells("Programm_Einzell").Value = "" Then
                        .Rows(e.RowIndex).Selected = True

                        Use_WaitCursor(True)

                        FrmAnzeigeKurzReport.Close()
                        DelErKoFile()

                        ' The routine path joins the row's Pfad_Einzell folder with its
                        ' Programm_Einzell file name, e.g. "Progs" and "part.prg" give
                        ' "Progs\part.prg". StartArt marks this as a manual single start for
                        ' ProgrammEinzellStarten.
                        APPSetting.ProgrammQuelle = Path.Combine(CStr(.Rows(e.RowIndex).Cells("Pfad_Einzell").Value),
                                                       CStr(.Rows(e.RowIndex).Cells("Programm_Einzell").Value))
                        StartArt = "Manual-Singles"
                        ProgrammEinzellStarten(e)

                    End If
                End With

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Every row gets the same dark background. The fore colour becomes FarbeFrei unless the row
    ''' already shows FarbeGesperrt, so locked rows keep their marking.
    ''' </summary>
    Private Sub ResetDgvColor(dgv As DataGridView)
        Try

            For Each r As DataGridViewRow In dgv.Rows
                r.DefaultCellStyle.BackColor = Color.FromArgb(31, 56, 63)
                If r.DefaultCellStyle.ForeColor <> APPSetting.FarbeGesperrt Then r.DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Aufspannplätze /AVs_SpanFeld - Teilesuche /Pal_SufInit -  Teilenummervergabe /Pal_TNVInit"

    Private Sub ButConfigPallet_Click(sender As Object, e As EventArgs) Handles butConfigPallet.Click
        ConfigPalletVisibleOrNotVisible()
    End Sub

    ''' <summary>
    ''' Hides the assignment grid and resets the button icon and tooltip, without the status bar and
    ''' play-button updates that ConfigPalletVisibleOrNotVisible makes.
    ''' </summary>
    Private Sub ConfigPalletNotVisible()
        Try

            dgvFictureAssignment.Visible = False
            butConfigPallet.BackgroundImage = My.Resources.PalletOff
            ToolTipPallet.SetToolTip(butConfigPallet, Lng.Menu(38)) 'Spannplatzbelegung anzeigen

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the fixture assignment grid. d1 is True, so the first Case matches a visible grid
    ''' and hides it, and otherwise ShowPallets tries to show it. Both paths then set the waiting
    ''' status and recompute the play button.
    ''' </summary>
    Public Sub ConfigPalletVisibleOrNotVisible()

        Dim d1 As Boolean = True

        Try
            With dgvFictureAssignment

                Select Case .Visible

                    Case d1
                        .Visible = False

                        ' A selected-program label shorter than 4 characters counts as no program
                        ' chosen and gives the off icon. ShowPallets uses the same limit (more
                        ' than 3) before it shows the grid.
                        Select Case lbl_AusgewaehltesProgramm.Text.Length < 4
                            Case True
                                butConfigPallet.BackgroundImage = My.Resources.PalletOff
                            Case False
                                butConfigPallet.BackgroundImage = My.Resources.PalletOn
                        End Select

                        ToolTipPallet.SetToolTip(butConfigPallet, Lng.Menu(38)) 'Spannplatzbelegung anzeigen

                        ' Hiding the grid brings back the part picture, zoomed again by
                        ' BildZoomen.
                        pic_Teil.Visible = True
                        BildZoomen()

                    Case Else
                        ShowPallets()

                End Select

                StatusText.Text = WartenAufMessauftrag
                StatusText.BackColor = Color.LightYellow
                tooStatus.BackColor = Color.LightYellow

                butStartPalletRun.Visible = ShowPlayButton()

            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    Private Sub ShowPallets()

        Try
            ' With a label of 3 characters or fewer nothing happens here, so a toggle request
            ' leaves the grid hidden.
            If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                ShowFictureSettings()

                ' Place statuses are redrawn only while no measurement order is running; during a
                ' run the grid keeps its last drawing.
                If Not MessauftragLaeuft Then StatusFixturePlaces()

                dgvFictureAssignment.Visible = True

                ' An enabled button gets PalletOn passed through BildMitGeaenderteFarbe rather
                ' than the plain image.
                If butConfigPallet.Enabled = True Then butConfigPallet.BackgroundImage = BildMitGeaenderteFarbe(My.Resources.PalletOn, 1, -0.1, 1, 0.0, 4)

                StatusText.Text = WartenAufMessauftrag
                StatusText.BackColor = Color.LightYellow
                tooStatus.BackColor = Color.LightYellow

                ToolTipPallet.SetToolTip(butConfigPallet, Lng.Menu(39)) 'Spannplatzbelegung verbergen


            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Redraws each fixture place of the columns-by-rows grid taken from the offset-count text
    ''' boxes. It returns True after drawing, and False when the grid is hidden or an exception
    ''' occurs, such as non-numeric text in the boxes.
    ''' </summary>
    Private Function StatusFixturePlaces() As Boolean
        Dim curPlaceLastTime As Integer
        Dim Firstplace As Integer

        Try
            With dgvFictureAssignment
                If .Visible Then

                    Dim place As New RowCol

                    Dim ColumnCount As Integer = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
                    Dim RowCount As Integer = CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)
                    Firstplace = CInt(tbx_AktuellerLauf.Text)
                    curPlaceLastTime = CInt(tbx_AnzahlDerTeile.Text)

                    Dim state As String

                    .SuspendLayout()

                    ' Places are numbered from 1 and turned into grid cells by MeasurePlace, and
                    ' cells beyond the grid's current rows or columns are skipped.
                    For w As Integer = 1 To ColumnCount * RowCount
                        place = MeasurePlace(w)

                        If .RowCount - 1 >= place.Row And .ColumnCount - 1 >= place.Col Then

                            ' Only the block that starts at the current run's place and spans the
                            ' part count is enabled, e.g. place 3 with 4 parts enables places 3 to
                            ' 6, while 1, 2 and 7 onward show NotEnabled. Enabled places show free
                            ' or blocked according to their ReleaseStatus key.
                            If w < Firstplace Or w > Firstplace + curPlaceLastTime - 1 Then
                                SetPictureInFictureBox(place.Row, place.Col, "NotEnabled")
                            Else
                                state = If(CBool(IniRead("ReleaseStatus", w, 1, APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")), "FreeForMeasure", "BlockedForMeasure")

                                SetPictureInFictureBox(place.Row, place.Col, state)
                            End If

                        End If

                    Next
                    .ResumeLayout()
                    Return True
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False


    End Function


    ''' <summary>
    ''' UseSettings draws the grid from the ini file, and New rewrites it with every place released or
    ''' blocked as ChkAllPlaces shows, as the grid is drawn.
    ''' Any other value does nothing.
    ''' </summary>
    Private Sub SetSettings(WriteRead As String)

        Dim d1 As Boolean = True

        Try
            Dim numberOfPlaces As Integer

            Dim place As New RowCol
            Dim MessprogrammName As String

            Dim p1 As String
            Dim sec As String
            Dim key As String


            ' Both modes use ForTestReleasedList.ini in the all-users settings folder, the same
            ' file that StatusFixturePlaces reads.
            MessprogrammName = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")

            With tbx_SpannplatzRichtungAnzahlDerVersaetze

                Select Case WriteRead

                    Case "UseSettings"

                        Dim Rows As Integer, Cols As Integer

                        Rows = CInt(IniRead("Settings", "RowCount", 1, MessprogrammName))
                        Cols = CInt(IniRead("Settings", "ColumnCount", 1, MessprogrammName))

                        ' The text boxes are written only when their text differs from the ini
                        ' values, compared under VB's loose string-to-Integer conversion.
                        If tbx_ReihenRichtungAnzahlDerVersaetze.Text <> Rows Then
                            tbx_ReihenRichtungAnzahlDerVersaetze.Text = Rows
                        End If

                        If tbx_SpannplatzRichtungAnzahlDerVersaetze.Text <> Cols Then
                            tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = Cols

                        End If

                        For i As Integer = 1 To Rows * Cols

                            place = MeasurePlace(i)

                            ' A ReleaseStatus that converts to True draws the place as free, and
                            ' anything else draws it as blocked.
                            Select Case CBool(IniRead("ReleaseStatus", CStr(i), 1, MessprogrammName))
                                Case d1

                                    SetPictureInFictureBox(place.Row, place.Col, "FreeForMeasure")

                                Case Else

                                    SetPictureInFictureBox(place.Row, place.Col, "BlockedForMeasure")

                            End Select

                        Next


                    Case "New"

                        ' The With target is the column text box, so ColumnCount takes its text.
                        ' The place count is columns times rows, e.g. 3 columns and 2 rows give 6
                        ' ReleaseStatus entries.
                        IniWrite("Settings", "ColumnCount", .Text, MessprogrammName)
                        IniWrite("Settings", "RowCount", tbx_ReihenRichtungAnzahlDerVersaetze.Text, MessprogrammName)

                        numberOfPlaces = CInt(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text) * CInt(tbx_ReihenRichtungAnzahlDerVersaetze.Text)

                        For i As Integer = 1 To numberOfPlaces

                            p1 = "ReleaseStatus"
                            sec = CStr(i)
                            ' The string "True" or "False" is written here, and readers turn it
                            ' back into a Boolean with CBool.
                            key = CStr(ChkAllPlaces.Checked)
                            IniWrite(p1, sec, key, MessprogrammName)

                            i = CInt(sec)

                            ' For each place, the grid row and column from MeasurePlace are also
                            ' written into the Position section.
                            place = MeasurePlace(i)

                            p1 = "Position"
                            sec = "Row_" & CStr(curPlace)
                            key = CStr(place.Row)
                            IniWrite(p1, sec, key, MessprogrammName)


                            p1 = "Position"
                            sec = "Col_" & CStr(curPlace)
                            key = CStr(place.Col)
                            IniWrite(p1, sec, key, MessprogrammName)

                        Next
                        ' Once the file is written, the configured add-ons run, marshalled onto
                        ' the UI thread with Invoke when called from another thread.
                        If InvokeRequired Then
                            Invoke(CType(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use,
                                                         APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod,
                                                         Lng.KommentareFuerMSGBOX(100),
                                                         "After creating file for Settings by pallet run"), ThreadStart))
                        Else
                            RunAddOns(APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.Use,
                                      APPSetting.UseAddOns.UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod,
                                      Lng.KommentareFuerMSGBOX(100),
                                      "After creating file for Settings by pallet run")
                        End If

                End Select

            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Function IsFirstRow(Row As Integer) As Boolean
        Return Row = 0
    End Function

    Private Function IsLastRow(Row As Integer) As Boolean
        ' The last row index is the row-count text minus one, e.g. "4" gives 3. Val turns
        ' non-numeric text into 0, so then no row counts as last.
        Return Row = Val(tbx_ReihenRichtungAnzahlDerVersaetze.Text) - 1
    End Function

    Private Function IsFirstColumn(Col As Integer) As Boolean
        Return Col = 0
    End Function

    Private Function IsLastColumn(Col As Integer) As Boolean
        ' Works like IsLastRow with the column-count text, e.g. "5" makes column 4 the last.
        Return Col = (Val(tbx_SpannplatzRichtungAnzahlDerVersaetze.Text) - 1)

    End Function

    Private Function IsUngeradeAnzahlZeilen(RowCount As Integer) As Boolean
        Try
            ' / gives a Double and \ an integer quotient, so they differ only for odd counts: 5/2
            ' = 2.5 against 5\2 = 2 gives True, while 4 gives 2 = 2 and False.
            If (RowCount) / 2 <> (RowCount) \ 2 Then Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False

    End Function

    Private Function IsGeradeAnzahlZeilen(RowCount As Integer) As Boolean
        Try
            ' The reverse of IsUngeradeAnzahlZeilen: 6/2 = 3 equals 6\2 = 3, so even counts give
            ' True.
            If (RowCount) / 2 = (RowCount) \ 2 Then Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
        Return False

    End Function

#End Region

    ''' <summary>
    ''' Keeps the tab labels above the tab control coloured for the selected tab.
    ''' </summary>
    Private Sub RegisterMenu_SelectedIndexChanged(sender As Object, e As EventArgs) Handles RegisterKarten.SelectedIndexChanged
        Try
            mdlTabControl.SetLabelColor(RegisterKarten, RegisterKarten.Parent)
        Catch ex As Exception
            ' Only the message is logged here, not the stack trace, and with both flags False,
            ' unlike the other handlers.
            WriteError(ex.Message, False, False)
        End Try
    End Sub

End Class
