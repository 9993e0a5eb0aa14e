Imports System.Text.RegularExpressions

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Delegates"

    Public Delegate Sub ProcessDelegate()
    Public Delegate Sub InvokeDelegate()
    Public Delegate Sub RefreshThreadDelegateLoad()

#End Region

#Region "Mehrfachlauf"

    ''' <summary>
    ''' Starts the multiple run with every routine of dgvMessauftragMehrfachlauf, from the first
    ''' row. The rows are measured one after the other through TimerMessAblaufStart and
    ''' MessungVorbereiten; TimerProzesseGeschlossenMehrfachlauf moves on to the next row. Nothing
    ''' starts while a measurement runs, with an empty queue, or while a program of the measuring
    ''' software cannot be closed.
    ''' </summary>
    Public Sub MehrfachlaufMessungStart()
        Try
            If APPSetting.WirdGemessen OrElse MessauftragLaeuft Then Exit Sub

            ' The grid's new-row placeholder is not a routine.
            Dim anzahl As Integer = dgvMessauftragMehrfachlauf.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
            If anzahl = 0 Then Exit Sub

            If AlleProgrammeGeschlossen() = False Then Exit Sub

            CloseForm(FrmContext)

            APPSetting.Lauftyp = "Mehrfachlauf"
            APPSetting.curAPP_WindowState = WindowState
            AktuellerLauf = 0
            AnzahlProgramme = anzahl
            DefinierteAnzahlDerProgramme = AnzahlProgramme
            FirstMrEndMulti = False

            ' The group picture is put back when the last routine has finished.
            LastPicOnMultipelRunStart = TryCast(Pic_Gruppe.Image, Bitmap)

            MessauftragLaeuft = True
            APPSetting.WirdGemessen = True

            BereicheVorMessungSperren()
            LaufStatusFarbeEinschalten()

            ' The timer starts the first routine, as it starts each following one.
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub() TimerMessAblaufStart.Start()))
            Else
                TimerMessAblaufStart.Start()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Palettenlauf"

    ''' <summary>
    ''' Selects the routine of the pallet run. With routine Nothing and manuell True the operator
    ''' picks it in a file dialog. The routine's .cfg (variables, areas, picture) and .val (last
    ''' values and pallet layout) are read and shown on the pallet page. MRManuelLoaded records
    ''' whether the routine was picked by hand. Returns False when no routine was chosen, the file
    ''' does not exist or reading failed.
    ''' </summary>
    Public Function ProgrammFuerPaletteAuswahl(routine As String, manuell As Boolean) As Boolean
        Try
            If routine Is Nothing Then
                If Not manuell Then Return False

                Using openFileDialog As New OpenFileDialog() With {
                    .Filter = Lng.SpeichernLadenMenu(3) & "  (*.PRG)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*",
                    .FileName = "",
                    .InitialDirectory = PfadPalettenlaufStarten,
                    .Multiselect = False
                }
                    If openFileDialog.ShowDialog() <> DialogResult.OK Then Return False
                    routine = openFileDialog.FileName
                    ' The remembered start folder always ends with a backslash.
                    PfadPalettenlaufStarten = Path.GetDirectoryName(openFileDialog.FileName) & "\"
                End Using
            End If

            If Not File.Exists(routine) Then
                InfoProgrammNichtGefunden(routine)
                Return False
            End If

            lbl_AusgewaehltesProgramm.Text = routine
            APPSetting.ProgrammQuelle = routine

            ' Variables, areas and the part picture of the routine.
            CfgDateiLesen(Path.ChangeExtension(routine, ".cfg"))

            ' Last values and the pallet layout stored beside the routine: "Part.PRG" gives
            ' "Part.val".
            Dim valFile As String = Path.ChangeExtension(routine, ".val")
            ValDateiLesen(valFile, False)
            LetzteEingabenPalettenlaufEinstellungenLaden(valFile)

            tbx_StartOffsetX.Text = APPSetting.StartOffsetX
            tbx_StartOffsetY.Text = APPSetting.StartOffsetY
            tbx_StartOffsetZ.Text = APPSetting.StartOffsetZ

            Lbl_SpannplatzRichtung.Text = APPSetting.SpannplatzRichtung
            Lbl_ReihenRichtung.Text = APPSetting.ReihenRichtung
            ' Each count box's handler stores both boxes in APPSetting, so the counts of the .val
            ' are kept before the first box is written.
            Dim spannplaetze As Integer = APPSetting.SpannplatzRichtungAnzahlDerVersaetze
            Dim reihen As Integer = APPSetting.ReihenRichtungAnzahlDerVersaetze
            tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = spannplaetze
            tbx_ReihenRichtungAnzahlDerVersaetze.Text = reihen
            tbx_SpannplatzRichtungOffset.Text = APPSetting.SpannplatzRichtungOffset
            tbx_ReihenRichtungOffset.Text = APPSetting.ReihenRichtungOffset

            tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
            ' The part count is the product of the two offset counts, for example 4 places by 3
            ' rows gives 12.
            tbx_AnzahlDerTeile.Text = spannplaetze * reihen

            EintraegeDarstellen()

            MRManuelLoaded = manuell
            butStartPalletRun.Visible = ShowPlayButton()
            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when the row's barcode cell holds the start code, compared as the barcode start does.
    ''' The new-row placeholder and rows without a barcode never match.
    ''' </summary>
    Private Function ContainsTextBoxValue(row As DataGridViewRow, startCode As String) As Boolean
        Try
            If row Is Nothing OrElse row.IsNewRow OrElse String.IsNullOrEmpty(startCode) Then Return False
            Dim barcode As String = CStr(row.Cells("Barcode_Liste").Value)
            Return Not String.IsNullOrEmpty(barcode) AndAlso barcode = startCode
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "Schaltflaechen und Bild"

    ''' <summary>
    ''' Enables or disables the buttons that steer the running routine in the measuring software:
    ''' continue, erase hit, stop and cancel, each with its grey picture while disabled. Continue
    ''' and erase hit follow EnableEraseAndContinueBtn when enabled, so they stay off in DCC mode.
    ''' </summary>
    Public Sub EnableExecuteButtons(enable As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() EnableExecuteButtons(enable))
                Exit Sub
            End If

            If enable Then
                EnableEraseAndContinueBtn()
            Else
                butEraseHit.Enabled = False
                butEraseHit.BackgroundImage = My.Resources.StepBackGrey
                butContinue.Enabled = False
                butContinue.BackgroundImage = My.Resources.PlayGray
            End If

            butStop.Enabled = enable
            butStop.BackgroundImage = If(enable, My.Resources._Stop, My.Resources.StopGrey)
            butCancel.Enabled = enable
            butCancel.BackgroundImage = If(enable, My.Resources.Cancel, My.Resources.CancelGrey)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The buttons that load a routine show the open picture while enabled and its grey form while
    ''' disabled.
    ''' </summary>
    Private Sub ButtonBackGroundImage(bt As Button)
        Try
            bt.BackgroundImage = If(bt.Enabled, My.Resources.MROpen, My.Resources.MROpenDisabled)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fits the part picture into pic_Teil: a picture larger than the box is shrunk keeping its
    ''' proportions, a smaller one is shown centred at its own size.
    ''' </summary>
    Private Sub BildZoomen()
        Try
            If pic_Teil.Image Is Nothing Then Exit Sub
            If pic_Teil.Image.Width > pic_Teil.ClientSize.Width OrElse pic_Teil.Image.Height > pic_Teil.ClientSize.Height Then
                pic_Teil.SizeMode = PictureBoxSizeMode.Zoom
            Else
                pic_Teil.SizeMode = PictureBoxSizeMode.CenterImage
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Barcode"

    ''' <summary>
    ''' Switches the reading of barcodes from the barcode file on or off, from the context menu of
    ''' MenueBarcodeFileReadingActivate or, without arguments, when the settings dialog restores the
    ''' last status. TimerCopyBarcodeFromFile does the switching, or reads the file once when
    ''' reading is started by hand.
    ''' </summary>
    Public Sub MenueBarcodeFileReadingActivateDoubleClick(Optional sender As Object = Nothing, Optional e As EventArgs = Nothing)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() TimerCopyBarcodeFromFile.Start())
            Else
                TimerCopyBarcodeFromFile.Start()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "PCDMIS Fenster"

    Private Enum PcdmisFensterStatus
        Normal
        Minimiert
        Maximiert
    End Enum

    ''' <summary>
    ''' State of the measuring software's main window. Without that window, or where the Windows
    ''' API is not available, it counts as Normal.
    ''' </summary>
    Private Function PCDMIS_WindowState() As PcdmisFensterStatus
        Try
            Dim hWnd As Integer = WindowPcd()
            If hWnd <> 0 Then
                If IsIconic(hWnd) Then Return PcdmisFensterStatus.Minimiert
                If IsZoomed(hWnd) Then Return PcdmisFensterStatus.Maximiert
            End If
        Catch ex As Exception
            ' No Windows API: the window state is unknown and taken as Normal.
        End Try
        Return PcdmisFensterStatus.Normal
    End Function

    ''' <summary>
    ''' Collects the controls of the execute dialog hWnd that the main window mirrors: its four
    ''' buttons by the IDs the dialog event reported (myBtnCancel, myBtnContinue, myBtnStop,
    ''' myBtnEraseHit), the progress bar by its window class and the remaining-time text by its ID
    ''' 64408. A control that is not found has handle 0.
    ''' </summary>
    Private Function GetAllWindowIdentifications(hWnd As Integer) As PcdExecuteDialogAPI
        Try
            Return New PcdExecuteDialogAPI With {
                .Cancel = ExecWinItem(GetDlgItem(hWnd, myBtnCancel)),
                .[Continue] = ExecWinItem(GetDlgItem(hWnd, myBtnContinue)),
                .[Stop] = ExecWinItem(GetDlgItem(hWnd, myBtnStop)),
                .[Erase] = ExecWinItem(GetDlgItem(hWnd, myBtnEraseHit)),
                .ProgBar = ExecWinItem(FindWindowEx(hWnd, 0, "msctls_progress32", Nothing)),
                .TimeRemaining = ExecWinItem(GetDlgItem(hWnd, 64408))
            }
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    Private Function ExecWinItem(hCtrl As Integer) As PcdExecWinAPI
        Dim item As New PcdExecWinAPI With {.IhWnd = hCtrl, .Title = "", .ClassName = ""}
        If hCtrl = 0 Then Return item
        item.Title = WindowCaption(hCtrl)
        Dim className As New System.Text.StringBuilder(256)
        If GetClassName(hCtrl, className, className.Capacity) > 0 Then item.ClassName = className.ToString()
        item.IsEnabled = IsWindowEnabled(New IntPtr(hCtrl))
        Return item
    End Function

    Private Function WindowCaption(hCtrl As Integer) As String
        Dim buffer As String = Space(CInt(GetWindowTextLength(hCtrl) + 1))
        If buffer.Length > 1 Then
            GetWindowText(hCtrl, buffer, Len(buffer))
            Return buffer.Replace(vbNullChar, "").Trim()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Presses the button of the measuring software's message box hWnd whose caption carries the
    ''' given digits as its access key, as in "&amp;1 OK" for "1", by sending it BM_CLICK.
    ''' </summary>
    Private Sub ClickWindowsFormsButton(hWnd As Integer, digits As String)
        Try
            If hWnd = 0 OrElse String.IsNullOrEmpty(digits) Then Exit Sub
            Dim child As Integer = FindWindowEx(hWnd, 0, Nothing, Nothing)
            While child <> 0
                Dim className As New System.Text.StringBuilder(256)
                GetClassName(child, className, className.Capacity)
                If className.ToString().ToUpperInvariant().Contains("BUTTON") AndAlso
                   Regex.Replace(WindowCaption(child), "[^\d]", "") = digits Then
                    SendMessage(child, BM_CLICK, 0, 0)
                    Exit Sub
                End If
                child = FindWindowEx(hWnd, child, Nothing, Nothing)
            End While
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
