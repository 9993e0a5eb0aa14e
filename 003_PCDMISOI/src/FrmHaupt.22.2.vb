' Handles the events PCDLRN raises while a part program runs and mirrors them onto the form's
' controls. Each UI change is sent to the form's thread through Invoke when InvokeRequired is
' true. A polling timer copies the enabled state of the execution window's buttons, taken from
' ExecWinAPI handles, onto the form's buttons until the close-dialog handler clears ExecWinAPI.
' The executed-object handler scores each dimension's tolerance usage against a warn limit and
' raises APPSetting.Result to Critical or OOT, and the end-of-execution handler resets the shared
' run state and re-enables program selection. GetHash separately reduces a bitmap to a
' fixed-length brightness pattern.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports System.Runtime.Remoting.Contexts
Imports System.Runtime.Versioning
Imports System.Threading
Imports System.Timers
Imports Newtonsoft.Json
Imports PCDLRN
Imports pcdmis_oi.mdlAPI
Imports PCDMIS_OI.Mdl_ErrorLog
Imports PCDMIS_OI.InitialisierungsClass
Imports PCDMIS_OI.DimenParam
Imports PCDMIS_OI.FehlerHandling
Imports PCDMIS_OI.FormExportProgramm
Imports PCDMIS_OI.MdlDeclarations
Imports PCDMIS_OI.MsgBoxSichtbarSteuern

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form


#Region "Create Hash from Bitmap"

    ''' <summary>
    ''' Scales the image to 16x16 and returns 256 flags, one per pixel, each true when the pixel's
    ''' brightness is below 0.5. The order is fixed, row by row, so lists from different images line
    ''' up position by position. On any exception the stack trace is logged and an empty list is
    ''' returned rather than Nothing.
    ''' </summary>
    Public Function GetHash(ByVal bmpSource As Bitmap) As List(Of Boolean)

        Try

            Dim lResult As New List(Of Boolean)
            ' The Bitmap(source, size) constructor resamples into a new image, and Using disposes
            ' that copy even when Return leaves the block early.
            Using bmpMin As New Bitmap(bmpSource, New Size(16, 16))

            For j As Integer = 0 To bmpMin.Height - 1
                For i As Integer = 0 To bmpMin.Width - 1
                    ' GetBrightness lies between 0 and 1, so 0.5 splits dark from light. With j as
                    ' the row and i as the column, pixel (3, 1) lands at index 1*16+3 = 19.
                    lResult.Add(bmpMin.GetPixel(i, j).GetBrightness < 0.5)
                Next
            Next

            Return lResult
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

        Return New List(Of Boolean)

    End Function

#End Region

#Region "Timer"

#End Region


    'Timer Update fuer PCDMIS Execution Window
    Private Sub TimerUpdateExecutionWindow_Tick(sender As Object, e As EventArgs) Handles TimerUpdateExecutionWindow.Elapsed

        ' Elapsed is raised on a pool thread, so the control updates below go through Invoke.
        Dim SenderTimer As System.Timers.Timer = sender

        Try

            ' The timer is stopped for the length of the tick so a slow tick cannot overlap the
            ' next Elapsed, and Finally restarts it even after an error.
            If Me.InvokeRequired = True Then
                Me.Invoke(Sub()
                              SenderTimer.Stop()
                          End Sub)
            Else
                SenderTimer.Stop()
            End If

            ' The close-dialog handler sets ExecWinAPI to Nothing, after which ticks leave the
            ' four buttons in their last state.
            If ExecWinAPI IsNot Nothing Then
                If Me.InvokeRequired Then
                    Me.Invoke(Sub()
                                  ' Each form button takes the enabled state of the matching
                                  ' execution-window button's handle.
                                  butEraseHit.Enabled = IsWindowEnabled(ExecWinAPI?.Erase.IhWnd)
                                  butContinue.Enabled = IsWindowEnabled(ExecWinAPI?.Continue.IhWnd)
                                  butStop.Enabled = IsWindowEnabled(ExecWinAPI?.Stop.IhWnd)
                                  butCancel.Enabled = IsWindowEnabled(ExecWinAPI?.Cancel.IhWnd)
                              End Sub)
                Else
                    butEraseHit.Enabled = IsWindowEnabled(ExecWinAPI?.Erase.IhWnd)
                    butContinue.Enabled = IsWindowEnabled(ExecWinAPI?.Continue.IhWnd)
                    butStop.Enabled = IsWindowEnabled(ExecWinAPI?.Stop.IhWnd)
                    butCancel.Enabled = IsWindowEnabled(ExecWinAPI?.Cancel.IhWnd)
                End If

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace)
        Finally
            SenderTimer.Start()
        End Try

    End Sub

    ''' <summary>
    ''' Stores the message in the shared fields MsgType and PcdErrorText before starting
    ''' ObjektTimerMsgBoxUpdate, so they are already set when that timer runs. It also marks the
    ''' message label red and enables Continue with the Play image.
    ''' </summary>
    Private Sub Pcd_EventsMaschine_ErrorMsg(ByVal Msg As String, ErrorType As Integer)
        'Darstellung Error aus PCDMIS Execution - Fenster.
        Try


            MsgType = "Error"
            PcdErrorText = Msg.ToString

            If InvokeRequired Then
                Invoke(Sub()
                           Me.lblPCDMISMessageBox.ForeColor = Color.Red
                           butContinue.Enabled = True
                           butContinue.BackgroundImage = My.Resources.Resources.Play
                           ObjektTimerMsgBoxUpdate.Start()
                       End Sub)

            Else

                Me.lblPCDMISMessageBox.ForeColor = Color.Red
                butContinue.Enabled = True
                butContinue.BackgroundImage = My.Resources.Resources.Play
                ObjektTimerMsgBoxUpdate.Start()
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try


    End Sub

#Region "PCDMIS Events"

    Private Sub PCD_Events_OnCommentInputDialogClose(CommentInputDialog As PCDLRN.CommentInputDialog, PushedBtnID As Integer)
        Try

            ' IsAfterOnStartEvent is cleared in OnEndExecution, so a comment dialog closing after
            ' a run does not stop the input timer or reset the remote panel buttons.
            If IsAfterOnStartEvent Then

                Invoke(Sub()
                           TimerEingabeFeldTimer.Stop()

                       End Sub)
                RemotePanelButtonsDefaultValues()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try


    End Sub

    Private Sub PCD_Events_OnCloseExecutionDialog(ExecutionWindow As PCDLRN.ExecutionWindow)
        ' Set before the Try, so the handle field is changed even if a later step throws.
        PcdWinExecDlghWnd = -1000

        Try

            ' If the timer is Nothing, ?.Enabled yields Nothing, which the If treats as false.
            If (TimerGrabPcdExecuteWindow?.Enabled) Then TimerSetzen(TimerGrabPcdExecuteWindow, False)


            ' Clearing this makes the execution-window timer skip the button mirroring.
            ExecWinAPI = Nothing

            Invoke(Sub()
                       PP_Fortschritt.Value = 0
                   End Sub)


        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub




#End Region

    ''' <summary>
    ''' PartTerminationType is first set to -1 and stays there for any TerminationType other than 1
    ''' or 2, in which case neither the end timer nor the halted timer is started.
    ''' </summary>
    Private Sub PCD_Events_OnEndExecution(PartProg As PartProgram, TerminationType As Integer)
        ' TerminationType = 1 = Successfull; 2 = Canceled
        Try

            ' Resetting this flag stops later comment-dialog closes from touching the remote panel
            ' state.
            IsAfterOnStartEvent = False
            PartTerminationType = -1
            APPSetting.FirstFicturePlace = False

            Select Case TerminationType

                Case 1

                    Fortschritt = 0
                    LogProgrammSchreiben("Successful")
                    ProgrammAbgebrochenManuellGeschlossen = False
                    PartTerminationType = 1

                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      TimerProgrammLaufEnde.Start()

                                  End Sub)
                    Else

                        TimerProgrammLaufEnde.Start()

                    End If

                Case 2

                    LogProgrammSchreiben("Canceled")
                    ProgrammAbgebrochenManuellGeschlossen = True
                    PartTerminationType = 2


                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      TimerProgrammAngehalten.Start()
                                  End Sub)

                    Else

                        TimerProgrammAngehalten.Start()
                    End If

            End Select

            ' FirstMrEndMulti is only ever set to True here, never reset, so it records that at
            ' least one multi-run pass has ended.
            If APPSetting.Lauftyp = "Mehrfachlauf" Then
                If FirstMrEndMulti = False Then
                    FirstMrEndMulti = True
                End If
            End If

            ' TimerActivateMachineEvents?.Enabled is Nothing when the timer is Nothing, so Stop is
            ' only called on an existing, running timer.
            If (TimerActivateMachineEvents?.Enabled) Then TimerActivateMachineEvents.Stop()

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              LblTimeRemaining.Visible = False
                          End Sub)

            Else
                LblTimeRemaining.Visible = False
            End If


            ' Drops the reference to the machine event source once the run has ended.
            Pcd_EventsMaschine = Nothing

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              lblPCDMISMessageBox.Text = Nothing
                              tbxMeinKommentar.Text = Nothing
                              tbxMeinKommentar.Visible = False
                              LblPcdMsg.Text = Nothing
                          End Sub)
            Else

                lblPCDMISMessageBox.Text = Nothing
                tbxMeinKommentar.Text = Nothing
                tbxMeinKommentar.Visible = False
                LblPcdMsg.Text = Nothing
            End If

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              ' If(x = False, True, False) is Not x, so the program-selection
                              ' buttons are enabled unless APPSetting.ProgrammAuswahlSperren is
                              ' set.
                              but_PPHinzu.Enabled = If(APPSetting.ProgrammAuswahlSperren = False, True, False)
                              BtLoadRoutine.Enabled = If(APPSetting.ProgrammAuswahlSperren = False, True, False)
                              butStop.Enabled = True
                              butCancel.Enabled = True
                              butCancel.BackgroundImage = My.Resources.Resources.Cancel
                          End Sub)

            Else

                but_PPHinzu.Enabled = If(APPSetting.ProgrammAuswahlSperren = False, True, False)
                BtLoadRoutine.Enabled = If(APPSetting.ProgrammAuswahlSperren = False, True, False)
                butStop.Enabled = True
                butCancel.Enabled = True
                butCancel.BackgroundImage = My.Resources.Resources.Cancel
            End If

            ' The execution window reference is cleared last, after every UI reset above.
            PCD.ExWin = Nothing

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try


    End Sub

    Private Sub PCD_Events_OnObjectAboutToExecute(PartProg As PartProgram, Cmmd As Command)
        Try

            ' Both about-to-execute events hand the command to ObjectAboutToExecute, and its
            ' return value is not used.
            Dim x = ObjectAboutToExecute(PartProg, Cmmd)

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    Private Sub PCD_Events_OnObjectAboutToExecute2(PartProg As PartProgram, Cmmd As Command, Arm As Integer)
        'Eigentliches OnObjectAboutToExecute ist Depricated
        Try
            Dim x = ObjectAboutToExecute(PartProg, Cmmd)
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try


    End Sub

    Private Sub PCD_Events_OnCloseRemotePanelDialog(PartProg As PartProgram, DialogId As Integer, hClosedWnd As Integer, Message As String, PushedBtnID As Integer)

        Try

            ' PCD-MIS is shown again after a remote panel dialog closes, unless
            ' APPSetting.PCDMIS_Unsichtbar requests it hidden.
            PCD.App.Visible = If(APPSetting.PCDMIS_Unsichtbar = True, False, True)

        Catch ex As Exception
        End Try

    End Sub


    Private Sub PCD_Events_OnObjectExecuted(PartProg As PartProgram, Cmmd As Command)

        Dim CurrentMethodName As String
        ' Frame 0 is this method, so its name tags the log lines written below.
        CurrentMethodName = New StackTrace().GetFrame(0).GetMethod().Name

        Try


            ' Without a configured warn limit, no command is evaluated at all.
            If String.IsNullOrEmpty(APPSetting.WarnGrenze) = False Then

                If Cmmd.IsFlowControl = True Then
                    ' A marked flow-control assignment to WARNLIMIT in the part program overrides
                    ' the limit, stored as text and converted with CDbl at comparison time.
                    If Cmmd.FlowControlCommand.GetLeftSideOfExpression() = "WARNLIMIT" Then
                        If Cmmd.Marked = True Then
                            WarnGrenzeLocal = CStr(Cmmd.FlowControlCommand.GetRightSideOfExpression())
                        End If
                    End If
                End If

                ' This reads as (Result = OOT) = False. Once any dimension is out of tolerance,
                ' later commands are no longer scored in this handler.
                If APPSetting.Result = EnumResult.OOT = False Then

                    If Cmmd.IsDimension = True Or Cmmd.IsFCFCommand = True Or Cmmd.IsConstructedFeature = True _
                       Or Cmmd.Type = OBTYPE.END_MEASURED_FEATURE Or Cmmd.Type = OBTYPE.THICKNESS_GAGE Then

                        'Liste von Dimensionen erstellen
                        DimenCmd = DimensionCommand(APPSetting.FolderAlleUserEinstellungen, Cmmd, -1, "DIMENSIONS180464", "GEOTOL010321")

                        ' DimenCmd holds one entry per dimension value produced by this command.
                        If IsNothing(DimenCmd) = False Then


                            For i = 0 To DimenCmd.Count - 1

                                If IsNothing(DimenCmd) = False Then

                                    If Not IsNothing(DimenCmd(i).DimensionType) Then


                                        If DimenCmd(i).IsFCFCommand = True Then

                                            ' When the part program shows minus tolerances without
                                            ' a sign, an FCF lower tolerance is negated so UTol -
                                            ' LTol gives the full band. For example, UTol 0.1 and
                                            ' a stored LTol 0.05 become a band of 0.1 - (-0.05) =
                                            ' 0.15.
                                            If PCD.Part.PartProgramSettings.MinusTolerancesShowNegative = False Then

                                                DimenCmd(i).LTol = -DimenCmd(i).LTol

                                            End If


                                        End If


                                        With DimenCmd(i)

                                            ' Entries whose axis letter starts with "DF" are
                                            ' skipped, and the length check keeps Substring(0, 2)
                                            ' from throwing on one-letter axes.
                                            If .AxisLetter.Length > 1 Then
                                                If .AxisLetter.Substring(0, 2) = "DF" Then Continue For
                                            End If

                                            ' OutOfTol 0 means the entry is inside tolerance and
                                            ' gets scored. Any other value marks the result OOT
                                            ' and Exit For stops scanning the remaining entries.
                                            Select Case .OutOfTol

                                                Case 0

                                                    Select Case APPSetting.Result

                                                        ' An empty Case: once Critical, later in-tolerance
                                                        ' entries are not scored, since Critical can only
                                                        ' rise to OOT.
                                                        Case EnumResult.Critical

                                                        Case Else

                                                            Dim TolDifference As Double
                                                            Dim TolDiff_Percent As Double
                                                            Dim Deviation_Percent As Double

                                                            TolDifference = .UTol - .LTol

                                                            ' A zero-width band is skipped, which avoids
                                                            ' dividing by zero below.
                                                            If TolDifference <> 0 Then
                                                                Select Case .DimensionType.ToUpper


                                                                    Case "SYMMETRY",
                                                                         "PERPENDICULARITY",
                                                                         "ANGULARITY",
                                                                         "CONCENTRICITY",
                                                                         "COAXIALITY",
                                                                         "CYLINDRICITY",
                                                                         "PARALLELISM",
                                                                         "POSITION",
                                                                         "TRUE_DIAM_LOCATION",
                                                                         "PROFILE_LINE",
                                                                         "PROFILE_SURFACE",
                                                                         "FLATNESS",
                                                                         "FLATNESS_LOCATION",
                                                                         "TRUE_FLATNESS_LOCATION",
                                                                         "CIRCULARITY",
                                                                         "RUNOUT",
                                                                         "TOTAL_RUNOUT",
                                                                         "CIRCULAR_RUNOUT",
                                                                         "ROUNDNESS",
                                                                         "ROUNDNESS_LOCATION",
                                                                         "TRUE_ROUNDNESS_LOCATION",
                                                                         "STRAIGHTNESS",
                                                                         "STRAIGHTNESS_LOCATION",
                                                                         "TRUE_STRAIGHTNESS_LOCATION"

                                                                        ' Geometric tolerances use the whole band plus
                                                                        ' bonus. For example, deviation 0.03 with UTol 0.05,
                                                                        ' LTol 0 and bonus 0.05 gives 0.03*100/0.1 = 30
                                                                        ' percent.
                                                                        Deviation_Percent = ((Math.Abs(.Deviation) * 100) / (TolDifference + .Bonus))

                                                                        If DebugMode = True Then Mdl_ErrorLog.WriteLogFile($"PRC: {CurrentMethodName}; ID={ .ID}, DimensionType={ .DimensionType}, TolUsage={FormatNumber(Deviation_Percent, 1)}, NOM={FormatNumber(.Nominal, 5)}, DEV={FormatNumber(.Deviation, 5)}, TolRange={FormatNumber(.LTol, 5)} to {FormatNumber(.UTol, 5)}, BONUS={FormatNumber(.Bonus, 5)}", "PCD_Events_OnObjectExecuted")

                                                                    Case Else

                                                                        ' Other dimensions are measured against half the
                                                                        ' band. For example, UTol 0.1, LTol -0.1 and
                                                                        ' deviation 0.05 give 5/0.2*2 = 50 percent.
                                                                        Deviation_Percent = (((Math.Abs(.Deviation) * 100) / (TolDifference) * 2))

                                                                        If DebugMode = True Then Mdl_ErrorLog.WriteLogFile($"PRC: {CurrentMethodName}; ID={ .ID}, DimensionType={ .DimensionType}, TolUsage={FormatNumber(Deviation_Percent, 1)}, NOM={FormatNumber(.Nominal, 5)}, DEV={FormatNumber(.Deviation, 5)}, TolRange={FormatNumber(.LTol, 5)} to {FormatNumber(.UTol, 5)}, BONUS={FormatNumber(.Bonus, 5)}", "PCD_Events_OnObjectExecuted")

                                                                End Select



                                                                ' If WarnGrenzeLocal is not numeric, CDbl throws;
                                                                ' the Catch logs it and the remaining entries go
                                                                ' unchecked. With a limit of 80, a usage of 85 sets
                                                                ' Critical.
                                                                If Deviation_Percent > CDbl(WarnGrenzeLocal) Then

                                                                    APPSetting.Result = EnumResult.Critical

                                                                    If DebugMode = True Then Mdl_ErrorLog.WriteLogFile($"PRC: {CurrentMethodName}; ID={ .ID}, ResultColorIndex=2, TolUsage={FormatNumber(Deviation_Percent, 1)}, WarnLimit={WarnGrenzeLocal}", "PCD_Events_OnObjectExecuted")

                                                                End If




                                                            End If
                                                    End Select

                                                Case Else

                                                    APPSetting.Result = EnumResult.OOT
                                                    ' Unlike the debug lines, the out-of-tolerance entry
                                                    ' is always logged.
                                                    Mdl_ErrorLog.WriteLogFile($"PRC: {CurrentMethodName}; ID={ .ID}, ResultColorIndex=3, OOT={FormatNumber( .OutOfTol, 5)}", "PCD_Events_OnObjectExecuted")
                                                    Exit For

                                            End Select

                                        End With
                                    End If
                                End If

                            Next



                        End If

                    End If


                End If

            End If

        Catch ex As Exception
            ' Any failure in the scan, including a failed CDbl, ends the evaluation for this
            ' command and leaves APPSetting.Result as it stood.
            WriteError(ex.StackTrace, True)

        End Try

    End Sub


End Class
