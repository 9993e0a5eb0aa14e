Imports System.ComponentModel
Imports System.IO

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Massauftrag"

    ''' <summary>
    ''' Handles the picture context menu by comparing the clicked item's text with Lng.Context(1),
    ''' (2) and (3): load, remove or view. A load or remove rewrites the multi-run job file. For
    ''' example, two rows with the second greyed out give "1;prog;path;1;comment", then
    ''' "2;prog;path;0;comment", then "pic;" plus BildGruppe.
    ''' </summary>
    Private Sub ImgMenuChoice(sender As System.Object, e As System.EventArgs)

        ' Frame 0 of a new stack trace is this method, so RoutineName is "ImgMenuChoice". It is
        ' passed to WriteFileContent.
        Dim RoutineName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try

            Dim WasIsChanged As Boolean = False
            Dim curDgv As DataGridView = dgvMessauftragMehrfachlauf
            Dim fpMessauftrag = APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag

            ' Close Bildansichtformular wenn man in Bildaswahl wechselt
            CloseTempFormForPB(My.Forms.FrmContext, Pic_Gruppe)

            ' A sender that is not a ToolStripMenuItem throws here, and the Catch below logs the
            ' exception.
            Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            ' Matching uses the displayed text, so the three language strings must differ from
            ' each other or the first match wins.
            If mnu.Text.Equals(Lng.Context(1)) Then

                ' Bildanzeig per Menu
                Dim Res As DlgResult = LoadImageByOFD()
                If Res.Result = DialogResult.OK Then
                    ' Bildpfadname übergeben und Bild anzeigen
                    BildGruppe = Res.File
                    ' Only the thumbnail is shown. BildGruppe keeps the full file path, and that
                    ' path is what the job file stores.
                    Pic_Gruppe.Image = PicResizeByWidth(Res.File, 200)
                    ' The directory gets a trailing backslash, so code that joins it with a file
                    ' name needs no separator of its own.
                    PfadBildEinzelllauf = System.IO.Path.GetDirectoryName(Res.File) & "\"

                    WasIsChanged = True
                End If

            ElseIf mnu.Text.Equals(Lng.Context(2)) Then

                ' Bild entfernen
                If WantToRemoveImage(fpMessauftrag) Then
                    ' Reached only when WantToRemoveImage returns True. Clearing BildGruppe makes
                    ' the saved line read "pic;" with nothing after it.
                    BildGruppe = ""
                    Pic_Gruppe.Image = Nothing

                    WasIsChanged = True
                End If

            ElseIf mnu.Text.Equals(Lng.Context(3)) Then

                ' Bildanschauen

                Me.Hide()
                ' The main form hides while the picture view is open. Exit Sub skips the save
                ' because nothing changed.
                My.Forms.FrmAnzeigeBildGruppe.Show()
                Exit Sub

            End If

            If fpMessauftrag Is Nothing Then Exit Sub

            ' Needs more than one row in the grid. Rows where IsNewRow is True are skipped below,
            ' so only real job rows reach the file.
            If curDgv.RowCount > 1 AndAlso WasIsChanged Then

                Dim s As New List(Of String)
                Dim Laufnummer As Int32

                ' Daten auslesen
                For Each row As DataGridViewRow In curDgv.Rows
                    If Not row.IsNewRow Then
                        ' Status 0 marks a row painted in FarbeNichtMessen (not to be measured);
                        ' every other row gets 1.
                        Dim CurRowStatus = IIf(row.DefaultCellStyle.ForeColor.Equals(APPSetting.FarbeNichtMessen), 0, 1)
                        ' Laufnummer starts at 0 and counts only real rows. The file is therefore
                        ' numbered 1, 2, 3… without gaps, whatever the header cells show.
                        Laufnummer += 1
                        s.Add(String.Join(";", Laufnummer, row.Cells("Programm_Mehrfach").FormattedValue, row.Cells("Pfad_Mehrfach").FormattedValue, CurRowStatus, row.Cells("Kommentar_Mehrfach").FormattedValue))
                    End If
                Next

                ' The picture line is always written last, even when no picture is set.
                s.Add("pic;" & BildGruppe)

                ' XML Datei schreiben
                If s.Count > 0 Then WriteFileContent(RoutineName, fpMessauftrag, s, Nothing)

            End If

        Catch ex As Exception
            ' Only the stack trace is logged; the menu action is dropped.
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub
    Public Sub Control_MouseEnter(sender As Object,
                      e As EventArgs)

        CloseTempFormForPB(FrmContext, Pic_Gruppe)
    End Sub
    ''' <summary>
    ''' If frm is the My.Forms default instance held in m_FrmContext, it is closed through
    ''' CloseForm. Any other form is only hidden, and only when its window handle exists.
    ''' </summary>
    Private Sub CloseTempFormForPB(frm As Form, pb As PictureBox)

        Try

            If frm Is My.Forms.m_FrmContext Then
                CloseForm(My.Forms.FrmContext)
            ElseIf frm IsNot Nothing AndAlso frm.IsHandleCreated Then
                frm.Hide()
            End If

            If pb IsNot Nothing Then
                ' Removing the handler before adding it keeps exactly one Pb_MouseMove
                ' subscription, however often this method runs. Removing a handler that is not
                ' attached does nothing.
                RemoveHandler pb.MouseMove, AddressOf Pb_MouseMove
                AddHandler pb.MouseMove, AddressOf Pb_MouseMove
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Joins the Pfad_Liste and Liste_Liste cells of a list-grid row without adding a separator.
    ''' For example, "D:\Jobs\" and "L1" give "D:\Jobs\L1", so the path cell must carry its own
    ''' trailing separator.
    ''' </summary>
    Private Function ListenPfad(Zeilen As Int32) As String

        Try

            Dim rw As DataGridViewRow = dgvMessauftragListen.Rows(Zeilen)
            Return rw.Cells("Pfad_Liste").Value & rw.Cells("Liste_Liste").Value

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        ' Returned after a logged failure, such as a row index outside the grid, so callers
        ' receive an empty path instead of an exception.
        Return ""

    End Function
    ''' <summary>
    ''' Works the same way on the pallet grid, joining Pfad_Liste with Programm_Liste. A Nothing
    ''' cell joins as an empty string.
    ''' </summary>
    Private Function ProgrammPfad(Zeilen As Int32) As String

        Try

            Dim rw As DataGridViewRow = dgvMessauftragListenPalettenlauf.Rows(Zeilen)
            Return rw.Cells("Pfad_Liste").Value & rw.Cells("Programm_Liste").Value

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        Return ""

    End Function


#End Region

#Region "Messliste"

    ''' <summary>
    ''' Stores the pointer position relative to the list grid in the shared fields curMausPosX and
    ''' curMausPosY for code that runs later.
    ''' </summary>
    Private Sub Grt_MessauftragListen_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles dgvMessauftragListen.MouseMove
        Try
            curMausPosY = e.Y
            curMausPosX = e.X
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Double-clicking a row header inserts a row at that index, but only with Freigabe set and not
    ''' on the last row (index RowCount − 1).
    ''' </summary>
    Private Sub Grt_MessauftragListen_RowHeaderMouseDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvMessauftragListen.RowHeaderMouseDoubleClick
        Try
            If Freigabe Then
                Dim curDgv As DataGridView = sender
                If (curDgv.RowCount - 1) <> e.RowIndex Then
                    InsertDgvRow(curDgv, e.RowIndex)
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub Grt_MessauftragListen_RowsAdded(sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvMessauftragListen.RowsAdded
        Try
            Dim curDgv As DataGridView = sender
            ' No change flag and no numbering while the application is closing or a list is
            ' loading, so bulk loads do not mark the list as edited.
            If Not APP_WirdGeschlossen And Not ListeWirdGeladen Then
                ' The list counts as edited only if the user is unlocked or no settings password
                ' exists, and the application is fully open.
                If (Freigabe Or APPSetting.EinstellungenPasswort = "") AndAlso APPSetting.APP_Open Then
                    GeladeneListeListeGeaendert = True
                End If
                ' The new-entry row gets no number.
                If e.RowIndex <> curDgv.NewRowIndex Then
                    ' e.RowIndex is zero-based and the label is one-based: index 9 becomes "10".
                    ' Only the first row of the event is numbered, even when e.RowCount is greater
                    ' than 1.
                    Dim curIdx As String = String.Format("{0}", e.RowIndex + 1)
                    curDgv.Rows(e.RowIndex).HeaderCell.Value = curIdx
                    curDgv(0, e.RowIndex).Value = curIdx
                    ' Header width equals the pixel width of the number text plus 30, so it widens
                    ' as the number gains digits (for example from "9" to "10").
                    curDgv.RowHeadersWidth = TextRenderer.MeasureText(curIdx, curDgv.Font).Width + 30
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub Grt_MessauftragListen_RowsRemoved(sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragListen.RowsRemoved
        Try
            Dim curDgv As DataGridView = sender
            ' Uses the same guards as RowsAdded. ShowDgvRowNumber is called with −1 to renumber
            ' the remaining rows after a deletion.
            If Not APP_WirdGeschlossen And Not ListeWirdGeladen AndAlso (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                GeladeneListeListeGeaendert = True
                ShowDgvRowNumber(curDgv, -1)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Messmappe = mehrfachlauf"

    ''' <summary>
    ''' Numbers rows as in the list grid, but the only guard is APP_Open, and this grid gets no
    ''' change flag.
    ''' </summary>
    Private Sub Grt_Messauftrag_RowsAdded(sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvMessauftragMehrfachlauf.RowsAdded
        Try
            Dim curDgv As DataGridView = sender

            If APPSetting.APP_Open Then
                If e.RowIndex <> curDgv.NewRowIndex Then
                    Dim curIdx As String = String.Format("{0}", e.RowIndex + 1)
                    curDgv.Rows(e.RowIndex).HeaderCell.Value = curIdx
                    curDgv(0, e.RowIndex).Value = curIdx
                    curDgv.RowHeadersWidth = TextRenderer.MeasureText(curIdx, curDgv.Font).Width + 30
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub Grt_Messauftrag_RowsRemoved(sender As System.Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragMehrfachlauf.RowsRemoved
        Try
            Dim curDgv As DataGridView = sender

            If APPSetting.APP_Open Then ShowDgvRowNumber(curDgv, -1)
            ' Runs after every removal, even before the application is open.
            butStartPalletRun.Visible = ShowPlayButton()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

#End Region

#Region "Timer"

    ''' <summary>
    ''' Closes any open short report. Then, with a valid licence and read permission on the
    ''' short-report file, it writes a zero-count "New Part" block with the part name. The block is
    ''' appended when the file's evaluation count equals CounterOutputs(), or starts a new file when
    ''' none exists. The report is shown only when PartTerminationType is 1.
    ''' </summary>
    Private Sub AnzeigeVorbereiten()

        Try

            ' Closing here means the Show at the end opens a new instance that reads the file as
            ' just written.
            My.Forms.FrmAnzeigeKurzReport.Close()

            ' Lizenz gültig
            If License.EKLizenzGueltig Then

                Dim ErKoFile As String = GetErKoFile()

                ' User permission
                If UserPermission(ErKoFile, "FileRead", 5000) Then

                    If File.Exists(ErKoFile) Then

                        ' The placeholder is added only when the two counts match. Otherwise the
                        ' file is left as it is.
                        If AnzahlDerAuswertungenInEKDatei = CounterOutputs() Then

                            ' Classic VB file I/O: FreeFile returns an unused file number, and
                            ' FileClose must run to release the file.
                            Dim iFreeFile As Integer = FreeFile()
                            FileOpen(iFreeFile, ErKoFile, OpenMode.Append)
                            Try
                            PrintLine(iFreeFile, "New Part")
                            PrintLine(iFreeFile, "Name=" & PCD.Part.PartName & " (" & Lng.Einstellungen(44) & ")")
                            PrintLine(iFreeFile, "OOT=0")
                            PrintLine(iFreeFile, "OK=0")
                            PrintLine(iFreeFile, "Critical=0")
                            PrintLine(iFreeFile, "File OK=no file")
                            PrintLine(iFreeFile, "File OOT=no file")
                            Finally
                            FileClose(iFreeFile)
                            End Try

                        End If

                    Else

                        Dim iFreeFile As Integer = FreeFile()
                        ' OpenMode.Output creates the file; the branch above uses Append so
                        ' earlier entries are kept.
                        FileOpen(iFreeFile, ErKoFile, OpenMode.Output)
                        Try
                        PrintLine(iFreeFile, "New Part")
                        PrintLine(iFreeFile, "Name=" & PCD.Part.PartName & " (" & Lng.Einstellungen(44) & ")")
                        PrintLine(iFreeFile, "OOT=0")
                        PrintLine(iFreeFile, "OK=0")
                        PrintLine(iFreeFile, "Critical=0")
                        PrintLine(iFreeFile, "File OK=no file")
                        PrintLine(iFreeFile, "File OOT=no file")
                        Finally
                        FileClose(iFreeFile)
                        End Try
                    End If

                    If PartTerminationType = 1 Then My.Forms.FrmAnzeigeKurzReport.Show()

                End If

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ' Einzellauf Timer
    Private Sub TimerProzesseGeschlossenEinfachlauf_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProzesseGeschlossenEinfachlauf.Tick

        Try

            ' Switches the timer off on the UI thread first, so a later tick cannot repeat this
            ' sequence while it runs.
            Me.Invoke(New MethodInvoker(Sub()
                                            TimerProzesseGeschlossenEinfachlauf.Enabled = False
                                        End Sub))

            Dim curPPName As String = PCD.Part?.FullName

            ' Anzeige des Kurzberichtes
            If APPSetting.KurzberichtAnzeigen And PartTerminationType = 1 Then AnzeigeVorbereiten()

            If APPSetting.ProgrammkopieAnlegen Then ProgrammkopieSpeichern()

            ' When set, this closes the routine, waits, runs the after-close add-ons and clears
            ' PP_Geöffnet. Otherwise the part stays open and only the out-of-tolerance count is
            ' read.
            Select Case APPSetting.ProgrammAmEndeSchliessen

                Case True

                    If PCD.Part IsNot Nothing Then
                        ' The out-of-tolerance count is read before CloseRoutine, while the part
                        ' is still open, because the colouring below uses it.
                        If Not IsNothing(PCD.Part.OldBasic) Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                        CloseRoutine(APPSetting.MessungMitLokalerProgrammKopie)
                    End If

                    ' Thread.Sleep takes milliseconds and blocks the UI thread for the whole wait.
                    Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)

                    PP_Geöffnet = False

                    ' Either branch runs the add-ons on the UI thread.
                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                        APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                                  End Sub)
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                          APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                    End If

                Case Else

                    If PCD.Part IsNot Nothing AndAlso PCD.Part.OldBasic IsNot Nothing Then
                        AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    End If

            End Select

            ' Farbe zur neuen Messung entsprechend anpassen
            With dgvMessauftragEinzell
                ' With no row known and a local program copy in use, this finds the first
                ' measurable row whose path, with the trailing separator removed, equals
                ' RoutineSourcePath ignoring case. For example, "D:\P\" matches "D:\P".
                If StartRowSingleType <= -1 Then

                    If APPSetting.MessungMitLokalerProgrammKopie Then

                        ' ToList takes a snapshot of the rows. Rows painted FarbeNichtMessen are
                        ' left out of the search.
                        For Each dr As DataGridViewRow In .Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow AndAlso r.DefaultCellStyle.ForeColor <> APPSetting.FarbeNichtMessen).ToList()
                            Dim tmpfilePathFolder = dr.Cells("Pfad_Einzell").Value.ToString().TrimEnd(System.IO.Path.DirectorySeparatorChar)
                            If (RoutineSourcePath.Equals(tmpfilePathFolder, StringComparison.InvariantCultureIgnoreCase)) Then
                                StartRowSingleType = dr.Index
                                Exit For
                            End If
                        Next
                    End If
                End If
                If StartRowSingleType > -1 Then
                    Dim curStyle = .Rows.Item(StartRowSingleType).DefaultCellStyle

                    ' With no warning limit, the result is two-way: 3 out-of-tolerance features
                    ' gives the NIO colour, and 0 gives IO. With a limit, APPSetting.Result also
                    ' allows the critical colour.
                    If String.IsNullOrEmpty(APPSetting.WarnGrenze) Then
                        Select Case AnzahlDerOOTMerkmale > 0
                            Case True
                                ' Wenn in ppName ein Leerstring ist entweder wurde kein Programm automatisch gmessen oder
                                ' es wurde automatisch gemessen und es gab keine dimensionen
                                curStyle.BackColor = APPSetting.FarbeGemessen_NIOEinzell
                                ' The text colour follows the new back colour through AdjustColor.
                                ' Rows marked FarbeGesperrt keep their text colour.
                                If curStyle.ForeColor <> APPSetting.FarbeGesperrt Then curStyle.ForeColor = AdjustColor(APPSetting.FarbeGemessen_NIOEinzell, Nothing, Nothing)
                            Case False
                                ' Wenn es gemessen wird aber es gab keine dimensionen dann muss das ergebniss ok sein
                                curStyle.BackColor = APPSetting.FarbeGemessen_IOEinzell
                                If curStyle.ForeColor <> APPSetting.FarbeGesperrt Then curStyle.ForeColor = AdjustColor(APPSetting.FarbeGemessen_IOEinzell, Nothing, Nothing)
                        End Select
                    Else
                        Select Case APPSetting.Result
                            Case enResult.iO
                                curStyle.BackColor = APPSetting.FarbeGemessen_IOEinzell
                                If curStyle.ForeColor <> APPSetting.FarbeGesperrt Then curStyle.ForeColor = AdjustColor(APPSetting.FarbeGemessen_IOEinzell, Nothing, Nothing)
                            Case enResult.criteria
                                curStyle.BackColor = APPSetting.FarbeGemessen_CritEinzel
                                If curStyle.ForeColor <> APPSetting.FarbeGesperrt Then curStyle.ForeColor = AdjustColor(APPSetting.FarbeGemessen_CritEinzel, Nothing, Nothing)
                            Case enResult.nok
                                curStyle.BackColor = APPSetting.FarbeGemessen_NIOEinzell
                                If curStyle.ForeColor <> APPSetting.FarbeGesperrt Then curStyle.ForeColor = AdjustColor(APPSetting.FarbeGemessen_NIOEinzell, Nothing, Nothing)
                        End Select


                    End If

                End If

            End With

            ' After colouring, the part program files are deleted, ProgrammVerzeichnis is cleared,
            ' and the form is shown again with its saved window state.
            DeletePartProgramAndFiles(Nothing)

            ProgrammVerzeichnis = ""

            SchowTitle()
            MyBase.Show()
            Me.WindowState = APPSetting.curAPP_WindowState

            ' Statusmeldung anzeigen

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

            Me.Refresh()

            ' Muss vom Timer selber aufgestartet worden sein, nicht vom Scripteditor!
            If GestartetMitCommandZeile Then GestartetMitCommandZeile = False

            BereicheNachMessungFreigeben()

            ' Focus goes to the barcode input if configured, otherwise to the single-run grid,
            ' ready for the next job.
            If APPSetting.AufBarCodeFokusSetzen Then
                BCAktivieren()
            Else
                Me.dgvMessauftragEinzell.Focus()
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        Finally
            ' Resetting to −1 here means the next tick searches for its row again, even after an
            ' exception.
            StartRowSingleType = -1

        End Try

    End Sub
    ''' <summary>
    ''' Returns False as soon as a row after AktuellerLauf has the same path plus program as the
    ''' current row, otherwise True. For rows A, B, A: at index 0 it returns False, at index 2 it
    ''' returns True. A logged exception also gives True.
    ''' </summary>
    Private Function LetzterAufrufInDerListe() As Boolean

        Try

            ' Auf alle weiteren Programme überprüfen, ist es ein gleicher Aufruf
            With dgvMessauftragMehrfachlauf

                For CurProgrammNr As Int32 = AktuellerLauf + 1 To .RowCount - 1
                    If (.Rows(AktuellerLauf).Cells("Pfad_Mehrfach").Value & .Rows(AktuellerLauf).Cells("Programm_Mehrfach").Value) = (.Rows(CurProgrammNr).Cells("Pfad_Mehrfach").Value & .Rows(CurProgrammNr).Cells("Programm_Mehrfach").Value) Then Return False
                Next

            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        Return True

    End Function
    ''' <summary>
    ''' Ends one program of a multi-run. If the program was measured, it closes the routine, runs
    ''' add-ons, waits, deletes files and the numbered .val file. Then it either starts the next
    ''' program through TimerMessAblaufStart or finishes the run and restores the group picture and
    ''' focus.
    ''' </summary>
    Private Sub TimerProzesseGeschlossenMehrfachlauf_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProzesseGeschlossenMehrfachlauf.Tick

        Try
            ' Switching the timer off first keeps the next program from being processed before
            ' this one is finished.
            TimerSetzen(TimerProzesseGeschlossenMehrfachlauf, False)
            ' Anzeige des Kurzberichtes
            If APPSetting.KurzberichtAnzeigen And PartTerminationType = 1 Then AnzeigeVorbereiten()
            ' Prüfen ob gemessen wird - ansonsten Lauf beenden.
            If APPSetting.WirdGemessen Then

                ' Dies wird benötigt wenn der automatische Vermessungslauf über eine
                ' Protokollierung erstellt wird.
                If APPSetting.ProgrammkopieAnlegen Then ProgrammkopieSpeichern()


                If PCD.Part IsNot Nothing Then
                    ' The count is read before CloseRoutine, while the part is still open.
                    If Not IsNothing(PCD.Part.OldBasic) Then AnzahlDerOOTMerkmale = PCD.Part.OldBasic.GetDimOutTol
                    CloseRoutine(APPSetting.MessungMitLokalerProgrammKopie)

                    If Me.InvokeRequired Then
                        Me.Invoke(Sub()
                                      RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                    APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                                  End Sub)
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                          APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")
                    End If
                End If

                Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)

                ' Sicherheitshalber die Programme nach dem Ablauf löschen
                DeletePartProgramAndFiles(Nothing)

                If APPSetting.Lauftyp = "Mehrfachlauf" Then
                    Try
                        ' Replaces the last four characters with "_" plus the run index and
                        ' ".val". For example, "D:\x\prog.prg" with AktuellerLauf 2 becomes
                        ' "D:\x\prog_2.val". The inner Catch ignores failures, such as a path
                        ' shorter than four characters.
                        ProgrammVerzeichnis = Strings.Left(ProgrammVerzeichnis, ProgrammVerzeichnis.Length - 4) & "_" & AktuellerLauf & ".val"
                        If File.Exists(ProgrammVerzeichnis) Then Kill(ProgrammVerzeichnis)

                    Catch ex As Exception

                    End Try

                End If

                ProgrammVerzeichnis = ""

                SchowTitle()
            Else

                ' When a program was not measured, the flag is set back to True, so the next
                ' program is measured by default.
                APPSetting.WirdGemessen = True
            End If

            ' The index advances before the comparison. With AnzahlProgramme = 3, the third
            ' program leaves AktuellerLauf at 3, which ends the run.
            AktuellerLauf += 1

            ' Weiter gehts
            If AktuellerLauf < AnzahlProgramme Then
                LaufStatusFarbeEinschalten()
                If Me.InvokeRequired Then
                    Me.Invoke(Sub()
                                  Me.TimerMessAblaufStart.Start()
                              End Sub)
                Else
                    Me.TimerMessAblaufStart.Start()
                End If

            Else

                StatusText.Text = MessauftragErgfolgreich
                StatusText.BackColor = Color.LightGreen
                tooStatus.BackColor = Color.LightGreen

                LaufStatusFarbeEinschalten()

                BereicheNachMessungFreigeben()

                APPSetting.WirdGemessen = False
                MessauftragLaeuft = False
                ' Puts back the group picture saved when the multi-run started, then clears the
                ' saved copy.
                Pic_Gruppe.Image = LastPicOnMultipelRunStart
                LastPicOnMultipelRunStart = Nothing
                If APPSetting.AufBarCodeFokusSetzen Then
                    BCAktivieren()
                Else
                    Me.cbx_VariableCurRunImPPAktuallisieren.Focus()
                End If

            End If
            ' TopMost and window state are restored only when the run is over, so between programs
            ' the form keeps its run-time settings.
            If Not MessauftragLaeuft Then
                Me.TopMost = APPSetting.APPImmerVorne
                Me.WindowState = APPSetting.curAPP_WindowState
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

#End Region

End Class
