' Keeps the main form's order grids numbered and flags list edits, and finishes a measurement once
' the part program has ended. When a single or multiple run ends, a timer tick writes an optional
' short-report block, saves a program copy, closes the routine and counts out-of-tolerance
' dimensions. It then colours the result row or moves to the next program, and clears local
' program copies through DeletePartProgramAndFiles. That method reads the shared fields
' ProgrammVerzeichnis and AktuellerLauf, so the tick handlers call it before resetting or
' advancing them.
#Region "Imports"

Imports System.Threading
Imports Engine

#End Region ' Imports

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

    '*****************************************************************************************************************************************
    '*                           Maschine (PCDLRN) zu Operator Interface (oi)                                                                *
    '*****************************************************************************************************************************************
    '2 --> prog. terminated not successully (did not reached end, endpoint etc.)

#Region "Event Handlers"

#Region "Panel"

    ''' <summary>
    ''' Public handler that closes the temporary context form as the mouse enters a control, so only
    ''' one picture preview is open at a time.
    ''' </summary>
    Public Sub Control_MouseEnter(ByVal sender As Object,
            ByVal e As System.EventArgs)
        ' Close Bildansichtformular wenn man in Bildaswahl wechselt
        CloseTempFormForPB(My.Forms.FrmContext, Pic_Gruppe)
    End Sub

    ''' <summary>
    ''' Disposes and hides the given form, then reattaches Pb_MouseMove so the picture box can open
    ''' a preview again. Any exception is swallowed without logging.
    ''' </summary>
    Private Sub CloseTempFormForPB(frm As Form, pb As PictureBox)
        Try

            If frm Is Nothing Then Exit Sub
            frm.Dispose()
            frm.Visible = False
            frm.Close()
            ' This only clears the local ByVal parameter; the caller's reference is left
            ' unchanged.
            frm = Nothing

            ' This sits after the Nothing check, so the handler is reattached only when a form was
            ' passed in.
            AddHandler pb.MouseMove, AddressOf Pb_MouseMove 'mouse bewegen oeffnde menu
        Catch ex As Exception

        End Try
    End Sub

#End Region ' Panel

#Region "DGV Listen"

    ''' <summary>
    ''' Joins the Pfad_Liste and Liste_Liste cells of the given row with no separator, so the path
    ''' cell must already end in one. For example "Lists\" &amp; "A.lst" gives "Lists\A.lst". A bad
    ''' row index is logged and gives "".
    ''' </summary>
    Private Function ListenPfad(Zeilen As Integer) As String
        Try
            With dgvMessauftragListen.Rows.Item(Zeilen)
                Return .Cells("Pfad_Liste").Value & .Cells("Liste_Liste").Value
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Same joining as ListenPfad, but it reads the pallet-run grid and its Programm_Liste column.
    ''' </summary>
    Private Function ProgrammPfad(Zeilen As Integer) As String
        Try
            With dgvMessauftragListenPalettenlauf.Rows.Item(Zeilen)
                Return .Cells("Pfad_Liste").Value & .Cells("Programm_Liste").Value
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return ""
    End Function
    Private Sub Grt_MessauftragListen_MouseMove(sender As Object,
                                            e As System.Windows.Forms.MouseEventArgs) Handles _
            dgvMessauftragListen.MouseMove

        Try
            ' Stores the cursor position in grid client coordinates in form fields for use by
            ' other handlers.
            curMausPosY = e.Y
            curMausPosX = e.X
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    'die Anzahl der Zeilen darf max 'NewDGVRowAdd' sein.
    'Eine neue Zeile wird immer am Ende des DGV angefügt
    'Durch 'Doppelklick' auf dem Selector kann eine neue Liste eingefügt werden

    Private Sub Grt_MessauftragListen_RowHeaderMouseDoubleClick(sender As Object,
                                                            e As DataGridViewCellMouseEventArgs) Handles _
            dgvMessauftragListen.RowHeaderMouseDoubleClick

        Try
            ' Inserting a row by double-click is allowed only while Freigabe is set.
            If Not Freigabe Then Exit Sub

            Dim grt As DataGridView = CType(sender, DataGridView)

            ' A double-click on the last row's header is ignored, so insertion happens only above
            ' an existing row.
            If grt.RowCount - 1 = e.RowIndex Then Exit Sub

            InsertDgvRow(grt, e.RowIndex)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub Grt_MessauftragListen_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvMessauftragListen.RowsAdded
        Try
            Dim grt As DataGridView = CType(sender, DataGridView)

            ' Rows added while the form closes or a list loads are neither counted as edits nor
            ' numbered here.
            If APP_WirdGeschlossen Or ListeWirdGeladen Then Exit Sub

            ' An empty settings password counts as unlocked, so edits are flagged just as when
            ' Freigabe is set.
            If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                If APPSetting.APP_Open Then GeladeneListeListeGeaendert = True
            End If

            ' The grid's placeholder new row gets no number.
            If e.RowIndex <> grt.NewRowIndex Then
                ' Row index 4 gives "5", which is written both to the header cell and to the first
                ' column.
                Dim sRow As String = String.Format("{0}", (e.RowIndex + 1))
                grt.Rows(e.RowIndex).HeaderCell.Value = sRow
                grt.Item(0, e.RowIndex).Value = sRow
                ' The header width is the text width plus 30 px of padding, so it grows once
                ' labels reach two digits, such as "10".
                grt.RowHeadersWidth = TextRenderer.MeasureText(sRow, grt.Font).Width + 30
            End If


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_MessauftragListen_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragListen.RowsRemoved
        Try
            Dim grt As DataGridView = CType(sender, DataGridView)

            ' Removing rows shifts every later index, so all rows are renumbered, but only outside
            ' closing or loading and when editing is unlocked.
            If Not APP_WirdGeschlossen And Not ListeWirdGeladen Then
                If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                    GeladeneListeListeGeaendert = True
                    ShowDgvRowNumber(grt, -1)
                End If
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region ' DGV Listen

#Region "DGV Messauftrag"

    Private Sub Grt_Messauftrag_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvMessauftragMehrfachlauf.RowsAdded
        Try
            Dim grt As DataGridView = CType(sender, DataGridView)

            'Wenn ein Programm gestartet wurde.
            If APPSetting.APP_Open Then
                ' Numbers the multiple-run grid only once the application is open; unlike the list
                ' grid, no change flag is set here.
                If e.RowIndex <> grt.NewRowIndex Then
                    Dim sRow As String = String.Format("{0}", (e.RowIndex + 1))
                    grt.Rows(e.RowIndex).HeaderCell.Value = sRow
                    grt.Item(0, e.RowIndex).Value = sRow
                    grt.RowHeadersWidth = TextRenderer.MeasureText(sRow, grt.Font).Width + 30
                End If

            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_Messauftrag_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragMehrfachlauf.RowsRemoved
        Try
            Dim grt As DataGridView = CType(sender, DataGridView)
            If APPSetting.APP_Open Then
                ShowDgvRowNumber(grt, -1)
            End If
            ' The start button's visibility is re-evaluated on every removal, even before the
            ' application is open.
            butStartPalletRun.Visible = ShowPlayButton()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region ' DGV Messauftrag

#Region "Timer Messauftrag"

#Region "Einzellauf"


    ''' <summary>
    ''' Closes any open short report, then, with a valid EK licence and read permission, makes sure
    ''' the EK file holds a block for the current part. A new file gets a first "New Part" block
    ''' with all counters at zero. An existing file gets another block only when its evaluation
    ''' count equals CounterOutputs(). The report is shown only for a successful end
    ''' (PartTerminationType 1), and only inside the licence and permission checks.
    ''' </summary>
    Private Sub AnzeigeVorbereiten()

        Try
            FrmAnzeigeKurzReport.Close()
            If License.EKLizenzGueltig Then
                Dim path = GetErKoFile()
                Dim UserRights As New Engine.UserAccessRights(path)
                If UserRights.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, path, "FileRead", Nothing) Then
                    Dim exist As Boolean = IO.File.Exists(path)
                    'neu Datei hinzfügen
                    Select Case exist
                        Case False
                            ' FreeFile returns an unused file number; the Finally block closes it
                            ' even if a write fails.
                            Dim createFile As Integer = FreeFile()
                            FileOpen(createFile, path, OpenMode.Output)
                            Try
                            PrintLine(createFile, "New Part")
                            PrintLine(createFile, "Name=" & PCD.Part.PartName & " (" & Lng.Einstellungen(44) & ")")
                            PrintLine(createFile, "OOT=0")
                            PrintLine(createFile, "OK=0")
                            PrintLine(createFile, "Critical=0")
                            PrintLine(createFile, "File OK=no file")
                            PrintLine(createFile, "File OOT=no file")
                            Finally
                            FileClose(createFile)
                            End Try
                        Case True
                            ' When the counts differ, the existing file is left untouched.
                            Select Case (AnzahlDerAuswertungenInEKDatei = CounterOutputs())
                                Case True
                                    Dim fInt As Integer = FreeFile()
                                    FileOpen(fInt, path, OpenMode.Append)
                                    Try
                                    PrintLine(fInt, "New Part")
                                    PrintLine(fInt, "Name=" & PCD.Part.PartName & " (" & Lng.Einstellungen(44) & ")")
                                    PrintLine(fInt, "OOT=0")
                                    PrintLine(fInt, "OK=0")
                                    PrintLine(fInt, "Critical=0")
                                    PrintLine(fInt, "File OK=no file")
                                    PrintLine(fInt, "File OOT=no file")
                                    Finally
                                    FileClose(fInt)
                                    End Try
                                Case False
                                    'Do nothing
                            End Select
                    End Select
                    If (PartTerminationType = 1) Then
                        FrmAnzeigeKurzReport.Show()
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region ' Einzellauf

#Region "Einfachlauf"
    Private Sub TimerProzesseGeschlossenEinfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProzesseGeschlossenEinfachlauf.Tick
        Try
            ' Disable the timer immediately
            Invoke(Sub()
                       ' The timer is switched off first, so one program end is handled only once.
                       TimerProzesseGeschlossenEinfachlauf.Enabled = False
                   End Sub)
            Dim curPartName = PCD.Part?.FullName

            ' Display the short report message box if it is enabled in the settings
            If APPSetting.KurzberichtAnzeigen And (PartTerminationType = 1) Then
                AnzeigeVorbereiten()
            End If

            If APPSetting.ProgrammkopieAnlegen Then
                ProgrammkopieSpeichern()
            End If

            ' Check if the part program is set to be closed at the end
            Select Case APPSetting.ProgrammAmEndeSchliessen
                ' The routine stays open here; only the out-of-tolerance count is read.
                Case False
                    If PCD.Part IsNot Nothing AndAlso PCD.Part.OldBasic IsNot Nothing Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                    End If

                ' The routine is closed, then the code blocks for Zeit_ProgrammEnde and runs the
                ' "after closing" add-ons. The wait and the add-ons run even when no part is
                ' loaded.
                Case True
                    If PCD.Part IsNot Nothing Then
                        If Not IsNothing(PCD.Part.OldBasic) Then
                            AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                        End If
                        CloseRoutine()
                    End If

                    Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                    PP_Geöffnet = False

                    ' Add-ons are run on the UI thread, by Invoke when called from another thread.
                    If Me.InvokeRequired Then
                        Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program"))
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                    End If
            End Select
            Dim drS As DataGridView = dgvMessauftragEinzell
            ' With no start row recorded and a local program copy in use, the result row is found
            ' by matching Pfad_Einzell against RoutineSourcePath. Trailing separators are trimmed,
            ' case is ignored and a null cell counts as "", so "Progs\" matches "progs". The first
            ' match wins.
            If StartRowSingleType <= -1 AndAlso APPSetting.MessungMitLokalerProgrammKopie Then
                Dim AllRowsWithSourceRoutine As List(Of DataGridViewRow) = drS.Rows.Cast(Of DataGridViewRow)().Where(Function(r) If(r.Cells("Pfad_Einzell").Value, "").ToString().TrimEnd(IO.Path.DirectorySeparatorChar).Equals(RoutineSourcePath, StringComparison.InvariantCultureIgnoreCase)).ToList()
                For Each row As DataGridViewRow In AllRowsWithSourceRoutine
                    Dim da As String = row.Cells("Pfad_Einzell").Value.ToString().TrimEnd(IO.Path.DirectorySeparatorChar)
                    If RoutineSourcePath.Equals(da, StringComparison.InvariantCultureIgnoreCase) Then
                        StartRowSingleType = row.Index
                        Exit For
                    End If

                Next
            End If
            If StartRowSingleType > -1 Then

                ' DefaultCellStyle is the row's own style object, so changing it recolours the row
                ' directly.
                Dim dC As DataGridViewCellStyle = drS.Rows(StartRowSingleType).DefaultCellStyle
                ' With no warning limit set, the result is OK or not OK from the out-of-tolerance
                ' count. Otherwise APPSetting.Result decides: 1 OK, 2 critical, 3 not OK, and any
                ' other value leaves the colours unchanged. The text colour follows the background
                ' unless it marks a locked row.
                If String.IsNullOrEmpty(APPSetting.WarnGrenze) Then
                    Select Case AnzahlDerOOTMerkmale > 0
                        Case True
                            dC.BackColor = APPSetting.FarbeGemessen_NIOEinzell
                            If (Not dC.ForeColor = APPSetting.FarbeGesperrt) Then dC.ForeColor = AdjustColor(APPSetting.FarbeGemessen_NIOEinzell, Nothing, Nothing)
                        Case False
                            dC.BackColor = APPSetting.FarbeGemessen_IOEinzell
                            If (Not dC.ForeColor = APPSetting.FarbeGesperrt) Then dC.ForeColor = AdjustColor(APPSetting.FarbeGemessen_IOEinzell, Nothing, Nothing)
                    End Select
                Else
                    Select Case APPSetting.Result
                        Case 1
                            dC.BackColor = APPSetting.FarbeGemessen_IOEinzell
                            If (Not dC.ForeColor = APPSetting.FarbeGesperrt) Then dC.ForeColor = AdjustColor(APPSetting.FarbeGemessen_IOEinzell, Nothing, Nothing)

                        Case 2
                            dC.BackColor = APPSetting.FarbeGemessen_CritEinzel
                            If (Not dC.ForeColor = APPSetting.FarbeGesperrt) Then dC.ForeColor = AdjustColor(APPSetting.FarbeGemessen_CritEinzel, Nothing, Nothing)

                        Case 3
                            dC.BackColor = APPSetting.FarbeGemessen_NIOEinzell
                            If (Not dC.ForeColor = APPSetting.FarbeGesperrt) Then dC.ForeColor = AdjustColor(APPSetting.FarbeGemessen_NIOEinzell, Nothing, Nothing)
                    End Select

                End If
            End If
            ' This must run before ProgrammVerzeichnis is cleared, because
            ' DeletePartProgramAndFiles falls back to that path when no routine is passed.
            DeletePartProgramAndFiles()

            ' Clear the program directory
            ProgrammVerzeichnis = ""

            ' Update the title bar
            SchowTitle()

            ' Step 5: Display the main form
            Me.Show()
            Me.WindowState = APPSetting.curAPP_WindowState

            ' Step 6: Display the status of the message
            Select Case PartTerminationType
                Case 1
                    StatusText.Text = MessauftragErgfolgreich
                    StatusText.BackColor = Color.LightGreen
                    tooStatus.BackColor = Color.LightGreen
                Case 2
                    StatusText.Text = MessauftragWurdeUnterbrochen
                    StatusText.BackColor = Color.LightCoral
                    tooStatus.BackColor = Color.LightCoral
            End Select

            Refresh()

            If GestartetMitCommandZeile Then GestartetMitCommandZeile = False
            ' Step 8: Enable controls after the measurement
            BereicheNachMessungFreigeben()
            ' last step
            If APPSetting.AufBarCodeFokusSetzen Then
                ' Focus goes either to barcode input or back to the single-run grid, depending on
                ' the setting.
                BCAktivieren()
            Else
                dgvMessauftragEinzell.Focus()
            End If


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)


        Finally
            ' Reset in Finally so the next run searches for its row again, even after an
            ' exception.
            StartRowSingleType = -1
        End Try
    End Sub
#End Region ' Einfachlauf

#Region "Mehrfachlauf"
    ''' <summary>
    ''' Returns False if a later row in the multiple-run grid has the same path plus program as the
    ''' current run, otherwise True. With rows A, B, A: run 0 gives False because row 2 repeats it,
    ''' and run 2 gives True because the loop is empty. An error is logged and also gives True.
    ''' </summary>
    Private Function LetzterAufrufInDerListe() As Boolean
        Try


            With dgvMessauftragMehrfachlauf
                For i As Integer = (AktuellerLauf + 1) To (.RowCount - 1)
                    If (.Rows.Item(AktuellerLauf).Cells("Pfad_Mehrfach").Value & .Rows.Item(AktuellerLauf).Cells("Programm_Mehrfach").Value _
                        = .Rows.Item(i).Cells("Pfad_Mehrfach").Value & .Rows.Item(i).Cells("Programm_Mehrfach").Value) Then
                        Return False
                    Else
                        Continue For
                    End If
                Next
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    Private Sub TimerProzesseGeschlossenMehrfachlauf_Tick(sender As Object, e As EventArgs) Handles TimerProzesseGeschlossenMehrfachlauf.Tick
        Try
            ' The timer is switched off first, so each program end advances the run only once.
            TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, False)
            If APPSetting.KurzberichtAnzeigen And (PartTerminationType = 1) Then
                AnzeigeVorbereiten()
            End If

            ' When WirdGemessen is False, no cleanup happens this tick; it is only set to True and
            ' the run counter still advances.
            If (APPSetting.WirdGemessen = True) Then
                If APPSetting.ProgrammkopieAnlegen Then
                    ProgrammkopieSpeichern()
                End If
                If PCD.Part IsNot Nothing Then
                    If Not IsNothing(PCD.Part.OldBasic) Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol()
                    End If
                    CloseRoutine()

                    If Me.InvokeRequired Then
                        Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program"))
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                    End If


                End If
                Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                ' This is called before AktuellerLauf is incremented, so the repeat check and the
                ' per-run .val name refer to the run that just ended.
                DeletePartProgramAndFiles()
                If APPSetting.Lauftyp = "Mehrfachlauf" Then
                    ' neuer Pfad + Name der Value Datei wählen
                    Try
                        ' Drops the last four characters and appends the run index: "Part.PRG" in
                        ' run 2 becomes "Part_2.val". A path shorter than four characters makes
                        ' Left throw, and the empty Catch skips the delete.
                        ProgrammVerzeichnis = Strings.Left(ProgrammVerzeichnis, ProgrammVerzeichnis.Length - 4) & "_" & AktuellerLauf & ".val"
                        If IO.File.Exists(ProgrammVerzeichnis) Then
                            Kill(ProgrammVerzeichnis)
                        End If
                    Catch ex As Exception

                    End Try

                End If
                ProgrammVerzeichnis = ""
                SchowTitle()
            Else
                APPSetting.WirdGemessen = True
            End If

            'Zähler für aktuelle Messung
            AktuellerLauf += 1
            ' The next program is started by TimerMessAblaufStart; once the counter reaches
            ' AnzahlProgramme the whole order is treated as finished.
            If AktuellerLauf < AnzahlProgramme Then
                LaufStatusFarbeEinschalten()
                If Me.InvokeRequired Then
                    Invoke(Sub() TimerMessAblaufStart.Start)
                Else
                    'nächstes Programm starten
                    TimerMessAblaufStart.Start()
                End If
            Else
                'letzte Programm geladen.
                StatusText.Text = MessauftragErgfolgreich
                StatusText.BackColor = Color.LightGreen
                tooStatus.BackColor = Color.LightGreen
                LaufStatusFarbeEinschalten()
                BereicheNachMessungFreigeben()
                APPSetting.WirdGemessen = False
                MessauftragLaeuft = False

                ' Restores the group picture saved when the multiple run started, then drops the
                ' saved reference.
                Pic_Gruppe.Image = LastPicOnMultipelRunStart
                LastPicOnMultipelRunStart = Nothing
                If APPSetting.AufBarCodeFokusSetzen Then
                    BCAktivieren()
                Else
                    cbx_VariableCurRunImPPAktuallisieren.Focus()
                End If
            End If

            ' Topmost and window state are restored only after the last program of the order.
            If Not MessauftragLaeuft Then
                Me.TopMost = APPSetting.APPImmerVorne
                Me.WindowState = APPSetting.curAPP_WindowState
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region ' Mehrfachlauf

#End Region ' Timer Messauftrag

#Region "Buttons"

    ''' <summary>
    ''' Picks which file endings to delete for the current run type and hands them to DeleteMrData.
    ''' A passed routine path is used instead of ProgrammVerzeichnis in single and multiple runs,
    ''' but pallet runs ignore it. Nothing happens while MultiPallet.Use is set or for any other
    ''' Lauftyp.
    ''' </summary>
    Public Sub DeletePartProgramAndFiles(Optional ByVal routine As String = Nothing)
        Try

            If MultiPallet.Use Then Exit Sub
            Dim ValueList As New List(Of String)
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    If APPSetting.MessungMitLokalerProgrammKopie Then
                        ' Single runs delete only when a local copy was used, and this list
                        ' includes the shared .val file.
                        ValueList = New List(Of String) From {".CAD", ".PRG", ".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".val", ".MiniRoutines.xml", ".QdasData.xml"}
                        If Not IsNothing(routine) Then
                            DeleteMrData(routine, ValueList, Nothing)
                        Else
                            DeleteMrData(ProgrammVerzeichnis, ValueList, Nothing)
                        End If
                    End If
                Case "Mehrfachlauf"
                    If APPSetting.MessungMitLokalerProgrammKopie Then
                        ' While the same program still appears later in the list, .PRG, .CAD and
                        ' .QdasData.xml are kept so the next run can reuse them.
                        Select Case LetzterAufrufInDerListe()
                            Case True
                                ValueList = New List(Of String) From {".PRG", ".CAD", ".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".MiniRoutines.xml", ".QdasData.xml"}
                            Case False
                                ValueList = New List(Of String) From {".PRG^", ".PRG~", ".cfg", ".ce_cfg", ".MiniRoutines.xml"}
                        End Select
                    End If
                    ' Without a local copy ValueList is still the empty list here, so only the
                    ' per-run value file is deleted, for example "_2.val" for run 2.
                    ValueList.Add("_" & AktuellerLauf & ".val")
                    If Not IsNothing(routine) Then
                        DeleteMrData(routine, ValueList, Nothing)
                    Else
                        DeleteMrData(ProgrammVerzeichnis, ValueList, Nothing)
                    End If
                Case "Palettenlauf"
                    ' Pallet runs pass the original program location, ProgrammUhrsprung, as the
                    ' third argument to DeleteMrData.
                    Dim KopiertesProgrammVerzeichnis As String = ProgrammUhrsprung
                    ' This overwrites the shared field Auswahl as a side effect.
                    Auswahl = APPSetting.ProgrammQuelle

                    Dim Dateipfad As New List(Of String)
                    ' The interpolation yields the literal "_copy.CAD"; every entry here has the
                    ' "_copy" suffix.
                    Dateipfad.Add($"{"_copy"}.CAD")
                    Dateipfad.Add($"{"_copy"}.PRG")
                    Dateipfad.Add($"{"_copy"}.PRG^")
                    Dateipfad.Add($"{"_copy"}.PRG~")
                    Dateipfad.Add($"{"_copy"}.cfg")
                    Dateipfad.Add($"{"_copy"}.ce_cfg")
                    Dateipfad.Add($"{"_copy"}.val")
                    Dateipfad.Add($"{"_copy"}.P2X")
                    Dateipfad.Add($"{"_copy"}.MiniRoutines.xml")
                    Dateipfad.Add($"{"_copy"}.QdasData.xml")
                    ValueList = Dateipfad
                    If (APPSetting.MessungMitLokalerProgrammKopie) Then
                        ' With a local copy, the target becomes the default folder plus the source
                        ' name with ".PRG": a source "Part.PRG" gives
                        ' ProgrammDefaultPath\Part.PRG. The plain endings are deleted as well.
                        Auswahl = IO.Path.Combine(APPSetting.ProgrammDefaultPath, IO.Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)) & ".PRG"
                        ValueList.AddRange(New String() {".PRG", ".PRG^", ".PRG~", ".CAD", ".cfg", ".ce_cfg", ".val", ".default", ".P2X", ".MiniRoutines.xml", ".QdasData.xml"})
                    End If
                    DeleteMrData(Auswahl, ValueList, KopiertesProgrammVerzeichnis)

            End Select
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region ' Buttons

#End Region ' Event Handlers

End Class ' FrmHaupt
