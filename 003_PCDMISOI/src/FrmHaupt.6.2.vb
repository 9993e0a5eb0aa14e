' Saves a timestamped copy of the open part program, with its MiniRoutines and QdasData side
' files, into a folder tree built from configured levels. It also fills the pallet variable and
' area grids for the current pallet and keeps the row numbers and changed flag of the single-run
' grid up to date. It tears a run down when the stop timer fires, and it handles the group
' picture, its context menu and the layout of the pallet picture boxes. The members share form
' state such as APPSetting, PCD, MultiPallet and ProgrammVerzeichnis, which the copy routine also
' overwrites. Each handler catches its own exceptions and passes the stack trace to WriteError, so
' no exception reaches the UI loop.
Imports System.Environment
Imports System.Reflection
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Threading
Imports Microsoft.VisualBasic.FileIO

Imports Microsoft.Win32
Imports PCDMIS_OI.CustControl
Imports PCDMIS_OI.Modules

Imports Newtonsoft
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports System.IO
Imports System.Drawing.Printing



Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region " Partprogramm Kopie speichern "

    ''' <summary>
    '''   Speichern Programm-Kopie für weitere Bemaßung
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub ProgrammkopieSpeichern()
        ' Quelle: http://msdn.microsoft.com/en-us/library/system.diagnostics.stackframe.getmethod(v=VS.90).aspx
        Const IsUserFriendly As Boolean = True
        ' Frame 0 of a new stack trace is this method, so funcName holds "ProgrammkopieSpeichern".
        ' It is used as the caption of the access-denied message box below.
        Dim funcName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            ' With no open part program there is nothing to copy, so the method returns before any
            ' path is built.
            If PCD.Part Is Nothing Then
                Return
            End If
            ' Saves the part over its own active file with the first schema offered for SaveAs.
            ' The file on disk then matches the in-memory program before it is copied below.
            PCD.Part.SaveAs3(PCD.App.ActivePartProgram.FullName, PCD.Part.GetAvailableSchemasForSaveAs(True)(0), False)
            ' ProgrammVerzeichnis is shared form state and now holds the full source file path.
            ' Path and Name are joined directly, so Path must already end with a separator.
            ProgrammVerzeichnis = PCD.Part.Path & PCD.Part.Name
            Dim Ebene_1 As String = ""
            Dim Ebene_2 As String = ""
            Dim Ebene_3 As String = ""
            Dim Ebene_4 As String = ""
            ' Pfad: Tag + Monat + Jahr

            Dim OriginalFileName As String = IO.Path.GetFileNameWithoutExtension(PCD.Part.FullName)

            ' The comparison ignores case. For a pallet run, the "Teil" folder level and the copy
            ' name must use the routine name, not the name of the running file.
            If APPSetting.Lauftyp.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then
                Dim FileName As String = IO.Path.GetFileNameWithoutExtension(PCD.Part.FullName)
                ' With MultiPallet active, the name comes from the current pallet's routine file,
                ' without its extension.
                If MultiPallet?.Use = True Then
                    OriginalFileName = IO.Path.GetFileNameWithoutExtension(MultiPallet.CurPallet.Routine)
                Else
                    ' Otherwise the running file is treated as a "_copy" file, and its last five
                    ' characters are cut off. For example, "Bracket_copy" becomes "Bracket".
                    OriginalFileName = FileName.Substring(0, FileName.Length - "_copy".Length)
                End If

            End If

            ' Day, month and time are zero-padded to two digits, so 7 becomes "07". The year
            ' already has four digits and is not changed by "D2".
            Dim Tag As String = Date.Today.Day.ToString("D2")
            Dim Monat As String = Date.Today.Month.ToString("D2")
            Dim Jahr As String = Date.Today.Year.ToString("D2")

            Dim HH As String = TimeOfDay.Hour.ToString("D2")
            Dim MM As String = TimeOfDay.Minute.ToString("D2")
            Dim SS As String = TimeOfDay.Second.ToString("D2")


            Dim ProgrammkopieFileName As String
            Dim TimeFileName As String
            ' Gives "dd-MM-yyyy" for the date part and "HH-mm-ss" for the time part of the copy's
            ' file name.
            TimeFileName = String.Format("{0}-{1}-{2}", Tag, Monat, Jahr)
            ProgrammkopieFileName = String.Format("{0}-{1}-{2}", HH, MM, SS)

            ' Each of the four path levels compares its setting with the localized names for part,
            ' year, month and day. A setting that matches none leaves that level as an empty
            ' string.
            Select Case APPSetting.PfadTeil_1
                Case Lng.Einstellungen(24)          ' Teil
                    Ebene_1 = OriginalFileName
                Case Lng.Einstellungen(25)          ' Jahr
                    Ebene_1 = Jahr
                Case Lng.Einstellungen(26)          ' Monat
                    Ebene_1 = Monat
                Case Lng.Einstellungen(27)          ' Tag
                    Ebene_1 = Tag
            End Select

            Select Case APPSetting.PfadTeil_2
                Case Lng.Einstellungen(24)          ' Teil
                    Ebene_2 = OriginalFileName
                Case Lng.Einstellungen(25)          ' Jahr
                    Ebene_2 = Jahr

                Case Lng.Einstellungen(26)          ' Monat
                    Ebene_2 = Monat

                Case Lng.Einstellungen(27)          ' Tag
                    Ebene_2 = Tag

            End Select
            Select Case APPSetting.PfadTeil_3
                Case Lng.Einstellungen(24)          ' Teil
                    Ebene_3 = OriginalFileName
                Case Lng.Einstellungen(25)          ' Jahr
                    Ebene_3 = Jahr

                Case Lng.Einstellungen(26)          ' Monat
                    Ebene_3 = Monat

                Case Lng.Einstellungen(27)          ' Tag
                    Ebene_3 = Tag
            End Select
            Select Case APPSetting.PfadTeil_4
                Case Lng.Einstellungen(24)          ' Teil
                    Ebene_4 = OriginalFileName
                Case Lng.Einstellungen(25)          ' Jahr
                    Ebene_4 = Jahr
                Case Lng.Einstellungen(26)          ' Monat
                    Ebene_4 = Monat
                Case Lng.Einstellungen(27)          ' Tag
                    Ebene_4 = Tag
            End Select
            ' Zusammensetzung der 4 Ebenen Teil+Tag+Monat+Jahr
            Dim ZielPfad As String = ""
            ' An explicitly configured copy path takes priority. Otherwise the base folder depends
            ' on whether the measurement runs from a local program copy.
            If APPSetting.ProgrammkopiePfadGesetzt Then
                ZielPfad = APPSetting.ProgrammkopiePfad
            Else
                Select Case APPSetting.MessungMitLokalerProgrammKopie
                    Case False
                        ' Without a local copy, the folder of the running part program is used.
                        ZielPfad = PCD.Part.Path
                    Case True
                        ' With a local copy, the copy goes next to the source file: the pallet
                        ' routine for MultiPallet, otherwise ProgrammUhrsprung.
                        If MultiPallet?.Use = True Then
                            ZielPfad = Path.GetDirectoryName(MultiPallet.CurPallet.Routine)
                        Else
                            ZielPfad = Path.GetDirectoryName(ProgrammUhrsprung)
                        End If
                End Select
            End If

            ' With no base folder, no copy is made.
            If String.IsNullOrEmpty(ZielPfad) Then Exit Sub
            ' Empty levels add no folder. For example, if the levels are set to Teil, Jahr and
            ' Monat and the fourth is unset, the result is <base>\<part>\<year>\<month>.
            ZielPfad = IO.Path.Combine(ZielPfad, Ebene_1, Ebene_2, Ebene_3, Ebene_4)

            ' Kontrolle ob Verzeichnis angelegt ist
            If Not IO.Directory.Exists(ZielPfad) Then
                IO.Directory.CreateDirectory(ZielPfad)
            End If

            ' This comparison is case-sensitive, unlike the one above. It appends the file name to
            ' the folder, so from here on ZielPfad is a full file path.
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf", "Mehrfachlauf"
                    ' Example result: "05-03-2024__14-07-09____CopyOf_Bracket.PRG". Part.Name
                    ' supplies the extension.
                    ZielPfad = IO.Path.Combine(ZielPfad, String.Format("{0}__{1}____CopyOf_{2}", TimeFileName, ProgrammkopieFileName, PCD.Part.Name))

                Case "Palettenlauf"
                    Dim RastPasstCurPosition As String = ""
                    Dim CurOffsetsMesstPosition As String = ""
                    ' The two label texts give the axis pair in the order fixture-space direction,
                    ' then row direction, for example "XY". The first letter chooses the offset
                    ' stored in RastPasstCurPosition, the second the one stored in
                    ' CurOffsetsMesstPosition.
                    Dim dXY As String = Lbl_SpannplatzRichtung.Text + Lbl_ReihenRichtung.Text
                    Select Case dXY

                        Case "XY"
                            ' CLng rounds to the nearest whole number, with halves going to the
                            ' even neighbour, and "\ 1" leaves that integer unchanged. Because "\"
                            ' binds tighter than "&", an ImPP_dX of 12.6 gives "X13".
                            RastPasstCurPosition = "X" & CLng(ImPP_dX) \ 1
                            CurOffsetsMesstPosition = "Y" & CLng(ImPP_dY) \ 1

                        Case "XZ"
                            RastPasstCurPosition = "X" & CLng(ImPP_dX) \ 1
                            CurOffsetsMesstPosition = "Z" & CLng(ImPP_dZ) \ 1

                        Case "YZ"
                            RastPasstCurPosition = "Y" & CLng(ImPP_dY) \ 1
                            CurOffsetsMesstPosition = "Z" & CLng(ImPP_dZ) \ 1

                        Case "YX"
                            RastPasstCurPosition = "Y" & CLng(ImPP_dY) \ 1
                            CurOffsetsMesstPosition = "X" & CLng(ImPP_dX) \ 1

                        Case "ZX"
                            RastPasstCurPosition = "Z" & CLng(ImPP_dZ) \ 1
                            CurOffsetsMesstPosition = "X" & CLng(ImPP_dX) \ 1

                        Case "ZY"
                            RastPasstCurPosition = "Z" & CLng(ImPP_dZ) \ 1
                            CurOffsetsMesstPosition = "Y" & CLng(ImPP_dY) \ 1

                    End Select
                    ' Builds a name segment from the axis pair, both direction offsets, the
                    ' current pallet number and the two position values. An example is
                    ' "____Pattern_XY_50X30_FixtureSpace_2_CurPosition_X13_Y40".
                    Dim ImPP_dZ_Z As String = "____Pattern_" & dXY & "_" & CLng(APPSetting.SpannplatzRichtungOffset) \ 1 & "X" &
                                              CLng(APPSetting.ReihenRichtungOffset) \ 1 & "_FixtureSpace_" & APPSetting.AktuellerLaufPalette & "_CurPosition_" & RastPasstCurPosition & "_" & CurOffsetsMesstPosition
                    ' Pallet copies are named after the routine (OriginalFileName) rather than the
                    ' running file, and always end in ".PRG".
                    ZielPfad = IO.Path.Combine(ZielPfad, String.Format("{0}__{1}{2}____CopyOf_{3}.PRG", TimeFileName, ProgrammkopieFileName, ImPP_dZ_Z, OriginalFileName))
            End Select

            ' The side files sit next to their program and share its base name. The copy's side
            ' files take the copy's base name, so they match again after copying.
            Dim LauftypMiniPattern = IO.Path.Combine(IO.Path.GetDirectoryName(ProgrammVerzeichnis), IO.Path.GetFileNameWithoutExtension(ProgrammVerzeichnis)) & ".MiniRoutines.xml"
            Dim ZielMiniPattern = IO.Path.Combine(IO.Path.GetDirectoryName(ZielPfad), IO.Path.GetFileNameWithoutExtension(ZielPfad)) & ".MiniRoutines.xml"

            ' Existing targets are overwritten. A missing source is skipped silently, just like a
            ' missing side file.
            If IO.File.Exists(ProgrammVerzeichnis) Then
                IO.File.Copy(ProgrammVerzeichnis, ZielPfad, True)
            End If

            If IO.File.Exists(LauftypMiniPattern) Then
                IO.File.Copy(LauftypMiniPattern, ZielMiniPattern, True)
            End If

            Dim LauftypQdasData = IO.Path.Combine(IO.Path.GetDirectoryName(ProgrammVerzeichnis), IO.Path.GetFileNameWithoutExtension(ProgrammVerzeichnis)) & ".QdasData.xml"
            Dim ZielQdasData = IO.Path.Combine(IO.Path.GetDirectoryName(ZielPfad), IO.Path.GetFileNameWithoutExtension(ZielPfad)) & ".QdasData.xml"

            If IO.File.Exists(LauftypQdasData) Then
                IO.File.Copy(LauftypQdasData, ZielQdasData, True)
            End If

        Catch exA As UnauthorizedAccessException
            ' Access problems on the target folder are shown to the operator in a message box. The
            ' box is owned by a new topmost form so it does not open behind the main window. All
            ' other errors are only logged.
            MessageBox.Show(New Form With {.TopMost = True}, exA.Message, funcName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, IsUserFriendly, False)
        End Try
    End Sub


#End Region
#Region " Anzeige der Werte "

    ''' <summary>
    '''   Die eingegeben Werte anzeigen
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub WerteAnzeigen()
        ' Fills the pallet-run display grids for the current pallet. It does nothing until the
        ' entered values have been confirmed.
        Try
            ' Wenn ein neues Palettenlauf Messauftrag angelegt wird mit den eingegeben 
            If WerteEingegebenUndBestaetigt Then
                ' ---------------------------------------------------------------------------------------------
                ' Anzeigen der Variablen
                Dim curGrid As DataGridView = Me.dgvMessauftragPalettenlaufVariablenShow
                ' The grid columns are created once. When the "Variablen" column is missing, the
                ' formatting routine builds the columns and the row count is reset to zero.
                Dim CurColumn As DataGridViewColumn = Nothing
                If LaufvariablenPalettenlauf IsNot Nothing Then

                    curGrid = Me.dgvMessauftragPalettenlaufVariablenShow
                    curGrid.SuspendLayout()      ' SuspendLayout
                    curGrid.ReadOnly = False
                    CurColumn = curGrid.Columns("Variablen")
                    If CurColumn Is Nothing Then
                        GridPalettenlaufChkVariablenFormatieren()
                        curGrid.RowCount() = 0
                    End If
                    ' Pallet numbers are 1-based. A pallet beyond the defined number of programs
                    ' has no stored values, so its value column is cleared instead.
                    If APPSetting.AktuellerLaufPalette <= DefinierteAnzahlDerProgramme Then
                        ' Anzeige
                        For i As Integer = 0 To CInt(LaufvariablenPalettenlauf.Length / DefinierteAnzahlDerProgramme - 1)
                            ' Rows are added only when missing, and the variable name is written
                            ' only then. On later calls the existing rows are reused and only the
                            ' value column is refreshed.
                            If CInt(i) >= curGrid.RowCount Then
                                curGrid.Rows.Add()
                                curGrid.Rows(i).Cells("Variablen").Value = PalettenDeklarierteVariablen(i).Name
                            End If
                            ' Row index AktuellerLaufPalette - 1 selects the current pallet. A
                            ' value that was never set shows as an empty cell.
                            Dim tmpItem As String = LaufvariablenPalettenlauf(APPSetting.AktuellerLaufPalette - 1, i)

                            If tmpItem IsNot Nothing Then
                                curGrid.Rows(i).Cells("VariablenWerte").Value = tmpItem
                            Else
                                curGrid.Rows(i).Cells("VariablenWerte").Value = ""
                            End If
                        Next     ' Variablen
                    Else
                        For i As Integer = 0 To CInt(LaufvariablenPalettenlauf.Length / DefinierteAnzahlDerProgramme - 1)
                            curGrid.Rows(i).Cells("VariablenWerte").Value = ""
                        Next     ' Variablen
                    End If
                    curGrid.ReadOnly = True
                    ' The table is shown only if it has rows and MultiPallet is not in use. A
                    ' missing MultiPallet counts as not in use.
                    grb_VariablenTabelle.Visible = (curGrid.RowCount > 0) AndAlso Not If(MultiPallet?.Use, False)
                    curGrid.ResumeLayout()       ' ResumeLayout
                End If

                '--------------------------------------------------------------------------------------------------------
                ' Anzeigen der Bereiche
                Dim curGrid1 As DataGridView = Me.dgvMessauftragPalettenlaufBereiche
                Dim col As DataGridViewColumn = Nothing
                curGrid1.SuspendLayout()      ' SuspendLayout
                curGrid1.ReadOnly = False

                ' Same lazy column set-up as above, for the area grid.
                col = curGrid1.Columns("Bereiche")
                If col Is Nothing Then
                    GridPalettenlaufChkBereichFormatieren()
                    curGrid1.RowCount() = 0
                End If

                ' There is one row per entry in AuflistungDerAuswahlDerChckBoxen. The area name is
                ' filled in only when the row is created and the declared-areas array is long
                ' enough; a missing array leaves the name blank.
                For i As Integer = 0 To AuflistungDerAuswahlDerChckBoxen.Length - 1
                    If CInt(i) >= curGrid1.RowCount Then
                        curGrid1.Rows.Add()
                        If PalettenDeklarierteBereiche?.Length > i Then curGrid1.Rows(i).Cells("Bereiche").Value = PalettenDeklarierteBereiche(i).Name
                    End If

                    ' Each selection entry is converted with CBool and shown as the row's checkbox
                    ' state.
                    curGrid1.Rows(i).Cells("BereicheWahl").Value = CBool(AuflistungDerAuswahlDerChckBoxen(i))
                Next     ' Bereiche

                curGrid1.ReadOnly = True
                grb_BereicheTabelle.Visible = (curGrid1.RowCount > 0) AndAlso Not If(MultiPallet?.Use, False)

                curGrid1.ResumeLayout()      ' ResumeLayout
            End If

        Catch ex As Exception
            ' Stops in the debugger during development. The error is always logged as well.
            If Debugger.IsAttached Then Debugger.Break()
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub



#End Region

    ''' <summary>
    ''' Removing rows counts as a change to the loaded list. Removals are ignored while the
    ''' application is closing or a list is loading, because those actions clear the grid
    ''' themselves.
    ''' </summary>
    Private Sub DgvMessauftragEinzell_RowsRemoved(ByVal sender As Object, ByVal e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragEinzell.RowsRemoved
        Try
            Dim curGrid As DataGridView = CType(sender, DataGridView)

            If APP_WirdGeschlossen Then Exit Sub        ' keine RichMeldung - DataGridView wird gelöscht
            If ListeWirdGeladen Then Exit Sub

            ' wenn das Programm im Freigabe Modus ist oder Passwort nicht gesetzt wurde dann Eingaben übernehmen
            If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                GeladeneListeGeaendert = True
                ShowDgvRowNumber(curGrid, -1)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    Private Sub DgvMessauftragEinzell_RowsAdded(ByVal sender As Object, ByVal e As DataGridViewRowsAddedEventArgs) Handles dgvMessauftragEinzell.RowsAdded
        Try
            Dim curGrid As DataGridView = CType(sender, DataGridView)
            If APP_WirdGeschlossen Then Exit Sub        ' keine RichMeldung - DataGridView wird gelöscht
            If ListeWirdGeladen Then Exit Sub

            ' wenn das Programm im Freigabe Modus ist oder Passwort nicht gesetzt wurde dann Eingaben übernehmen
            If Freigabe Or APPSetting.EinstellungenPasswort = "" Then
                ' The changed flag is set only once the application has finished opening. Rows
                ' added during start-up therefore do not mark the list as modified.
                If APPSetting.APP_Open Then GeladeneListeGeaendert = True
            End If

            ' The empty new-entry row at the bottom gets no number. Other rows show their 1-based
            ' index both in the row header and in column 0.
            If e.RowIndex <> curGrid.NewRowIndex Then
                Dim RowsIdx = $"{e.RowIndex + 1}"
                curGrid.Rows(e.RowIndex).HeaderCell.Value = RowsIdx         ' Zeilennummer einfügen
                curGrid.Item(0, e.RowIndex).Value = RowsIdx                ' neue Zeilenummer einsetzen 
                ' The header width is the measured width of the number text plus 30 pixels of
                ' padding, so it grows as numbers gain digits.
                curGrid.RowHeadersWidth = TextRenderer.MeasureText(RowsIdx, curGrid.Font).Width + 30
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region " Event: Timer - Programm angehalten "

    ''' <summary>
    '''   Wenn das Partprogramm durch ein Extern geschlossen wird so wird dann über den Timer
    '''   alles Daten gelöscht
    ''' </summary>
    ''' <param name="sender">        </param>
    ''' <param name="e">             </param>
    ''' <remarks>
    ''' </remarks>
    Private Sub TimerProgrammAngehaltenEinfachlauf_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles TimerProgrammAngehaltenEinfachlauf.Tick
        ' The timer is stopped first, on the UI thread if needed, so that the teardown below runs
        ' once per stop and not on every tick.
        Try

            If Me.InvokeRequired Then
                Invoke(Sub()
                           TimerProgrammAngehaltenEinfachlauf.Stop()
                       End Sub)
            Else
                TimerProgrammAngehaltenEinfachlauf.Stop()
            End If

            ' After closing the routine, the thread waits for the configured end-of-program delay.
            ' The form state is then reset to idle and the status bar is coloured to mark the
            ' measurement as interrupted.
            Dim ReturnValue As Boolean = CloseRoutine()
            Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
            ProgrammSchließenMenu.Enabled = False          ' im Programm Menu
            Fortschritt = 0
            ProgrammVerzeichnis = ""
            PP_Geöffnet = False
            Me.WindowState = CType(APPSetting.curAPP_WindowState, FormWindowState)
            APPSetting.WirdGemessen = False
            ValueSetzen(PP_Fortschritt, CStr(0))
            StatusText.Text = MessauftragWurdeUnterbrochen
            StatusText.BackColor = Color.LightCoral
            tooStatus.BackColor = Color.LightCoral


            ' The add-ons configured for "program closed" must run on the UI thread, so the call
            ' is marshalled when needed. Their return value is not used.
            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              Dim RetRunAddOns As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                                                                      Lng.KommentareFuerMSGBOX(96), "After closing part program")
                          End Sub)


            Else
                Dim RetRunAddOns As Boolean = RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                                                        Lng.KommentareFuerMSGBOX(96), "After closing part program")

            End If

            ' When the run used a local program copy, that copy is deleted along with its files.
            ' Its name is the source file's base name with ".PRG", inside the default program
            ' path.
            If APPSetting.MessungMitLokalerProgrammKopie Then
                Dim tmpPP As String = IO.Path.Combine(APPSetting.ProgrammDefaultPath, IO.Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)) & ".PRG"
                DeletePartProgramAndFiles(tmpPP)
            End If

            ' An instance started from the command line closes itself after an interrupted run.
            If GestartetMitCommandZeile Then Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
#Region " Bild Bereiche "

    ''' <summary>
    '''   zeigt die Bereiche groß an
    ''' </summary>
    Private Sub Pic_Gruppe_MouseDown(sender As Object, e As MouseEventArgs) _
        Handles Pic_Gruppe.MouseDown

        Try
            ' A left click opens the enlarged group picture and hides the main form. This happens
            ' only when a group image path is set.
            If String.IsNullOrEmpty(BildGruppe) Then Exit Sub
            If e.Button = MouseButtons.Left Then
                Me.Hide()
                FrmAnzeigeBildGruppe.Show()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    '''   öffnet das ContextMenu für die Bilder-Gruppe
    ''' </summary>
    Private Sub Pb_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic_Gruppe.MouseMove
        Try
            ' The context strip appears only in list view, only when it is not already open and
            ' only when the multi-run grid has more than one row. The new-entry row can make up
            ' the count of one.
            If Not rbt_AnsichtListe.Checked OrElse FrmContext.Visible Then Exit Sub
            If dgvMessauftragMehrfachlauf.RowCount <= 1 Then Exit Sub
            Dim pb = CType(sender, PictureBox)
            ' The picture's location is relative to its parent, so it is converted to screen
            ' coordinates through the parent before positioning the context form.
            Dim xPlace_Left As Point = Pic_Gruppe.Parent.PointToScreen(Pic_Gruppe.Location)
            ShowContext(xPlace_Left)

            ' The handler removes itself so further mouse moves do not reopen the context. It then
            ' wires the label click, which opens the menu, and the parent's MouseEnter.
            RemoveHandler pb.MouseMove, AddressOf Pb_MouseMove

            AddHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick
            AddHandler pb.Parent.MouseEnter, AddressOf Control_MouseEnter

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Lbl_MouseClick(sender As Object, e As EventArgs)
        Try

            ' Create an instance of ContextMenuStrip.

            Dim CurentLabel As Label = TryCast(sender, Label)
            If CurentLabel Is Nothing Then Exit Sub
            Dim contextMenuStrip1 As New ContextMenuStrip With {.Padding = New Padding(0), .Margin = New Padding(0), .ShowCheckMargin = False, .AutoSize = True}

            ' The menu offers load, remove and show-large when an image is present, and only load
            ' when there is none. ImgMenuChoice tells the items apart by their text.
            If Pic_Gruppe.Image IsNot Nothing Then
                contextMenuStrip1.Items.AddRange({
                                                 New ToolStripMenuItem(Lng.Context(1)),
                                                 New ToolStripMenuItem(Lng.Context(2)),
                                                 New ToolStripMenuItem(Lng.Context(3))})
            Else
                contextMenuStrip1.Items.Add(New ToolStripMenuItem(Lng.Context(1)))
            End If
            Dim menuFont As New Font("Open Sans", 9.75!, FontStyle.Regular)
            ' The menu and its font are disposed through BeginInvoke after Closed has finished.
            ' This avoids disposing the strip while its own event is still running.
            AddHandler contextMenuStrip1.Closed, Sub(s, ev)
                                                     BeginInvoke(New Action(Sub()
                                                                                contextMenuStrip1.Dispose()
                                                                                menuFont.Dispose()
                                                                            End Sub))
                                                 End Sub
            For Each CurMenu As ToolStripMenuItem In contextMenuStrip1.Items
                CurMenu.ForeColor = Color.White
                CurMenu.BackColor = Color.FromArgb(19, 46, 53)
                CurMenu.Font = menuFont
                AddHandler CurMenu.Click, AddressOf ImgMenuChoice
                AddHandler CurMenu.MouseEnter, AddressOf Menu_MouseEnter
                AddHandler CurMenu.MouseLeave, AddressOf Menu_MouseLeave
            Next
            ' The menu appears 10 pixels right of and 25 pixels below the label's location,
            ' measured relative to the label.
            contextMenuStrip1.Location = New Point(CurentLabel.Location.X + 10, CurentLabel.Location.Y + 25)
            contextMenuStrip1.Show(CurentLabel, contextMenuStrip1.Location)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub


    Private Sub ImgMenuChoice(sender As Object, e As EventArgs)
        Dim funcName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim changed As Boolean = False
            Dim dgvMessauftrag As DataGridView = dgvMessauftragMehrfachlauf
            ' The selected item is identified by comparing its text with the localized Lng.Context
            ' strings. A change of language must therefore keep these strings and the menu items
            ' the same.
            Dim Listenname As String = APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag
            CloseTempFormForPB(FrmContext, Pic_Gruppe)
            Dim oItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            If oItem.Text.Equals(Lng.Context(1)) Then
                ' Loading an image stores its path, shows a copy scaled to 200 pixels wide, and
                ' remembers the folder, with a trailing backslash, for the next file dialog.
                Dim img = LoadImageByOFD()
                If img.Result = DialogResult.OK Then
                    BildGruppe = img.File
                    Pic_Gruppe.Image = PicResizeByWidth(img.File, 200)
                    PfadBildEinzelllauf = IO.Path.GetDirectoryName(img.File) & "\"
                    changed = True
                End If
            ElseIf oItem.Text.Equals(Lng.Context(2)) Then
                ' entfernen
                If WantToRemoveImage(Listenname) Then
                    BildGruppe = ""
                    Pic_Gruppe.Image = Nothing
                    changed = True
                End If
            ElseIf oItem.Text.Equals(Lng.Context(3)) Then
                ' Showing the large picture changes nothing, so the method returns before any list
                ' is written.
                Me.Hide()
                FrmAnzeigeBildGruppe.Show()
                Exit Sub
            End If

            ' The list file is rewritten only when a list is loaded, the grid has more rows than
            ' the new-entry row, and the image actually changed.
            If Listenname IsNot Nothing AndAlso dgvMessauftrag.RowCount > 1 AndAlso changed Then
                Dim values As New List(Of String)
                Dim i As Integer
                For Each row As DataGridViewRow In dgvMessauftrag.Rows
                    If Not row.IsNewRow Then
                        ' A row drawn in the "do not measure" colour is saved with flag 0, any
                        ' other row with 1. i starts at 0 and is incremented before use, so row
                        ' numbers start at 1.
                        Dim currentMeas As Object = IIf(row.DefaultCellStyle.ForeColor.Equals(APPSetting.FarbeNichtMessen), 0, 1)
                        i += 1
                        ' Each line has the form "number;program;path;flag;comment", for example
                        ' "1;Bracket.PRG;C:\Prog;1;first part".
                        values.Add(String.Join(";", {i, row.Cells("Programm_Mehrfach").FormattedValue, row.Cells("Pfad_Mehrfach").FormattedValue, currentMeas, row.Cells("Kommentar_Mehrfach").FormattedValue}))
                    End If
                Next
                ' The group image is stored as a last line "pic;<path>". An empty path is written
                ' after the image is removed.
                values.Add("pic;" + BildGruppe)
                If values.Count > 0 Then WriteFileContent(funcName, Listenname, values, Nothing)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Change Form to Controls"

    ''' <summary>
    ''' Creates one picture box of a pallet, 100 x 100 pixels, its image zoomed.
    ''' </summary>
    Private Function CreatePB(ByVal name As String) As PictureBox
        Return New PictureBox With {.Name = name, .Size = New Size(100, 100), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
    End Function

    Private Sub GeneratePalett(ByVal PalettAnzahl As Integer, ByVal TabPage As TabPage)
        Try

            ' All picture boxes found on the tab page, nested ones included, are hidden and
            ' disposed before the new set is built. The list is copied first so that disposing
            ' does not change the collection while it is being looped over.
            Dim Groups As New NestedControlCollection(TabPage, GetType(PictureBox))
            For Each Gr As PictureBox In Groups.ToList
                Gr.Visible = False
                Gr.Dispose()
            Next
            Dim ControlPosX As Integer = 0
            Dim ControlPosY As Integer

            Dim NamePartImage As PictureBox
            ' The boxes are laid out in one row, starting at (10, 50), with a horizontal step of
            ' 100 pixels of width plus a 25-pixel gap. For example, the box with index 2 sits at x
            ' = 260.
            For ic As Integer = 0 To PalettAnzahl - 1
                NamePartImage = CreatePB("PB_Number_" & ic)
                ' The start position is set on the first pass. With a count of zero or less, no
                ' box is created.
                If ic = 0 Then
                    ControlPosX = 10
                    ControlPosY = 50
                End If
                NamePartImage.Location = New Point(ControlPosX, ControlPosY)
                ControlPosX += NamePartImage.Width + 25
                TabPage.Controls.Add(NamePartImage)
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
