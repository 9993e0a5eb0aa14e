Imports System.Windows.Forms
Imports CsUpdater.SharedC_Sharp
Imports CsUpdater.SharedC_Sharp.EncryptionHelper
Imports Newtonsoft.Json
Imports Engine_PCDLRN
Imports System.Threading
Imports Microsoft.VisualBasic.Logging
Imports System.Reflection


Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Pcd Events"

    ''' <summary>
    ''' Handles an error message from the measuring software. It stores the message, then on the UI
    ''' thread colours the message label red, enables Continue with the play image and starts
    ''' ObjektTimerMsgBoxUpdate. Both branches do the same thing, so the result is the same from any
    ''' thread.
    ''' </summary>
    Private Sub Pcd_EventsMaschine_ErrorMsg(ByVal Msg As String, ByVal ErrorType As Integer) Handles Pcd_EventsMaschine.ErrorMsg

        Try

            MsgType = "Error"

            PcdErrorText = Msg.ToString()

            If Me.InvokeRequired Then

                Me.Invoke(Sub()
                              lblPCDMISMessageBox.ForeColor = Color.Red
                              butContinue.Enabled = True
                              butContinue.BackgroundImage = My.Resources.Play
                              Me.ObjektTimerMsgBoxUpdate.Start()
                          End Sub)

            Else
                lblPCDMISMessageBox.ForeColor = Color.Red
                butContinue.Enabled = True
                butContinue.BackgroundImage = My.Resources.Play
                Me.ObjektTimerMsgBoxUpdate.Start()

            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Runs only during a run. It stops the input-field timer on the UI thread, then resets the
    ''' remote-panel buttons. Invoke also works when already on the UI thread, so no InvokeRequired
    ''' check is needed here.
    ''' </summary>
    Private Sub PCD_Events_OnCommentInputDialogClose(ByVal CommentInputDialog As PCDLRN.CommentInputDialog, ByVal PushedBtnID As Integer) Handles PCD_Events.OnCommentInputDialogClose

        Try

            If Me.IsAfterOnStartEvent Then

                Me.Invoke(Sub()
                              Me.TimerEingabeFeldTimer.Stop()
                          End Sub)

                RemotePanelButtonsDefaultValues()

            End If

        Catch ex As Exception

            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub PCD_Events_OnCloseExecutionDialog(ByVal ExecutionWindow As PCDLRN.ExecutionWindow) Handles PCD_Events.OnCloseExecutionDialog

        ' A negative value marks the execution dialog handle as no longer valid before any cleanup
        ' runs, so other code stops using the old handle even if the cleanup throws.
        MdlDeclarations.PcdWinExecDlghWnd = -1000

        Try
            ' The null-conditional makes a missing timer count as not enabled, so TimerSetzen is
            ' only called on an existing, running timer.
            If Me.TimerGrabPcdExecuteWindow?.Enabled Then
                Me.TimerSetzen(Me.TimerGrabPcdExecuteWindow, False)

            End If


            Me.ExecWinAPI = Nothing

            Me.Invoke(Sub()
                          PP_Fortschritt.Value = 0
                      End Sub)


        Catch ex As Exception

            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Resets the per-run state and records how the run ended. It starts the end or stop timer on
    ''' the UI thread, then clears the message fields and re-enables the controls. Any termination
    ''' type other than 1 or 2 leaves PartTerminationType at -1 and starts no timer.
    ''' </summary>
    Private Sub PCD_Events_OnEndExecution(ByVal PartProg As PCDLRN.PartProgram, ByVal TerminationType As Integer) Handles PCD_Events.OnEndExecution

        ' Always True, so comparing InvokeRequired with it is the same as testing InvokeRequired
        ' directly.
        Dim boolInvokeRequired As Boolean = True

        Try

            Me.IsAfterOnStartEvent = False
            Me.PartTerminationType = -1

            APPSetting.FirstFicturePlace = False

            Select Case TerminationType

                Case 1

                    'Program successfully ended

                    MdlDeclarations.Fortschritt = 0
                    LogProgrammSchreiben("Successful")
                    MdlDeclarations.ProgrammAbgebrochenManuellGeschlossen = False
                    Me.PartTerminationType = 1
                    ' The end-of-run timer is a Forms timer, so it is started through Invoke when
                    ' the event arrives on another thread.
                    If Me.InvokeRequired() = boolInvokeRequired Then
                        Me.Invoke(Sub()
                                      Me.TimerProgrammLaufEnde.Start()
                                  End Sub)
                    Else
                        Me.TimerProgrammLaufEnde.Start()
                    End If

                Case 2

                    'Program canceled by user

                    LogProgrammSchreiben("Canceled")

                    MdlDeclarations.ProgrammAbgebrochenManuellGeschlossen = True
                    Me.PartTerminationType = 2
                    If Me.InvokeRequired() = boolInvokeRequired Then
                        Me.Invoke(Sub()
                                      Me.TimerProgrammAngehalten.Start()
                                  End Sub)
                    Else
                        Me.TimerProgrammAngehalten.Start()
                    End If


            End Select

            ' Marks the first finished run of a multi-run sequence. Later ends leave the flag set.
            If MdlDeclarations.APPSetting.Lauftyp = "Mehrfachlauf" AndAlso Not Me.FirstMrEndMulti Then

                Me.FirstMrEndMulti = True

            End If


            If Me.TimerActivateMachineEvents?.Enabled Then

                Me.TimerActivateMachineEvents.Stop()

            End If

            If Me.InvokeRequired() = boolInvokeRequired Then

                Me.Invoke(Sub()
                              Me.LblTimeRemaining.Visible = False
                          End Sub)

            Else
                Me.LblTimeRemaining.Visible = False

            End If

            ' Dropping the reference also drops the WithEvents subscription, so no further machine
            ' events reach this form until a new machine object is assigned.
            Me.Pcd_EventsMaschine = Nothing

            If Me.InvokeRequired() Then

                Me.Invoke(Sub()
                              lblPCDMISMessageBox.Text = Nothing
                              Me.tbxMeinKommentar.Text = Nothing
                              Me.tbxMeinKommentar.Visible = False
                              Me.LblPcdMsg.Text = Nothing
                          End Sub)

            Else
                Me.lblPCDMISMessageBox.Text = Nothing
                Me.tbxMeinKommentar.Text = Nothing
                Me.tbxMeinKommentar.Visible = False
                Me.LblPcdMsg.Text = Nothing

            End If

            ' Program selection stays disabled when ProgrammAuswahlSperren is set. Stop and Cancel
            ' are always re-enabled for the next run.
            If Me.InvokeRequired() Then

                Me.Invoke(Sub()
                              but_PPHinzu.Enabled = Not MdlDeclarations.APPSetting.ProgrammAuswahlSperren
                              BtLoadRoutine.Enabled = Not MdlDeclarations.APPSetting.ProgrammAuswahlSperren
                              butStop.Enabled = True
                              butCancel.Enabled = True
                              butCancel.BackgroundImage = My.Resources.Cancel
                          End Sub)

            Else
                but_PPHinzu.Enabled = Not MdlDeclarations.APPSetting.ProgrammAuswahlSperren
                BtLoadRoutine.Enabled = Not MdlDeclarations.APPSetting.ProgrammAuswahlSperren
                butStop.Enabled = True
                butCancel.Enabled = True
                butCancel.BackgroundImage = My.Resources.Cancel

            End If

            MdlDeclarations.PCD.ExWin = Nothing

        Catch ex As Exception

            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Both about-to-execute variants forward to ObjectAboutToExecute. The Arm argument of the
    ''' second one is ignored, so multi-arm events are handled the same way.
    ''' </summary>
    Private Sub PCD_Events_OnObjectAboutToExecute(ByVal PartProg As PCDLRN.PartProgram, ByVal Cmmd As PCDLRN.Command) Handles PCD_Events.OnObjectAboutToExecute

        Try

            ObjectAboutToExecute(PartProg, Cmmd)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    Private Sub PCD_Events_OnObjectAboutToExecute2(ByVal PartProg As PCDLRN.PartProgram, ByVal Cmmd As PCDLRN.Command, ByVal Arm As Integer) Handles PCD_Events.OnObjectAboutToExecute2

        Try

            ObjectAboutToExecute(PartProg, Cmmd)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub


    ''' <summary>
    ''' Restores the visibility of the measuring software's application window from the
    ''' PCDMIS_Unsichtbar setting. Any exception is swallowed without logging.
    ''' </summary>
    Private Sub PCD_Events_OnCloseRemotePanelDialog(ByVal PartProg As PCDLRN.PartProgram, ByVal DialogId As Integer, ByVal hClosedWnd As Integer, ByVal Message As String, ByVal PushedBtnID As Integer) Handles PCD_Events.OnCloseRemotePanelDialog

        Try

            MdlDeclarations.PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the screen that holds this form, reading it on the UI thread when needed. On an
    ''' exception it stops in the debugger and returns Nothing.
    ''' </summary>
    Private Function CurScreen() As Screen

        Try
            If Me.InvokeRequired Then
                CurScreen = Me.Invoke(Function() Screen.FromControl(Me))
            Else
                CurScreen = Screen.FromControl(Me)

            End If

        Catch ex As Exception

            Stop
            CurScreen = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Moves every ready dialog of the measuring software to a point derived from the app window
    ''' settings and makes it topmost. Dialogs with a zero handle are left alone.
    ''' </summary>
    Private Sub PCD_Events_OnDialogOpen(ByVal Dialog As PCDLRN.DmisDialog) Handles PCD_Events.OnDialogOpen

        Dim SWP_NOSIZE As UInteger = &H1
        Dim SWP_SHOWWINDOW As UInteger = &H40
        Dim SWP_NOSENDCHANGING As UInteger = &H400

        Try

            If Dialog.IsReady Then

                Dim WinHandle As IntPtr = New IntPtr(Dialog.Handle)
                If WinHandle = IntPtr.Zero Then

                    Exit Try

                End If

                ' The dialog's top-left corner goes to half of (APP_Width - APP_Left) and half of
                ' (APP_Height - APP_Top). For example, with a width of 1920 and a left of 0 it
                ' lands at x = 960, so the dialog is not centred on that point.
                Dim xPos As Double = (APPSetting.APP_Width - APPSetting.APP_Left) / 2
                Dim yPos As Double = (APPSetting.APP_Height - APPSetting.APP_Top) / 2

                ' Get the current rectangle of the dialog
                Dim currentRect As New mdlAPI.RECT
                ' The rectangle is read only to pass a width and height to SetWindowPos.
                ' SWP_NOSIZE makes SetWindowPos ignore them, so the dialog keeps its size.
                GetWindowRect(WinHandle, currentRect)

                ' Calculate the width and height of the dialog
                Dim width As Integer = Math.Abs(currentRect.Right - currentRect.Left)
                Dim height As Integer = Math.Abs(currentRect.Bottom - currentRect.Top)

                ' SWP_SHOWWINDOW makes sure the dialog is visible. SWP_NOSENDCHANGING suppresses
                ' the position-changing message to the dialog. The Double positions are converted
                ' implicitly to the API's integer parameters.
                SetWindowPos(WinHandle, IntPtr.Zero, xPos, yPos, width, height, SWP_NOSENDCHANGING Or SWP_NOSIZE Or SWP_SHOWWINDOW)

                Dialog.BringToZPosition(PCDLRN.BringToZPositionMode.TopMost)

            End If

        Catch ex As Exception

            If Debugger.IsAttached Then Stop
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Rates each executed dimension against the warn limit and writes the part result into
    ''' APPSetting.Result. Nothing happens when no warn limit is configured.
    ''' </summary>
    Private Sub PCD_Events_OnObjectExecuted(ByVal PartProg As PCDLRN.PartProgram, ByVal Cmmd As PCDLRN.Command) Handles PCD_Events.OnObjectExecuted

        Dim ProcName As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try

            If Not String.IsNullOrEmpty(MdlDeclarations.APPSetting.WarnGrenze) Then

                ' A marked flow-control assignment whose left side is "WARNLIMIT" overrides the
                ' local warn limit for the commands that follow in the same run.
                If Cmmd.IsFlowControl AndAlso Cmmd.FlowControlCommand.GetLeftSideOfExpression() = "WARNLIMIT" AndAlso Cmmd.Marked Then

                    WarnGrenzeLocal = Cmmd.FlowControlCommand.GetRightSideOfExpression().ToString

                End If

                ' Once the result is OOT, this check skips every later command, so an
                ' out-of-tolerance result persists for the rest of the run.
                If (MdlDeclarations.APPSetting.Result <> EnumResult.OOT) AndAlso (Cmmd.IsDimension Or Cmmd.IsFCFCommand Or Cmmd.IsConstructedFeature Or Cmmd.Type = PCDLRN.OBTYPE.END_MEASURED_FEATURE Or Cmmd.Type = PCDLRN.OBTYPE.THICKNESS_GAGE) Then

                    DimenCmd = DimenParam.DimensionCommand(MdlDeclarations.APPSetting.FolderAlleUserEinstellungen,
                                                           Cmmd,
                                                           -1,
                                                           "DIMENSIONS180464",
                                                           "GEOTOL010321")

                    If Not IsNothing(DimenCmd) Then

                        For j As Integer = 0 To DimenCmd.Count - 1

                            If Not IsNothing(DimenCmd) Then

                                If Not IsNothing(DimenCmd(j).DimensionType) Then

                                    If DimenCmd(j).IsFCFCommand Then

                                        ' When the part program shows minus tolerances as positive
                                        ' values, the lower tolerance of a feature-control-frame
                                        ' command is negated. For example, LTol 0.02 becomes
                                        ' -0.02, so with UTol 0.1 the range becomes 0.12.
                                        If Not PCD.Part.PartProgramSettings.MinusTolerancesShowNegative Then

                                            ' Prüfung ist immer positiv, also dreh wie Upper und L/O
                                            DimenCmd(j).LTol = -1 * DimenCmd(j).LTol

                                        End If

                                    End If

                                End If

                            End If

                            With DimenCmd(j)

                                ' Entries whose axis letter starts with "DF" are skipped. The
                                ' length check keeps Substring(0, 2) from throwing on a one-letter
                                ' axis.
                                If .AxisLetter.Length > 1 AndAlso .AxisLetter.Substring(0, 2) = "DF" Then
                                    Continue For
                                End If

                                ' A non-zero OutOfTol sets the result to OOT and ends the loop. An
                                ' in-tolerance entry is rated only while the result is not
                                ' Critical.
                                If (.OutOfTol = 0) Then

                                    If (MdlDeclarations.APPSetting.Result <> EnumResult.Critical) Then

                                        Dim TolRange As Double = .UTol - .LTol

                                        ' A zero tolerance range is skipped, which avoids dividing
                                        ' by zero.
                                        If TolRange <> 0 Then

                                            Dim TolUsage As Double

                                            Select Case (.DimensionType.ToUpper)

                                                Case "SYMMETRY", "PERPENDICULARITY", "ANGULARITY", "CONCENTRICITY", "COAXIALITY", "CYLINDRICITY", "PARALLELISM", "POSITION", "TRUE_DIAM_LOCATION", "PROFILE_LINE", "PROFILE_SURFACE", "FLATNESS", "FLATNESS_LOCATION", "TRUE_FLATNESS_LOCATION", "CIRCULARITY", "RUNOUT", "TOTAL_RUNOUT", "CIRCULAR_RUNOUT", "ROUNDNESS", "ROUNDNESS_LOCATION", "TRUE_ROUNDNESS_LOCATION", "STRAIGHTNESS", "STRAIGHTNESS_LOCATION", "TRUE_STRAIGHTNESS_LOCATION"

                                                    ' For form and position tolerances, usage is the
                                                    ' deviation as a percentage of the range plus bonus.
                                                    ' For example, deviation 0.03, UTol 0.1, LTol 0 and
                                                    ' bonus 0.05 give 0.03 * 100 / 0.15 = 20.
                                                    TolUsage = Math.Abs(.Deviation) * 100 / (TolRange + .Bonus)

                                                    If MdlDeclarations.DebugMode Then

                                                        WriteLogFile($"PRC: {ProcName}; ID={ .ID}, DimensionType={ .DimensionType}, TolUsage={ FormatNumber(TolUsage, 1)}, NOM={ FormatNumber(.Nominal, 5)}, DEV={ FormatNumber(.Deviation, 5)}, TolRange={ FormatNumber(.LTol, 5)} to {FormatNumber(.UTol, 5)}, BONUS={ FormatNumber(.Bonus, 5)}", "PCD_Events_OnObjectExecuted")

                                                    End If

                                                Case Else

                                                    ' Operators run left to right, so this is (|dev| *
                                                    ' 100 / range) * 2, which is usage against half the
                                                    ' range. For example, deviation 0.05 with tolerances
                                                    ' of ±0.1 gives 0.05 * 100 / 0.2 * 2 = 50.
                                                    TolUsage = Math.Abs(.Deviation) * 100 / TolRange * 2

                                                    If MdlDeclarations.DebugMode Then WriteLogFile($"PRC: {ProcName}; ID={ .ID}, DimensionType={ .DimensionType}, TolUsage={ FormatNumber(TolUsage, 1)}, NOM={ FormatNumber(.Nominal, 5)}, DEV={ FormatNumber(.Deviation, 5)}, TolRange={ FormatNumber(.LTol, 5)} to {FormatNumber(.UTol, 5)}, BONUS={ FormatNumber(.Bonus, 5)}", "PCD_Events_OnObjectExecuted")

                                            End Select

                                            ' CDbl throws on a non-numeric limit; the outer Catch
                                            ' logs that. Above the limit the result becomes
                                            ' EnumResult.Critical, which the log records as colour
                                            ' index 2.
                                            If TolUsage > CDbl(MdlDeclarations.WarnGrenzeLocal) Then
                                                MdlDeclarations.APPSetting.Result = EnumResult.Critical

                                                If MdlDeclarations.DebugMode Then WriteLogFile($"PRC: {ProcName}; ID={ .ID}, ResultColorIndex=2, TolUsage={ FormatNumber(TolUsage, 1)}, WarnLimit={ WarnGrenzeLocal}", "PCD_Events_OnObjectExecuted")

                                            End If

                                        End If

                                    End If

                                Else

                                    MdlDeclarations.APPSetting.Result = EnumResult.OOT

                                    ' Unlike the usage logs, this entry is written even when
                                    ' DebugMode is off.
                                    WriteLogFile($"PRC: {ProcName}; ID={ .ID}, ResultColorIndex=3, OOT={ FormatNumber(.OutOfTol, 5)}", "PCD_Events_OnObjectExecuted")
                                    Exit For

                                End If

                            End With

                        Next

                    End If

                End If

            End If

        Catch ex As Exception

            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

#End Region

End Class
