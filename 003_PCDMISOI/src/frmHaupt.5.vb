Imports System.IO
Imports System.Threading

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Methoden/Event-Sub` - Programm kopieren/löschen"
    Public Sub ProgrammkopieSpeichern()
        Dim ex As Exception
        Dim msg As String
        Dim title As String
        ' Frame 0 is this method itself, so its name becomes the title of the access-denied
        ' message box.
        Dim CallingMethod As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            ' Without an open part program nothing is saved or copied, and no message is shown.
            If PCD.Part Is Nothing Then Exit Sub


            ' Sichern des geöffneten Programms mit Parametereinstellung zum speichern via Operator Interface -_-_-_-_-_-_-_-_-_-_-


            PCD.Part.SaveAs3(PCD.App.ActivePartProgram.FullName,
                             schema:=PCD.Part.GetAvailableSchemasForSaveAs(True)(0),
                             PromptForOperatorOptions:=False)


            ' Full path of the routine just saved. It is the source for the copy and for the
            ' side-file names below. The timer tick clears it again.
            ProgrammVerzeichnis = (PCD.Part.Path + PCD.Part.Name)


            ' Programm für PCDMIS-Lauf bereitstellen
            Dim teil1 As String = ""
            Dim teil2 As String = ""
            Dim teil3 As String = ""
            Dim teil4 As String = ""


            Dim ProgrammStartZeit As String
            Dim Tag As String
            Dim Monat As String
            Dim Jahr As String
            Dim Std As String
            Dim Min As String
            Dim Sek As String
            Dim Dateiname As String


            ' Default base name, e.g. "Welle" for a routine named "Welle.PRG", used for single and
            ' multiple runs.
            Dim NurDateiname As String = System.IO.Path.GetFileNameWithoutExtension(PCD.Part.FullName)

            ' For pallet runs the base name comes from the current pallet routine when
            ' multi-pallet is used. Otherwise the last five characters, the length of "_copy", are
            ' cut off, e.g. "Welle_copy" becomes "Welle". A name shorter than five characters
            ' throws, and the general handler logs it.
            If APPSetting.Lauftyp.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then

                NurDateiname = Path.GetFileNameWithoutExtension(PCD.Part.FullName)
                ' With MultiPallet Nothing, the comparison yields Nothing, which If treats as
                ' False.
                If MultiPallet?.Use = True Then
                    NurDateiname = System.IO.Path.GetFileNameWithoutExtension(MultiPallet.CurPallet.Routine)
                Else
                    NurDateiname = NurDateiname.Substring(0, NurDateiname.Length - "_copy".Length)
                End If
            End If


            ' Teil 1 bis Teil 4 setzen:


            Tag = Today.Day.ToString("D2")
            ' Two-digit padding keeps folder and file names sortable, e.g. month 3 gives "03" and
            ' hour 9, minute 7, second 5 gives "09-07-05".
            Monat = Today.Month.ToString("D2")
            Jahr = Today.Year.ToString("D2")
            Std = TimeOfDay.Hour.ToString("D2")
            Min = TimeOfDay.Minute.ToString("D2")
            Sek = TimeOfDay.Second.ToString("D2")
            ' Date part of the file name in day-month-year order; the time part follows with
            ' dashes, because colons are not allowed in file names.
            Dateiname = $"{Tag}-{Monat}-{Jahr}"
            ProgrammStartZeit = $"{Std}-{Min}-{Sek}"


            ' Each path-part setting holds one of the localized labels Lng.Einstellungen(24) to
            ' (27) and maps to the base name, year, month or day. A setting that matches none
            ' leaves its part empty. The same mapping follows for parts 2 to 4.
            Select Case APPSetting.PfadTeil_1
                Case Lng.Einstellungen(24)
                    teil1 = NurDateiname
                Case Lng.Einstellungen(25)
                    teil1 = Jahr
                Case Lng.Einstellungen(26)
                    teil1 = Monat
                Case Lng.Einstellungen(27)
                    teil1 = Tag
            End Select


            Select Case APPSetting.PfadTeil_2
                Case Lng.Einstellungen(24)
                    teil2 = NurDateiname
                Case Lng.Einstellungen(25)
                    teil2 = Jahr
                Case Lng.Einstellungen(26)
                    teil2 = Monat
                Case Lng.Einstellungen(27)
                    teil2 = Tag
            End Select


            Select Case APPSetting.PfadTeil_3
                Case Lng.Einstellungen(24)
                    teil3 = NurDateiname
                Case Lng.Einstellungen(25)
                    teil3 = Jahr
                Case Lng.Einstellungen(26)
                    teil3 = Monat
                Case Lng.Einstellungen(27)
                    teil3 = Tag
            End Select


            Select Case APPSetting.PfadTeil_4
                Case Lng.Einstellungen(24)
                    teil4 = NurDateiname
                Case Lng.Einstellungen(25)
                    teil4 = Jahr
                Case Lng.Einstellungen(26)
                    teil4 = Monat
                Case Lng.Einstellungen(27)
                    teil4 = Tag
            End Select


            ' Pfad zum Speichern der Kopie


            Dim NeuerPfad As String = ""


            ' Base folder precedence: an explicitly set copy path, then, in local-copy mode, the
            ' folder of the pallet routine or of ProgrammUhrsprung, and otherwise the part
            ' program's own folder.
            If APPSetting.ProgrammkopiePfadGesetzt Then

                NeuerPfad = APPSetting.ProgrammkopiePfad
            Else
                If APPSetting.MessungMitLokalerProgrammKopie = True Then
                    If MultiPallet?.Use = True Then
                        NeuerPfad = System.IO.Path.GetDirectoryName(MultiPallet.CurPallet.Routine)
                    Else
                        NeuerPfad = System.IO.Path.GetDirectoryName(ProgrammUhrsprung)
                    End If
                Else
                    NeuerPfad = PCD.Part.Path
                End If
            End If

            ' With no base folder, the copy is silently skipped.
            If String.IsNullOrEmpty(NeuerPfad) Then Exit Sub

            ' Path.Combine skips empty parts, so year, month, "", "" yields base\<year>\03 with no
            ' empty levels.
            NeuerPfad = IO.Path.Combine(NeuerPfad, teil1, teil2, teil3, teil4)


            If Not IO.Directory.Exists(NeuerPfad) Then
                ' CreateDirectory creates every missing level of the nested path at once.
                IO.Directory.CreateDirectory(NeuerPfad)
            End If


            ' Dateinamen bestimmen


            Select Case APPSetting.Lauftyp


                Case "Einfachlauf", "Mehrfachlauf"


                    ' Single or multiple run: date__time____CopyOf_ followed by the part name with
                    ' its own extension.
                    NeuerPfad = Path.Combine(NeuerPfad, $"{Dateiname}__{ProgrammStartZeit}____CopyOf_{PCD.Part.Name}")

                Case "Palettenlauf"

                    Dim Erste_Koordinate As String = ""
                    Dim Zweite_Koordinate As String = ""


                    ' The direction is the concatenation of the two direction labels. Only the six
                    ' mixed two-letter pairs are handled; any other text, such as "XX", leaves
                    ' both coordinates empty.
                    Dim PralettenRichtung As String = Lbl_SpannplatzRichtung.Text + Lbl_ReihenRichtung.Text
                    Select Case PralettenRichtung
                        Case "XY"

                            ' The integer division by 1 keeps any fraction out of the coordinate
                            ' text in the file name.
                            Erste_Koordinate = "X" & CStr(ImPP_dX \ 1)
                            Zweite_Koordinate = "Y" & CStr(ImPP_dY \ 1)

                        Case "XZ"

                            Erste_Koordinate = "X" & CStr(ImPP_dX \ 1)
                            Zweite_Koordinate = "Z" & CStr(ImPP_dZ \ 1)

                        Case "YZ"

                            Erste_Koordinate = "Y" & CStr(ImPP_dY \ 1)
                            Zweite_Koordinate = "Z" & CStr(ImPP_dZ \ 1)

                        Case "YX"

                            Erste_Koordinate = "Y" & CStr(ImPP_dY \ 1)
                            Zweite_Koordinate = "X" & CStr(ImPP_dX \ 1)

                        Case "ZX"

                            Erste_Koordinate = "Z" & CStr(ImPP_dZ \ 1)
                            Zweite_Koordinate = "X" & CStr(ImPP_dX \ 1)

                        Case "ZY"

                            Erste_Koordinate = "Z" & CStr(ImPP_dZ \ 1)
                            Zweite_Koordinate = "Y" & CStr(ImPP_dY \ 1)
                    End Select


                    ' Example: direction "XY", offsets 50 and 30, fixture space 3, position
                    ' X120/Y45 gives "____Pattern_XY_50X30_FixtureSpace_3_CurPosition_X120_Y45".
                    Dim Programm_Abruf As String = "____Pattern_" & PralettenRichtung & "_" &
                                                   CStr(APPSetting.SpannplatzRichtungOffset \ 1) & "X" &
                                                   CStr(APPSetting.ReihenRichtungOffset \ 1) & "_FixtureSpace_" &
                                                   CStr(APPSetting.AktuellerLaufPalette) & "_CurPosition_" &
                                                   Erste_Koordinate & "_" & Zweite_Koordinate

                    ' Pallet-run copies always get the extension ".PRG" appended to the base name,
                    ' whatever the source extension is.
                    NeuerPfad = Path.Combine(NeuerPfad, $"{Dateiname}__{ProgrammStartZeit}{Programm_Abruf}____CopyOf_{NurDateiname}.PRG")

            End Select


            ' Side files share the routine's path without its extension, e.g. C:\P\Welle.PRG
            ' becomes C:\P\Welle.MiniRoutines.xml. The copy's side-file name is derived the same
            ' way from the new path, so the copies stay paired with the copied routine.
            Dim OrgineIniFile As String = Path.Combine(Path.GetDirectoryName(ProgrammVerzeichnis),
               Path.GetFileNameWithoutExtension(ProgrammVerzeichnis)) & ".MiniRoutines.xml"

            Dim KopieIniFile As String = Path.Combine(Path.GetDirectoryName(NeuerPfad),
               Path.GetFileNameWithoutExtension(NeuerPfad)) & ".MiniRoutines.xml"


            If File.Exists(ProgrammVerzeichnis) Then
                ' Overwrites an existing file of the same name. A missing routine is skipped
                ' without a message, and the side files are still copied independently.
                File.Copy(ProgrammVerzeichnis, NeuerPfad, True)

            End If

            If File.Exists(OrgineIniFile) Then
                File.Copy(OrgineIniFile, KopieIniFile, True)
            End If


            Dim KopieOrgDataFile As String = Path.Combine(Path.GetDirectoryName(ProgrammVerzeichnis),
              Path.GetFileNameWithoutExtension(ProgrammVerzeichnis)) & ".QdasData.xml"

            Dim KopieNeueDataFile As String = Path.Combine(Path.GetDirectoryName(NeuerPfad),
              Path.GetFileNameWithoutExtension(NeuerPfad)) & ".QdasData.xml"

            If File.Exists(KopieOrgDataFile) Then
                File.Copy(KopieOrgDataFile, KopieNeueDataFile, True)
            End If

        Catch ex1 As UnauthorizedAccessException
            ex = ex1

            ' Only access errors reach the operator. The topmost owner form keeps the box from
            ' opening behind other windows.
            msg = ex.Message

            title = CallingMethod

            MessageBox.Show(New Form() With {.TopMost = True}, msg, title, MessageBoxButtons.OK, MessageBoxIcon.Error)


        Catch ex2 As Exception
            ex = ex2
            ' All other errors are only logged, with their stack trace.
            WriteError(ex.StackTrace, True)


        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the variable grid and the range grid for the current pallet position. It runs only
    ''' after the values have been entered and confirmed.
    ''' </summary>
    Public Sub WerteAnzeigen()
        Try

            If WerteEingegebenUndBestaetigt = False Then Exit Sub

            Dim dgv As DataGridView = dgvMessauftragPalettenlaufVariablenShow

            If LaufvariablenPalettenlauf IsNot Nothing Then
                With dgv
                    .SuspendLayout()
                    .ReadOnly = False
                    ' Setzen des Strings als Text in die Textbox
                    If .Columns.Item("Variablen") Is Nothing Then
                        ' Columns are created once. Setting RowCount to 0 clears leftover rows, so
                        ' the loops below add rows with fresh names.
                        GridPalettenlaufChkVariablenFormatieren()
                        .RowCount = 0
                    End If


                    ' The array is two-dimensional, with pallet position first and variable
                    ' second, so Length counts all elements. For example, 40 elements over 4
                    ' programs gives 10 variables, and the loop runs over indices 0 to 9.
                    Dim AktuelleLaufpositionhloop As Integer = CInt(LaufvariablenPalettenlauf.Length / DefinierteAnzahlDerProgramme - 1)
                    Dim ndexOfVariable As Integer

                    ' Past the last defined program, the value cells are blanked instead. This
                    ' needs the rows to exist already; otherwise the resulting exception is
                    ' logged.
                    If APPSetting.AktuellerLaufPalette <= DefinierteAnzahlDerProgramme Then
                        For ndexOfVariable = 0 To AktuelleLaufpositionhloop

                            ' Rows and variable names are only added when missing; the values are
                            ' rewritten on every call.
                            If ndexOfVariable >= .RowCount Then
                                .Rows.Add()
                                .Rows(ndexOfVariable).Cells("Variablen").Value = PalettenDeklarierteVariablen(ndexOfVariable).Name
                            End If


                            ' AktuellerLaufPalette counts from 1, hence the -1 for the array
                            ' index.
                            Dim Value As String =
                                LaufvariablenPalettenlauf(APPSetting.AktuellerLaufPalette - 1, ndexOfVariable)


                            If Value IsNot Nothing Then
                                .Rows(ndexOfVariable).Cells("VariablenWerte").Value =
                                    Value
                            Else
                                .Rows(ndexOfVariable).Cells("VariablenWerte").Value = ""
                            End If

                        Next
                    Else
                        For ndexOfVariable = 0 To AktuelleLaufpositionhloop
                            .Rows(ndexOfVariable).Cells("VariablenWerte").Value = ""
                        Next
                    End If

                    .ReadOnly = True


                    ' The group is shown only when it has rows and multi-pallet is not in use;
                    ' If(..., False) turns a Nothing from ?. into False.
                    grb_VariablenTabelle.Visible =
                        .RowCount > 0 AndAlso If(MultiPallet?.Use, False) = False

                    .ResumeLayout()
                End With
            End If


            ' The range grid is refreshed even when no run variables exist.
            dgv = dgvMessauftragPalettenlaufBereiche

            With dgv
                .SuspendLayout()
                .ReadOnly = False
                ' Setzen des Strings als Text in die Textbox
                If .Columns.Item("Bereiche") Is Nothing Then
                    GridPalettenlaufChkBereichFormatieren()
                    .RowCount = 0
                End If

                ' One row per checkbox selection entry.
                For indexOfRange As Integer = 0 To AuflistungDerAuswahlDerChckBoxen.Length - 1

                    If indexOfRange >= .RowCount Then
                        .Rows.Add()
                        ' With PalettenDeklarierteBereiche Nothing, the comparison yields Nothing,
                        ' so the row keeps no name instead of throwing.
                        If PalettenDeklarierteBereiche?.Length > indexOfRange Then
                            .Rows(indexOfRange).Cells("Bereiche").Value =
                                PalettenDeklarierteBereiche(indexOfRange).Name
                        End If
                    End If
                    .Rows(indexOfRange).Cells("BereicheWahl").Value =
                        CBool(AuflistungDerAuswahlDerChckBoxen(indexOfRange))
                Next
                .ReadOnly = True

                grb_BereicheTabelle.Visible =
                    .RowCount > 0 AndAlso If(MultiPallet?.Use, False) = False

                .ResumeLayout()

            End With

        Catch ex As Exception
            If Debugger.IsAttached Then Stop
            WriteError(ex.StackTrace, True, True)
        End Try

    End Sub


#End Region
#Region "Event-Subs"


#Region "Sub` (nicht alle ausgestattet)"
#Region "Sub` - dgvMessauftragEinzell"
    Private Sub DgvMessauftragEinzell_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) _
        Handles dgvMessauftragEinzell.RowsRemoved
        Try
            Dim dgv As DataGridView = CType(sender, DataGridView)
            ' Marks the list as changed only for user edits: not while closing or loading, and
            ' only with release granted or no settings password. The rows are then renumbered.
            If APP_WirdGeschlossen = False And ListeWirdGeladen = False _
          AndAlso (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                GeladeneListeGeaendert = True
                ShowDgvRowNumber(dgv, -1)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub


    Private Sub DgvMessauftragEinzell_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) _
        Handles dgvMessauftragEinzell.RowsAdded
        Try
            Dim Text As String
            Dim dgv As DataGridView = CType(sender, DataGridView)

            'Hinweis! Nur wenn dann eine neue Zeile hinzugefügt wird sind diese Änderungen zu registrieren und zu sichern

            If APP_WirdGeschlossen = True Or ListeWirdGeladen = True Then Exit Sub

            'Wird das Geschichte Tool beim Laden der Datei aufgerhufen bedeutet das, das der Iniglobalhandler die alte Datei entladen will, hierdurch kommte es zu unnotigen Warnungen
            If (Freigabe Or APPSetting.EinstellungenPasswort = "") AndAlso
               APPSetting.APP_Open = True Then GeladeneListeGeaendert = True

            ' The uncommitted new-row placeholder gets no number. Other rows get their 1-based
            ' index in both the header and the first cell, e.g. RowIndex 4 shows "5".
            If e.RowIndex <> dgv.NewRowIndex Then
                ' The row index always starts at zero. You assign the incremented row index
                ' to the HeaderCell.Value property as the new row is painted.
                Text = $"{e.RowIndex + 1}"
                dgv.Rows(e.RowIndex).HeaderCell.Value = Text
                dgv.Item(0, e.RowIndex).Value = Text
                ' The header width follows the text plus a 30-pixel margin, so it widens when the
                ' numbers reach more digits, e.g. "10".
                dgv.RowHeadersWidth = TextRenderer.MeasureText(Text, dgv.Font).Width + 30
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub


#End Region
    ''' <summary>
    ''' Resets the form after a single run was interrupted: it closes the routine, waits, clears
    ''' progress and status, runs the configured add-ons and can end the application.
    ''' </summary>
    Private Sub TimerProgrammAngehaltenEinfachlauf_Tick(sender As Object, e As EventArgs) _
        Handles TimerProgrammAngehaltenEinfachlauf.Tick
        Try
            If InvokeRequired Then
                ' The timer is stopped first so the reset runs once per start.
                Invoke(Sub() TimerProgrammAngehaltenEinfachlauf.Stop())
            Else
                Me.TimerProgrammAngehaltenEinfachlauf.Stop()
            End If

            Dim DelCopy As Boolean

            DelCopy = APPSetting.MessungMitLokalerProgrammKopie

            ' In local-copy mode, closing the routine also removes the local copy.
            CloseRoutine(DelCopy)

            ' In jedem Fall warten - KEINE Abfrage der Schleife, da dieses immer ausgeführt wird, auch ohne dass ein Messauftrag erzeugt werden soll
            Thread.Sleep(APPSetting.Zeit_ProgrammEnde) ' Quick and Dirsty-Lösung für das nicht Auswählen eines Messauftrages



            ' The Sleep above blocks this form's thread for Zeit_ProgrammEnde milliseconds before
            ' these updates run.
            ProgrammSchließenMenu.Enabled = False
            Fortschritt = 0

            ' Together with PP_Geöffnet, this marks that no routine is open any more.
            ProgrammVerzeichnis = ""
            PP_Geöffnet = False

            WindowState = APPSetting.curAPP_WindowState

            APPSetting.WirdGemessen = False

            ValueSetzen(PP_Fortschritt, 0)
            StatusText.Text = MessauftragWurdeUnterbrochen
            StatusText.BackColor = Color.LightCoral

            tooStatus.BackColor = Color.LightCoral

            ' The add-ons for closing a part program always run on the form's thread.
            If Me.InvokeRequired Then Me.Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")) Else RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX(96), "After closing part program")


            If APPSetting.MessungMitLokalerProgrammKopie Then

                ' Deletes the file in the default program folder that has the source's base name
                ' plus ".PRG", e.g. source "Welle.prg" gives <default>\Welle.PRG.
                Dim programmQuellePath As String = Path.Combine(APPSetting.ProgrammDefaultPath,
                  Path.GetFileNameWithoutExtension(APPSetting.ProgrammQuelle)) & ".PRG"

                DeletePartProgramAndFiles(programmQuellePath)
            End If

            ' A command-line start ends the application after the reset.
            If GestartetMitCommandZeile = True Then
                Me.Close()
            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub
#End Region

#End Region
#Region "ContextMenü"

    Private Sub Pic_Gruppe_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic_Gruppe.MouseDown
        Try
            ' A left click only opens the image form when a group image is set, and the main form
            ' is hidden in the meantime.
            If Not String.IsNullOrEmpty(BildGruppe) AndAlso e.Button = MouseButtons.Left Then
                Me.Hide()
                FrmAnzeigeBildGruppe.Show()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

    Private Sub Pb_MouseMove(sender As Object, e As MouseEventArgs) Handles Pic_Gruppe.MouseMove
        Try
            ' Only in list view and while the context form is hidden, and only with more than one
            ' row in the multiple-run grid.
            If rbt_AnsichtListe.Checked = True AndAlso FrmContext.Visible = False Then
                ' Alt können nur beim Mehrfachlauf erstellt werden

                If dgvMessauftragMehrfachlauf.RowCount <= 1 Then Exit Sub

                ' Holt Pic_Gruppe aus dem sender (größere Klarheit im Code)
                Dim Pb As PictureBox = CType(sender, PictureBox)
                ' The picture location is converted to screen coordinates, because the context
                ' form is placed on the screen.
                ShowContext(Pic_Gruppe.Parent.PointToScreen(Pic_Gruppe.Location))


                ' EventHandelr entferbnen, damit verhindert wird, dass immer weire neue Context bei Bewegungen entstehen
                RemoveHandler Pb.MouseMove, AddressOf Pb_MouseMove
                ' Removing the handler before adding it keeps exactly one click handler on Lbl1,
                ' however often the context is opened. MouseMove is unhooked above so that further
                ' moves open no new context.
                RemoveHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick
                ' EventHandler hinzufügen (Man kann seinen Eventhandler nur entfernen, wenn er das auch vorher war.)
                AddHandler FrmContext.Lbl1.MouseClick, AddressOf Lbl_MouseClick

                ' weisst LostFokusEvent  dem Parent der PictureBox zu, sofern es sich um den zugrundeliegenden Parent handelt.
                AddHandler Pb.Parent.MouseEnter, AddressOf Control_MouseEnter

            End If


        Catch ex As Exception
            WriteError(ex.StackTrace, True)

        End Try
    End Sub


    Private Sub Lbl_MouseClick(sender As Object, e As EventArgs)
        Try
            ' The label's own position is used below to place the menu.
            Dim lbl As Label = TryCast(sender, Label)

            ' Prüft, ob Argument vom richtigen Typ ist.
            If lbl Is Nothing Then Exit Sub

            ' A new menu is built on every click.
            Dim cms_img As New ContextMenuStrip() With {
                                 .Padding = New Padding(0),
                                .Margin = New Padding(0),
                                .ShowCheckMargin = False,
                                .AutoSize = True
                               }

            ' With an image loaded, all three context entries are offered; without one, only the
            ' first entry.
            If Pic_Gruppe.Image IsNot Nothing Then
                cms_img.Items.AddRange(New ToolStripItem() _
                                  {New ToolStripMenuItem(Lng.Context(1)),
                                   New ToolStripMenuItem(Lng.Context(2)),
                                   New ToolStripMenuItem(Lng.Context(3))})
            Else
                cms_img.Items.Add(New ToolStripMenuItem(Lng.Context(1)))
            End If

            Dim itemFont As New Font("Open Sans", 9.75F, FontStyle.Regular)
            AddHandler cms_img.Closed, Sub()
                                           BeginInvoke(New MethodInvoker(Sub()
                                                                             cms_img.Dispose()
                                                                             itemFont.Dispose()
                                                                         End Sub))
                                       End Sub

            ' EventHandler allen Menüitems zuweisen:
            For Each item As ToolStripMenuItem In cms_img.Items
                item.ForeColor = Color.White
                item.BackColor = Color.FromArgb(19, 46, 53)
                item.Font = itemFont

                ' Every entry shares ImgMenuChoice, which tells the entries apart by the sender;
                ' the enter and leave handlers handle hover styling.
                AddHandler item.Click, AddressOf ImgMenuChoice
                AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

            Next
            ' The menu is placed 10 and 25 pixels from the label's Location, passed to Show as a
            ' position relative to the label.
            cms_img.Location = New Point(lbl.Location.X + 10, lbl.Location.Y + 25)
            cms_img.Show(lbl, cms_img.Location)

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub

#End Region

End Class
