' Settings-dialog logic for the operator interface: it loads the add-on hook settings from
' APPSetting into checkboxes and grids, lets the user pick files through open dialogs, and keeps
' dependent controls enabled, coloured or visible to match their controlling checkboxes. Several
' handlers enforce small rules, such as keeping at least one abort option or required page checked
' and filtering keystrokes in numeric boxes. Tooltip texts come from the Lng language tables and
' are set on each hover through the shared SettingsToolTip. CollectUsedPages turns the page
' checkboxes into a comma-separated list, and F1 opens the manual.
Imports System.IO
Imports PCDMIS_OI.MdlDeclarations
Imports Engine.Dat

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

#Region "Declare need variable"
    ''' <summary>
    ''' Copies each add-on hook's Use flag into its checkbox, then fills the matching grid through
    ''' ShowAddOnsInsideOfDGV with that hook's method list and the same Use flag. Returns True only
    ''' if every step ran without an exception. Any exception is logged, and control jumps to the
    ''' weiter label, which returns False.
    ''' </summary>
    Private Function SetAllAddOnsSettings() As Boolean
        Dim back As Boolean
        Try
            Dim lTmp As Boolean
            With APPSetting.UseAddOns
                chkUseAddOnStartOfOperatorInterface.Checked = .UseAddOnStartOfOperatorInterface.Use

                chkUseAddOnBeforeProgramStart.Checked = .UseAddOnBeforeProgramStart.Use

                chkUseAddOnBeforeProgramClose.Checked = .UseAddOnBeforeProgramClose.Use

                chkUseAddOnIfProgramClosed.Checked = .UseAddOnIfProgramClosed.Use

                chkUseAddOnAfterReceivedDataFromBarCodeReader.Checked = .UseAddOnAfterReceivedDataFromBarCodeReader.Use

                chkUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox.Checked = .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use

                chkUseAddOnAfterCreatingFileForSettingsByPalletRun.Checked = .UseAddOnAfterCreatingFileForSettingsByPalletRun.Use

                chkUseAddOnAfterPartProgramWasOpen.Checked = .UseAddOnAfterPartProgramWasOpen.Use

                ChkUseAddOnAfterClosingOfPictureForm.Checked = .UseAddOnAfterClosingOfPictureForm.Use

                ' The grids are filled after all checkboxes are set, and each grid receives the
                ' same Use flag as its checkbox.
                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnStartOfOperatorInterface, .UseAddOnStartOfOperatorInterface.ListOfUsedMethod, .UseAddOnStartOfOperatorInterface.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnBeforeProgramStart, .UseAddOnBeforeProgramStart.ListOfUsedMethod, .UseAddOnBeforeProgramStart.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnBeforeProgramClose, .UseAddOnBeforeProgramClose.ListOfUsedMethod, .UseAddOnBeforeProgramClose.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnIfProgramClosed, .UseAddOnIfProgramClosed.ListOfUsedMethod, .UseAddOnIfProgramClosed.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnAfterReceivedDataFromBarCodeReader, .UseAddOnAfterReceivedDataFromBarCodeReader.ListOfUsedMethod, .UseAddOnAfterReceivedDataFromBarCodeReader.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnAfterReceivedDataFromBarCodeReaderForTheTextBox, .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.ListOfUsedMethod, .UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnAfterCreatingFileForSettingsByPalletRun, .UseAddOnAfterCreatingFileForSettingsByPalletRun.ListOfUsedMethod, .UseAddOnAfterCreatingFileForSettingsByPalletRun.Use)

                lTmp = ShowAddOnsInsideOfDGV(dgvUseAddOnAfterPartProgramWasOpen, .UseAddOnAfterPartProgramWasOpen.ListOfUsedMethod, .UseAddOnAfterPartProgramWasOpen.Use)

                lTmp = ShowAddOnsInsideOfDGV(DgvUseAddOnAfterClosingOfPictureForm, .UseAddOnAfterClosingOfPictureForm.ListOfUsedMethod, .UseAddOnAfterClosingOfPictureForm.Use)

            End With

            back = True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            ' Jumps past the success return so that the function yields False after a failure.
            GoTo weiter
        End Try

        ' Reached only when the Try block finished, so back is True here.
        Return back

weiter:
        back = False
        Return back
    End Function

    ''' <summary>
    ''' Opens a file dialog at the folder and file name of the stored barcode file. A confirmed
    ''' choice goes only into lblBarcodeStartFile; APPSetting is not changed here, and cancelling
    ''' leaves the label as it was.
    ''' </summary>
    Private Sub ButSetFile_Click(sender As Object, e As EventArgs) Handles butSetFile.Click
        Try
            Using ofd As New OpenFileDialog
                ' The filter has two entries with language-table captions, and both use the *.*
                ' pattern, so every file is listed either way.
                ofd.Filter = Lng.SpeichernLadenMenu(6) & " (*.*)|*.*|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                ofd.InitialDirectory = IO.Path.GetDirectoryName(APPSetting.BarcodeFileForReading)
                ofd.FileName = IO.Path.GetFileName(APPSetting.BarcodeFileForReading)

                If ofd.ShowDialog() = DialogResult.OK Then
                    lblBarcodeStartFile.Text = ofd.FileName
                End If
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose the external application. The starting folder is taken from the stored
    ''' full name only when it is not Nothing, and only an OK result overwrites the label.
    ''' </summary>
    Private Sub ButApplikationPfadSetzen_Click(sender As Object, e As EventArgs) Handles butApplikationPfadSetzen.Click
        Try
            Using choofdlog As OpenFileDialog = New OpenFileDialog()
            With choofdlog
                If Not IsNothing(APPSetting.RunExternalApplication.AplicationFullName) Then
                    .InitialDirectory = IO.Path.GetDirectoryName(APPSetting.RunExternalApplication.AplicationFullName)
                End If

                Dim result As DialogResult = .ShowDialog()
                If (result = DialogResult.OK) Then
                    lblAplicationFullName.Text = .FileName
                End If

            End With
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Handles Click rather than CheckedChanged, so code that sets chkAplicationRun.Checked
    ''' directly does not update the path button and label.
    ''' </summary>
    Private Sub ChkAplicationRun_Click(sender As Object, e As EventArgs) Handles chkAplicationRun.Click
        Try

            butApplikationPfadSetzen.Enabled = chkAplicationRun.Checked
            lblAplicationFullName.Enabled = chkAplicationRun.Checked

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Enables the barcode-file controls only while reading from a file is on. Turning it off also
    ''' disables the manual-start option.
    ''' </summary>
    Private Sub ChkReadBarcodeFromFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkReadBarcodeFromFile.CheckedChanged
        Try
            Dim chk As CheckBox = DirectCast(sender, CheckBox)

            butSetFile.Enabled = chk.Checked
            lblBarcodeStartFile.Enabled = chk.Checked

            ' The last-status option is usable only when reading from a file is on and manual
            ' start is off. For example, file on and manual on gives disabled, and file on and
            ' manual off gives enabled. The handler below applies the same rule from the other
            ' checkbox.
            chkActivateLastStatus.Enabled = (chk.Checked AndAlso chkStartBarcodeReadingByHand.Checked = False)
            chkStartBarcodeReadingByHand.Enabled = chk.Checked


        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    Private Sub ChkStartBarcodeReadingByHand_CheckedChanged(sender As Object, e As EventArgs) Handles chkStartBarcodeReadingByHand.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)

        chkActivateLastStatus.Enabled = (chkReadBarcodeFromFile.Checked AndAlso chk.Checked = False)
    End Sub

    ''' <summary>
    ''' Accepts only digits (character codes 48 to 57), backspace (8) and the period (46). Every
    ''' other key is marked handled and is dropped. For example, typing "1", ".", "5" gives "1.5",
    ''' while "-" or "," is rejected. The period can be typed more than once.
    ''' </summary>
    Private Sub TbxWarningLimit_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        If (KeyAscii < 48 OrElse KeyAscii > 57) AndAlso (KeyAscii <> 8) Then
            If KeyAscii = 46 Then
                Exit Sub
            End If

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the warning limit, but without the period, so only whole numbers can be
    ''' typed.
    ''' </summary>
    Private Sub TbxShutDownCounter_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        If (KeyAscii < 48 OrElse KeyAscii > 57) AndAlso (KeyAscii <> 8) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Whole numbers only, the same as the shutdown counter filter.
    ''' </summary>
    Private Sub TbxWaitTimeOnStartPCDMIS_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(e.KeyChar)

        If (KeyAscii < 48 OrElse KeyAscii > 57) AndAlso (KeyAscii <> 8) Then
            e.Handled = True
        End If
    End Sub

#Region "Hover Texte"
    ''' <summary>
    ''' The tooltip repeats the label's own text, so a long path that is cut off in the label can be
    ''' read in full.
    ''' </summary>
    Private Sub Label_MouseHover(sender As Object, e As EventArgs) Handles lbl_Listenpfad.MouseHover, lblStartProgrammNameEinfachlauf.MouseHover, lblStartProgrammNamePalettenlauf.MouseHover, lblBarcodeStartFile.MouseHover
        Dim Lbl As Label = DirectCast(sender, Label)
        SettingsToolTip.SetToolTip(Lbl, Lbl.Text)
    End Sub

    ''' <summary>
    ''' Both program-selection buttons share one language entry as their tooltip.
    ''' </summary>
    Private Sub BtSetMeasRoutine_MouseHover(sender As Object, e As EventArgs) Handles butProgrammSetzenEinfachlauf.MouseHover, butProgrammSetzenPalettenlauf.MouseHover
        Dim Bt As Button = DirectCast(sender, Button)
        SettingsToolTip.SetToolTip(Bt, Lng.Einstellungen(81))
    End Sub

    Private Sub ChkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen_MouseHover(sender As Object, e As EventArgs) Handles chkZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen.MouseHover
        Dim Chk As CheckBox = DirectCast(sender, CheckBox)
        SettingsToolTip.SetToolTip(Chk, Lng.Einstellungen(118))
    End Sub

    ''' <summary>
    ''' Sets the drop-down width to the measured pixel width of the current text. maxWidth starts at
    ''' 0 and only one string is measured, so the result is just that text's width; for example,
    ''' 143.6 rounds to 144. Any error is ignored.
    ''' </summary>
    Private Sub Cbx_MouseHover(sender As Object, e As EventArgs)
        Try
            Dim maxWidth As Single = 0F
            Dim Cbx As ComboBox = DirectCast(sender, ComboBox)
            Using grf As Graphics = Cbx.CreateGraphics()
                maxWidth = Math.Max(maxWidth, grf.MeasureString(Cbx.Text, Cbx.Font).Width)
            End Using
            Cbx.DropDownWidth = CInt(maxWidth)
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Keeps at least one of the three multi-run abort options checked. Checking a box exits at
    ''' once. Unchecking a box re-checks it if the other two are both off, and that second
    ''' CheckedChanged event then exits early. More than one option may be checked at the same time.
    ''' The controls are matched by their upper-cased Name, so renaming a control breaks this.
    ''' </summary>
    Private Sub AbortOptionsM_CheckedChanged(sender As Object, e As EventArgs) Handles ChkRestartMulti.CheckedChanged, ChkNextMrMulti.CheckedChanged, ChkAbortMulti.CheckedChanged
        Try
            Dim chk As CheckBox = DirectCast(sender, CheckBox)
            If chk.CheckState = CheckState.Checked Then
                Exit Sub
            End If
            If chk.Name.ToUpper = "CHKRESTARTMULTI" Then
                If (Not ChkNextMrMulti.Checked) And (Not ChkAbortMulti.Checked) Then
                    ChkRestartMulti.Checked = True
                End If
            ElseIf chk.Name.ToUpper = "CHKNEXTMRMULTI" Then
                If (Not ChkRestartMulti.Checked) And (Not ChkAbortMulti.Checked) Then
                    ChkNextMrMulti.Checked = True
                End If
            ElseIf chk.Name.ToUpper = "CHKABORTMULTI" Then
                If (Not ChkRestartMulti.Checked) And (Not ChkNextMrMulti.Checked) Then
                    ChkAbortMulti.Checked = True
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the multi-run handler, applied to the three pallet-run abort options.
    ''' </summary>
    Private Sub AbortOptionsP_CheckedChanged(sender As Object, e As EventArgs) Handles ChkRestartPallet.CheckedChanged, ChkNextMrPallet.CheckedChanged, ChkAbortPallet.CheckedChanged
        Try
            Dim chk As CheckBox = DirectCast(sender, CheckBox)
            If chk.CheckState = CheckState.Checked Then
                Exit Sub
            End If
            If chk.Name.ToUpper = "CHKRESTARTPALLET" Then
                If (Not ChkNextMrPallet.Checked) And (Not ChkAbortPallet.Checked) Then
                    ChkRestartPallet.Checked = True
                End If
            ElseIf chk.Name.ToUpper = "CHKNEXTMRPALLET" Then
                If (Not ChkRestartPallet.Checked) And (Not ChkAbortPallet.Checked) Then
                    ChkNextMrPallet.Checked = True
                End If
            ElseIf chk.Name.ToUpper = "CHKABORTPALLET" Then
                If (Not ChkRestartPallet.Checked) And (Not ChkNextMrPallet.Checked) Then
                    ChkAbortPallet.Checked = True
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when a confirmation checkbox becomes checked. It turns gray while
    ''' chk_BildBeiBCAnzeigen is off and white while it is on. Unchecking leaves the current colour
    ''' unchanged.
    ''' </summary>
    Private Sub ShowPicture_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.CheckedChanged, chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.CheckedChanged
        Const requiredCheckedState As Boolean = True
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        If chk.CheckState <> CheckState.Checked Then
            Exit Sub
        End If
        If chk_BildBeiBCAnzeigen.Checked <> requiredCheckedState Then
            chk.ForeColor = Color.Gray
        Else
            chk.ForeColor = Color.White
        End If
    End Sub

    Private Sub ShowPicture_MouseHover(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf.MouseHover, chkBestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf.MouseHover

        Dim obj As CheckBox = DirectCast(sender, CheckBox)
        ' Builds the tooltip from language entry 113 by putting entry 18, wrapped in angle
        ' brackets, where "{0}" appears. The tooltip is rebuilt on every hover, so it follows the
        ' language table that is currently loaded.
        Dim strTemp As String = Lng.Einstellungen.Item(113).Replace("{0}", "<" & Lng.Einstellungen.Item(18) & ">")
        SettingsToolTip.SetToolTip(obj, strTemp)

    End Sub

    Private Sub ChkMsgMoveWrist_MouseHover(sender As Object, e As EventArgs) Handles ChkMsgMoveWristPallet.MouseHover
        Dim obj As CheckBox = DirectCast(sender, CheckBox)
        ' The text comes from language entry 114 of the settings table and is assigned again on
        ' each hover.
        SettingsToolTip.SetToolTip(obj, Lng.Einstellungen.Item(114))
    End Sub

    ''' <summary>
    ''' The warning label is shown exactly while the multi-run wrist message is checked.
    ''' </summary>
    Private Sub ChkMsgMoveWristMulti_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMsgMoveWristMulti.CheckedChanged
        LblAttentionMoveWristMulti.Visible = ChkMsgMoveWristMulti.Checked
    End Sub

    Private Sub ChkMsgMoveWristPallet_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMsgMoveWristPallet.CheckedChanged
        LblAttentionMoveWristPallet.Visible = ChkMsgMoveWristPallet.Checked
    End Sub

    ''' <summary>
    ''' Changes only the colour of the default-values checkbox; it stays enabled when pallet run is
    ''' off.
    ''' </summary>
    Private Sub ChkPalettenlauf_CheckedChanged(sender As Object, e As EventArgs) Handles chkPalettenlauf.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        ChkLoadDefaultValPallet.ForeColor = If(chk.Checked, Color.White, Color.Gray)
    End Sub

    Private Sub ChShowImageAfterLoadRoutine_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        ChShowImageAfterLoadRoutine.ForeColor = If(chk.Checked, Color.White, Color.Gray)
    End Sub

    ''' <summary>
    ''' The grid is enabled and disabled, while the preset checkbox is only recoloured.
    ''' </summary>
    Private Sub ChkUseDefinedStartOffset_CheckedChanged(sender As Object, e As EventArgs) Handles ChkUseDefinedStartOffset.CheckedChanged
        Dim chk As CheckBox = DirectCast(sender, CheckBox)
        DgvStartOffsets.Enabled = chk.Checked
        ChkPresetDefinedStartOffset.ForeColor = If(chk.Checked, Color.White, Color.Gray)
    End Sub

    ''' <summary>
    ''' Finds the page's label by turning the checkbox name into a label name, for example
    ''' ChUsePageMulti into LblMulti, and looking it up by key in TlpSettings. The lookup gives
    ''' Nothing when no such label exists. The stripped part, here "Multi", must appear in
    ''' ClsUse.Options before anything happens.
    ''' </summary>
    Private Sub ChUsePage_CheckedChanged(sender As Object, e As EventArgs)
        Const requiredCheckedState As Boolean = True
        Try
            Dim chk As CheckBox = DirectCast(sender, CheckBox)
            Dim slabelName As String = chk.Name.Replace("ChUsePage", "Lbl")
            Dim lbl As Label = DirectCast(TlpSettings.Controls(slabelName), Label)
            If lbl IsNot Nothing Then
                Dim oUse As New ClsUse
                Dim slabelPart As String = lbl.Name.Substring(3) ' Remove "Lbl"
                If oUse.Options.Contains(slabelPart) Then
                    Dim requirecheckbox0 As CheckBox() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet}
                    ' Single, Multi and Pallet form the required group. Any other page checkbox
                    ' skips this block, and its label visibility simply follows the checkbox.
                    Dim isRequiredPage As Boolean = requirecheckbox0.Contains(chk)
                    If isRequiredPage <> requiredCheckedState Then
                    Else
                        Dim requirecheckbox As CheckBox() = requirecheckbox0
                        ' This runs after the change, so the clicked box, if just unchecked, is
                        ' already excluded. For example, if only Single was checked and the user
                        ' unchecks it, the count is 0 and Single is checked again, which re-enters
                        ' this handler with the box checked.
                        Dim addOnscheckbox As CheckBox() = requirecheckbox.Where(Function(x) x.Checked).ToArray
                        If addOnscheckbox.Count > 0 Then
                            lbl.Visible = chk.Checked
                        Else
                            chk.Checked = True
                        End If

                        GoTo weiter
                    End If
                    lbl.Visible = chk.Checked
weiter:
                    lbl.Visible = chk.Checked
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the checked page names in a fixed order with the "ChUsePage" prefix removed. For
    ''' example, Single and Pallet checked gives "Single,Pallet", and nothing checked gives an empty
    ''' string. After an exception it returns "Single".
    ''' </summary>
    Private Function CollectUsedPages() As String
        Try
            Dim Checkboxes As CheckBox() = {ChUsePageSingle, ChUsePageMulti, ChUsePagePallet, ChUsePageAddOns}

            Dim ChkChecked As IEnumerable(Of CheckBox) = Checkboxes.Where(Function(x) x.Checked)

            Dim ChkNames As String() = ChkChecked.Select(Function(x) x.Name.Replace("ChUsePage", "")).ToArray

            Return String.Join(",", ChkNames)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            Return "Single"
        End Try
    End Function

    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the manual whether or not Alt is held.
        If e.KeyCode = Keys.F1 Or (e.Alt AndAlso e.KeyCode = Keys.F1) Then
            OpenManual()
            Exit Sub
        End If
    End Sub

#End Region

End Class
