Imports System.Drawing.Printing
Imports System.IO
Imports System.IO.Ports
Imports System.Net.NetworkInformation
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Timers
Imports CsPcdParser
Imports CsUpdater
Imports Engine_PCDLRN
Imports Microsoft.Win32
Imports Newtonsoft.json
Imports PCDOIAddOn_AfterClosingOfPictureForm
Imports PCDOIAddOn_AfterClosingPartProgram
Imports PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun
Imports PCDOIAddOn_AfterPartProgramWasOpen
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReader
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReaderByTextbox
Imports PCDOIAddOn_BeforeClosingPartProgram
Imports PCDOIAddOn_BeforeProgramStart
Imports PCDOIAddOn_OnStartOfOperatorInterface


Partial Public Class FrmHaupt
    Inherits Form

#Region "Palette Run"

    Private Sub LetzteEingabenPalettenlaufEinstellungenSpeichern(valFile As String)
        Try

            ' Nothing is written when the program label holds three characters or fewer, so no
            ' .val file is created before a program is shown.
            If lbl_AusgewaehltesProgramm.Text.Length <= 3 Then
                Return
            End If

            ' Every value goes to section "File settings pallet" of the .val file.
            ' LetzteEingabenPalettenlaufEinstellungenLaden reads the same keys back, so a key
            ' renamed here must be renamed there too.
            IniWrite("File settings pallet", "Fixture direction", APPSetting.SpannplatzRichtung, valFile)
            IniWrite("File settings pallet", "Row direction", APPSetting.ReihenRichtung, valFile)
            IniWrite("File settings pallet", "Fixture direction counter", APPSetting.SpannplatzRichtungAnzahlDerVersaetze, valFile)
            IniWrite("File settings pallet", "Row direction counter", APPSetting.ReihenRichtungAnzahlDerVersaetze, valFile)
            IniWrite("File settings pallet", "Offset fixture direction", APPSetting.SpannplatzRichtungOffset, valFile)
            IniWrite("File settings pallet", "Offset fixture row direction", APPSetting.ReihenRichtungOffset, valFile)
            IniWrite("File settings pallet", "Start offset X", APPSetting.StartOffsetX, valFile)
            IniWrite("File settings pallet", "Start offset Y", APPSetting.StartOffsetY, valFile)
            IniWrite("File settings pallet", "Start offset Z", APPSetting.StartOffsetZ, valFile)
            ' The alignment ID is stored as held in memory. On load it is passed through
            ' AusrichtungIDAusDatei before it is compared with the combo box entries.
            IniWrite("File settings pallet", "ID fixture Alignment file", WKSFileFuerPalettenVersatz, valFile)

            ' The fixture release status is written after the run settings, into the same .val
            ' file. SavePlaceStatus is passed along unchanged.
            PalletReleaseStatus.SaveFixtureReleaseStatusToValFile(valFile, SavePlaceStatus)

        Catch ex As Exception

            ' Only the stack trace is logged, not the exception message. A failed IniWrite
            ' therefore leaves the .val file partly written, with no sign of which key failed.
            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    ''' <summary>
    ''' Copies the pallet values held in APPSetting into the form's text boxes and labels. It is the
    ''' display side of LetzteEingabenPalettenlaufEinstellungenLaden, which fills APPSetting from
    ''' the .val file. The parts count is not stored and is recalculated by PartsCount on every
    ''' call.
    ''' </summary>
    Private Sub WerteFuerPalettenlaufSetzen()
        Try

            If lbl_AusgewaehltesProgramm.Text.Length <= 3 Then
                Return
            End If

            With APPSetting
                tbx_StartOffsetX.Text = .StartOffsetX
                tbx_StartOffsetY.Text = .StartOffsetY
                tbx_StartOffsetZ.Text = .StartOffsetZ
                Lbl_SpannplatzRichtung.Text = .SpannplatzRichtung
                Lbl_ReihenRichtung.Text = .ReihenRichtung
                ' The TextChanged handler is detached while the text box is filled from code, so
                ' loading a value does not run the logic meant for user input. It is attached
                ' again right after.
                RemoveHandler Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
                Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = .SpannplatzRichtungAnzahlDerVersaetze
                AddHandler Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
                tbx_ReihenRichtungAnzahlDerVersaetze.Text = .ReihenRichtungAnzahlDerVersaetze
                tbx_SpannplatzRichtungOffset.Text = .SpannplatzRichtungOffset
                tbx_ReihenRichtungOffset.Text = .ReihenRichtungOffset
                tbx_AktuellerLauf.Text = .AktuellerLaufPalette
                tbx_AnzahlDerTeile.Text = PartsCount()
            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    ''' <summary>
    ''' Fills APPSetting, the alignment selection and the release-status check box from a program's
    ''' .val file. A missing file yields defaults: fixture direction X, row direction Y, one offset
    ''' in each direction, zero offsets, run 1 and no alignment. The combo box's
    ''' SelectedIndexChanged handler is detached for the whole method. The Finally block reattaches
    ''' it even after the early Return or an exception.
    ''' </summary>
    Private Sub LetzteEingabenPalettenlaufEinstellungenLaden(valFile As String)
        Dim liste As CustControl.CustomComboBox = cbx_ListeDerExtAusrichtungen

        Try
            RemoveHandler liste.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged

            If Not File.Exists(valFile) Then
                ' With no .val file, saving of place status starts switched off. The check box
                ' itself is not updated on this path, so it keeps its previous state.
                SavePlaceStatus = False
                APPSetting.StartOffsetX = 0
                APPSetting.StartOffsetY = 0
                APPSetting.StartOffsetZ = 0
                APPSetting.SpannplatzRichtung = "X"
                APPSetting.ReihenRichtung = "Y"
                APPSetting.SpannplatzRichtungAnzahlDerVersaetze = 1
                APPSetting.ReihenRichtungAnzahlDerVersaetze = 1
                APPSetting.SpannplatzRichtungOffset = 0
                APPSetting.ReihenRichtungOffset = 0
                APPSetting.AktuellerLaufPalette = 1
                WKSFileFuerPalettenVersatz = ""
                ' An empty alignment ID means the first list entry is selected, the same as when
                ' the stored ID is blank.
                liste.SelectedIndex = 0
                Return
            End If

            With APPSetting

                ' Each IniRead receives the current APPSetting value as its fallback argument.
                .SpannplatzRichtung = IniRead("File settings pallet", "Fixture direction", .SpannplatzRichtung, valFile)
                .ReihenRichtung = IniRead("File settings pallet", "Row direction", .ReihenRichtung, valFile)
                .SpannplatzRichtungAnzahlDerVersaetze = IniRead("File settings pallet", "Fixture direction counter", .SpannplatzRichtungAnzahlDerVersaetze, valFile)
                .ReihenRichtungAnzahlDerVersaetze = IniRead("File settings pallet", "Row direction counter", .ReihenRichtungAnzahlDerVersaetze, valFile)
                .SpannplatzRichtungOffset = IniRead("File settings pallet", "Offset fixture direction", .SpannplatzRichtungOffset, valFile)
                .ReihenRichtungOffset = IniRead("File settings pallet", "Offset fixture row direction", .ReihenRichtungOffset, valFile)
                .StartOffsetX = IniRead("File settings pallet", "Start offset X", .StartOffsetX, valFile)
                .StartOffsetY = IniRead("File settings pallet", "Start offset Y", .StartOffsetY, valFile)
                .StartOffsetZ = IniRead("File settings pallet", "Start offset Z", .StartOffsetZ, valFile)
                ' The fallback for the alignment ID comes from WKSFuerPalettenVersatz, not from
                ' the WKSFileFuerPalettenVersatz variable being assigned.
                WKSFileFuerPalettenVersatz = IniRead("File settings pallet", "ID fixture Alignment file", WKSFuerPalettenVersatz, valFile)
                'Die Dateiendungen vereinheitlichen:
                WKSFileFuerPalettenVersatz = AusrichtungIDAusDatei(WKSFileFuerPalettenVersatz)

            End With

            ' The stored ID is matched against the list entries case-insensitively, and the first
            ' match wins. If nothing matches, the selection stays as it was.
            If Not String.IsNullOrEmpty(WKSFileFuerPalettenVersatz) Then

                For i As Integer = 0 To liste.Items.Count - 1

                    If liste.Items(i).ToString.ToLower = WKSFileFuerPalettenVersatz.ToLower Then
                        liste.SelectedIndex = i
                        Exit For
                    End If

                Next

            Else
                liste.SelectedIndex = 0
            End If

            ' Saving of place status counts as switched on only when the .val file already holds
            ' at least one saved place. It is not read from a flag of its own.
            Me.SavePlaceStatus = PalletReleaseStatus.HasAnySavedPlaceStatusInVal(valFile)

            With Me.ChSavePlaceStatus

                ' The handler is detached so that showing the loaded state does not write or
                ' delete release status in the file. The colour is set by hand below for the same
                ' reason.
                RemoveHandler .CheckStateChanged, AddressOf ChSavePlaceStatus_CheckStateChanged
                .CheckState = If(SavePlaceStatus, CheckState.Checked, CheckState.Unchecked)
                AddHandler .CheckStateChanged, AddressOf ChSavePlaceStatus_CheckStateChanged
                ' Colours follow the three states: checked is GreenYellow, unchecked is White and
                ' indeterminate is Gray. ChSavePlaceStatus_CheckStateChanged uses the same
                ' mapping.
                .ForeColor = If(.CheckState = CheckState.Checked, Color.GreenYellow, If(.CheckState = CheckState.Unchecked, Color.White, Color.Gray))
            End With
            If SavePlaceStatus = True Then
                RestoreFixtureReleaseStatusFromVal(valFile)
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        Finally
            AddHandler liste.SelectedIndexChanged, AddressOf Cbx_ListeDerExtAusrichtungen_SelectedIndexChanged

        End Try
    End Sub

#Region "ChSavePlaceStatus"

    ''' <summary>
    ''' Ties the check box to the pallet mode and to Freigabe. Without Freigabe, AutoCheck is off
    ''' and a click does not change the check state.
    ''' </summary>
    Private Sub ConfigureSavePlaceStatusCheckbox()
        Try
            UpdateSavePlaceStatusVisibility()
            ChSavePlaceStatus.AutoCheck = Freigabe
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    Private Sub UpdateSavePlaceStatusVisibility()
        ' A MultiPallet that is Nothing counts as inactive. The check box is visible only outside
        ' multi-pallet mode.
        Dim multiPalletActive As Boolean = MultiPallet IsNot Nothing AndAlso MultiPallet.Use
        ChSavePlaceStatus.Visible = Not multiPalletActive
    End Sub

    ''' <summary>
    ''' Records whether one fixture place is released. Place numbers start at 1. SavePlaceStatus is
    ''' a nullable Boolean: False deletes all saved release status from the .val file, and Nothing
    ''' writes nothing.
    ''' </summary>
    Private Sub SaveFixtureReleaseStatusToVal(place As Integer, released As Boolean)
        Try

            Dim prgFile As String = lbl_AusgewaehltesProgramm.Text
            If place < 1 OrElse prgFile.Length <= 3 OrElse MultiPallet.Use Then
                Return
            End If
            Dim valFile As String = Path.ChangeExtension(prgFile, ".val")
            ' The check box is kept Checked while SavePlaceStatus is True. An Indeterminate box
            ' maps to a SavePlaceStatus of Nothing, which the next line then tests.
            If SavePlaceStatus Then ChSavePlaceStatus.CheckState = CheckState.Checked
            If SavePlaceStatus Is Nothing Then Return
            If SavePlaceStatus = False Then
                PalletReleaseStatus.DeleteFixtureReleaseStatusFromVal(valFile)
                Return
            End If
            Dim releaseIni As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            ' The grid size is taken from ForTestReleasedList.ini, falling back to the APPSetting
            ' counts and clamped to at least 1. For example, a stored RowCount of 0 is written as
            ' 1.
            Dim rows As Integer = Math.Max(1, CInt(IniRead("Settings", "RowCount", APPSetting.ReihenRichtungAnzahlDerVersaetze, releaseIni)))
            Dim cols As Integer = Math.Max(1, CInt(IniRead("Settings", "ColumnCount", APPSetting.SpannplatzRichtungAnzahlDerVersaetze, releaseIni)))
            IniWrite("ReleaseStatus settings", "RowCount", rows, valFile)
            IniWrite("ReleaseStatus settings", "ColumnCount", cols, valFile)
            ' Each place is written under its own key, such as Place3, next to the grid size.
            ' RestoreFixtureReleaseStatusFromVal reads these keys back.
            IniWrite("ReleaseStatus settings", $"Place{place}", released, valFile)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ForTestReleasedList.ini from the release status saved in the .val file and then
    ''' applies it to the fixture grid. Nothing happens in multi-pallet mode or when the .val file
    ''' has no saved place.
    ''' </summary>
    Private Sub RestoreFixtureReleaseStatusFromVal(valFile As String)
        Try

            If MultiPallet IsNot Nothing AndAlso MultiPallet.Use Then
                Return
            End If
            If Not PalletReleaseStatus.HasAnySavedPlaceStatusInVal(valFile) Then
                Return
            End If
            Dim rows As Integer = Math.Max(1, CInt(IniRead("ReleaseStatus settings", "RowCount", APPSetting.ReihenRichtungAnzahlDerVersaetze, valFile)))
            Dim cols As Integer = Math.Max(1, CInt(IniRead("ReleaseStatus settings", "ColumnCount", APPSetting.SpannplatzRichtungAnzahlDerVersaetze, valFile)))
            ' The places are numbered 1 to rows times columns. For example, 2 rows and 3 columns
            ' restore Place1 to Place6.
            Dim places As Integer = rows * cols

            Dim releaseIni As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini")
            ' The file is deleted first, so entries from an earlier, larger grid cannot remain
            ' beside the new ones.
            If File.Exists(releaseIni) Then
                File.Delete(releaseIni)
            End If

            IniWrite("Settings", "RowCount", rows, releaseIni)
            IniWrite("Settings", "ColumnCount", cols, releaseIni)

            For place As Integer = 1 To places

                Dim position As RowCol = MeasurePlace(place)

                ' A place missing from the .val file is restored as released, because the fallback
                ' is True. Its row and column come from MeasurePlace.
                IniWrite("ReleaseStatus", place.ToString, IniRead("ReleaseStatus settings", $"Place{place}", True, valFile), releaseIni)
                IniWrite("Position", $"Row_{place}", position.Row, releaseIni)
                IniWrite("Position", $"Col_{place}", position.Col, releaseIni)

            Next

            If dgvFictureAssignment.ColumnCount > 0 AndAlso dgvFictureAssignment.RowCount > 0 Then
                Try
                    ' RestoringFixtureReleaseStatus is True only while SetSettings runs. The
                    ' Finally block resets it even if SetSettings throws. SetSettings runs only
                    ' when the grid has both rows and columns.
                    RestoringFixtureReleaseStatus = True
                    SetSettings("UseSettings")
                Finally
                    RestoringFixtureReleaseStatus = False
                End Try
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    Private Sub ChSavePlaceStatus_MouseClick(sender As Object, e As MouseEventArgs) Handles ChSavePlaceStatus.MouseClick
        ' AutoCheck is set again from Freigabe on every mouse click, so a change to Freigabe
        ' reaches the check box without any other call.
        ChSavePlaceStatus.AutoCheck = Freigabe
    End Sub

    ''' <summary>
    ''' Turns the three check states into SavePlaceStatus: Indeterminate gives Nothing, Checked
    ''' gives True and Unchecked gives False. It then saves or deletes the release status in the
    ''' current program's .val file. Indeterminate only recolours the box and touches no file.
    ''' </summary>
    Private Sub ChSavePlaceStatus_CheckStateChanged(sender As Object, e As EventArgs) Handles ChSavePlaceStatus.CheckStateChanged
        Try

            Dim cb As CheckBox = DirectCast(sender, CheckBox)
            Dim curPrg As String = lbl_AusgewaehltesProgramm.Text
            If MultiPallet IsNot Nothing AndAlso MultiPallet.Use OrElse curPrg.Length <= 3 Then
                Return
            End If

            SavePlaceStatus = If(cb.CheckState = CheckState.Indeterminate, CType(Nothing, Boolean?),
                              If(cb.CheckState = CheckState.Checked, True, False))

            cb.ForeColor = If(cb.CheckState = CheckState.Checked, Color.GreenYellow, If(cb.CheckState = CheckState.Unchecked, Color.White, Color.Gray))

            If SavePlaceStatus Is Nothing Then
                Return
            End If
            Dim valFile As String = Path.ChangeExtension(curPrg, ".val")
            ' True writes the current release status to the .val file. False removes all saved
            ' place status, so the next load finds none and starts unchecked.
            If SavePlaceStatus = True Then
                PalletReleaseStatus.SaveFixtureReleaseStatusToValFile(valFile, SavePlaceStatus)
            Else
                PalletReleaseStatus.DeleteFixtureReleaseStatusFromVal(valFile)
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Commits the pallet inputs and writes them to the selected program's .val file. It is skipped
    ''' while the application is not open or a measurement is running.
    ''' </summary>
    Private Sub SaveCurrentPaletValues()
        Try

            If APPSetting.APP_Open = False OrElse APPSetting.WirdGemessen = True Then
                Return
            End If

            ' AktuelleWerteUebernahme runs before the program and multi-pallet checks, so it also
            ' runs when nothing is saved afterwards.
            AktuelleWerteUebernahme()
            If lbl_AusgewaehltesProgramm.Text.Length <= 3 OrElse MultiPallet.Use Then
                Return
            End If
            ' The .val file has the program's path and name, with the extension replaced.
            Dim valFile As String = Path.ChangeExtension(lbl_AusgewaehltesProgramm.Text, ".val")
            LetzteEingabenPalettenlaufEinstellungenSpeichern(valFile)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

#End Region

#Region "Timer"

    ''' <summary>
    ''' Shows the measuring software's latest message. The timer is stopped first, so each start
    ''' yields exactly one update. MsgType selects the text: Error shows the error text, Update and
    ''' the default show the status text, and User shows the message text and may start
    ''' auto-confirmation.
    ''' </summary>
    Private Sub TimerMsgBoxUpdate_Tick(sender As Object, e As EventArgs) Handles TimerMsgBoxUpdate.Tick
        Try

            ObjektTimerMsgBoxUpdate.Stop()

            If IsNothing(ProgrammVerzeichnis) Then
                Exit Sub
            Else
                lblPCDMISMessageBox.Text = PcdStatusText.Replace(ControlChars.NewLine, " ")
            End If

            Select Case MsgType
                Case "Error"
                    lblPCDMISMessageBox.Text = PcdErrorText.Replace(ControlChars.NewLine, " ")
                Case "Update"
                    lblPCDMISMessageBox.Text = PcdStatusText.Replace(ControlChars.NewLine, " ")
                Case "User"
                    LblPcdMsg.Text = PcdMsgText
                    If PcdAutoContinueMsg Then
                        ' A new 100 ms System.Timers.Timer is assigned to the WithEvents field
                        ' each time. Assigning it moves the Handles binding of
                        ' TimerPcdAutoContinueMsg_Tick onto the new instance.
                        If TimerPcdAutoContinueMsg IsNot Nothing Then
                            TimerPcdAutoContinueMsg.Stop()
                            TimerPcdAutoContinueMsg.Dispose()
                        End If
                        TimerPcdAutoContinueMsg = New Timers.Timer With {.Interval = 100}
                        TimerPcdAutoContinueMsg.Start()
                    End If
            End Select

            ' MsgType is cleared so the next tick does not show the same message again unless a
            ' new one has been set.
            MsgType = ""
            Me.TopMost = APPSetting.APPImmerVorne

        Catch ex As Exception
            'Fehler kann auftreten, wenn Variablen von einem Thread verändert werden, der nicht der der Form ist.

            If Me.InvokeRequired Then
                ' The timer is stopped through Invoke when the exception was raised off the form's
                ' thread.
                Me.Invoke(New MethodInvoker(Sub()
                                                ObjektTimerMsgBoxUpdate.Stop()
                                            End Sub))
            Else
                ObjektTimerMsgBoxUpdate.Stop()
            End If

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, because the System.Timers.Timer is created without a
    ''' synchronizing object. It reads the text of control 1 in the measuring software's message
    ''' window. It strips every non-digit, so a text of "Continue 2" gives "2", and clicks the
    ''' matching button on the UI thread. It restarts itself after each click and stops once that
    ''' text is empty.
    ''' </summary>
    Private Sub TimerPcdAutoContinueMsg_Tick(sender As Object, e As EventArgs) Handles TimerPcdAutoContinueMsg.Elapsed
        Try

            TimerPcdAutoContinueMsg.Stop()
            PcdMsgOkButtonText = GetTextFromControl(pcdMsgBoxHWnd, 1)
            If Not String.IsNullOrEmpty(PcdMsgOkButtonText) Then
                Dim pcdBtnNr As String = Regex.Replace(PcdMsgOkButtonText, "[^\d]", "")
                Me.Invoke(Sub()
                              ClickWindowsFormsButton(pcdMsgBoxHWnd, pcdBtnNr)
                          End Sub)
                TimerPcdAutoContinueMsg.Start()
            End If

        Catch ex As Exception
            ' Any exception switches the timer off, so auto-confirmation ends until a new User
            ' message starts it again.
            TimerPcdAutoContinueMsg.Enabled = False
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

#End Region

#Region "Palettenmodus"

    ''' <summary>
    ''' Leaving any of the pallet input boxes with the mouse saves the current pallet values at
    ''' once.
    ''' </summary>
    Private Sub Tbx_StartOffsetZ_MouseLeave(sender As Object, e As EventArgs) Handles tbx_ReihenRichtungAnzahlDerVersaetze.MouseLeave, tbx_ReihenRichtungOffset.MouseLeave, tbx_SpannplatzRichtungAnzahlDerVersaetze.MouseLeave, tbx_SpannplatzRichtungOffset.MouseLeave, tbx_StartOffsetX.MouseLeave, tbx_StartOffsetY.MouseLeave, tbx_StartOffsetZ.MouseLeave
        SaveCurrentPaletValues()
    End Sub

    ''' <summary>
    ''' Closing the alignment list saves the pallet values. This includes the alignment ID, which is
    ''' written as WKSFileFuerPalettenVersatz.
    ''' </summary>
    Private Sub Cbx_ListeDerExtAusrichtungen_DropDownClosed(sender As Object, e As EventArgs) Handles cbx_ListeDerExtAusrichtungen.DropDownClosed
        SaveCurrentPaletValues()
    End Sub

#End Region

End Class
