Imports System.IO
Imports Engine

Partial Public Class FrmVariableEinzelUndMehrfachlaufEinrichten

#Region "Globale Klassen"

    ''' <summary>
    ''' Row and column of the grid cell that the selection menu and the keyboard handling act on;
    ''' both hold -1 when a hit test lands outside the cells.
    ''' </summary>
    Public Structure CellAdress
        Dim Row As Integer
        Dim Col As Integer
    End Structure
#End Region

#Region "Globale Variablen"
    ''' <summary>
    ''' Shared by the mouse, key, edit, selection and menu handlers: each handler sets it before the
    ''' next one reads it, and ContextMenuDGV_Click writes into whatever cell it names when a menu
    ''' item is clicked.
    ''' </summary>
    Private CurCell As CellAdress
#End Region


#Region "Main"

    ''' <summary>
    ''' Sets up the dialog when it opens: titles, grid layout, window position and the entries of
    ''' the declared areas and variables. If there is nothing to enter, it closes at once as
    ''' confirmed; otherwise it starts the one-shot timer that may confirm the entries
    ''' automatically.
    ''' </summary>
    Private Sub Frm_ProgrammVariablenEingabe_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            ' The main window stays hidden while this dialog is open; for a single run, FormClosed
            ' shows it again.
            FrmHaupt.Hide()

            ' Starts out unconfirmed, so closing the dialog by any way other than Weiter or the
            ' empty-list shortcut leads to the abort path in FormClosed and
            ' TimerMenuSchliessen_Tick.
            WerteEingegebenUndBestaetigt = False

            ' Once a first entry has been taken over, later openings run invisible, and
            ' TimerEventButtonClick_Tick presses Weiter on its own.
            If APPSetting.ErsteVariablenEingabeUebernommen Then Me.Opacity = 0.0

            'Überschriften der Menüs beschriften
            Select Case APPSetting.Lauftyp
                Case "Mehrfachlauf"
                    ' In VB, + binds tighter than &, so the fixture number is zero-based index +
                    ' 1: EingabenFuerPlatz 0 shows "P1". The row with that index in the main
                    ' window's multi-run grid supplies path and program name.
                    Text = Lng.PalettenlaufWerteDerVariablen(10) & "      " & "P" & APPSetting.EingabenFuerPlatz + 1 & "      " & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(APPSetting.EingabenFuerPlatz).Cells("Pfad_Mehrfach").Value & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(APPSetting.EingabenFuerPlatz).Cells("Programm_Mehrfach").Value
                Case Else
                    Text = Lng.PalettenlaufWerteDerVariablen(10)
            End Select

            'Beschriftung übernehmen Weiterknopf
            butWeiter.Text = Lng.PalettenlaufWerteDerVariablen(2)
            butAbbrechen.Text = Lng.PalettenlaufWerteDerVariablen(3)

            ' Both grids are formatted before their columns are renamed. GridChk... then gives the
            ' columns the names that all later code uses to find cells, so they must run before
            ' EintraegeDarstellen.
            DgvFormat(grt_MessauftragVariablen)
            DgvFormat(grt_MessauftragBereiche)
            GridChkBereichFormatieren()
            GridChkVariablenFormatieren()

            'Positionen des Fensters
            Me.Left = If(APPSetting.APP_Left < 0, 0, APPSetting.APP_Left)
            Me.Top = If(APPSetting.APP_Top < 0, 0, APPSetting.APP_Top)

            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ' Falls back to the program open in PC-DMIS when no part program has been
                    ' assigned yet.
                    If PCD.Part Is Nothing Then PCD.Part = PCD.App.ActivePartProgram
                    VariablenUndEinstellungenEinfachlauf(PCD.Part.FullName, APPSetting.ProgrammQuelle)
                Case "Mehrfachlauf"
                    ' A multi run reads its declarations through the same routine, but from
                    ' ProgrammVerzeichnis instead of the open part program.
                    VariablenUndEinstellungenEinfachlauf(ProgrammVerzeichnis, APPSetting.ProgrammQuelle)
                Case Else
            End Select

            ' With no declared areas and no declared variables there is nothing to ask, so the
            ' dialog closes at once as confirmed and the run goes on.
            If (PalettenDeklarierteBereiche?.Length > 0) Or (PalettenDeklarierteVariablen.Length > 0) Then
                Call EintraegeDarstellen()
            Else
                WerteEingegebenUndBestaetigt = True
                Me.Close()
            End If

            'Weiterknopf an Abbrechen anfügen
            butWeiter.Location = New System.Drawing.Point(butAbbrechen.Location.X - butWeiter.Size.Width - CType(butWeiter.Margin.Right, Integer) * 2 - CType(butWeiter.FlatAppearance.BorderSize, Integer) * 2, butWeiter.Location.Y)
            Me.SuspendLayout()
            Me.ResumeLayout()

            ' The tick handler stops this timer first, so it fires once per opening.
            TimerEventButtonClick.Start()

            butWeiter.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Prepares the areas grid: it renames the designer columns to "Bereiche" and "BereicheWahl"
    ''' and leaves one empty, unchecked placeholder row. The name column gets the grid width minus
    ''' 52, which leaves 50 for the checkbox column and 2 pixels to spare.
    ''' </summary>
    Public Sub GridChkBereichFormatieren()
        Try
            With grt_MessauftragBereiche
                .Columns(0).Name = "Bereiche"
                .Columns(1).Name = "BereicheWahl"
                .Columns("Bereiche").HeaderText = Lng.Menu(24)
                .Columns("BereicheWahl").HeaderText = String.Empty
                ' EintraegeDarstellen later replaces this placeholder row count with the number of
                ' declared areas.
                .RowCount = 1
                .Rows(0).Cells("Bereiche").Value = String.Empty
                .Rows(0).Cells("BereicheWahl").Value = False
                .Columns("Bereiche").Width = .Width - 52
                .Columns("BereicheWahl").Width = 50
            End With
            DgvFormat(grt_MessauftragBereiche)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the variables grid the same way, with the columns "Variablen" and "VariablenWerte".
    ''' The grid is 20 narrower than its group box, and each column gets half of that minus 2: a box
    ''' 620 wide gives a grid of 600 and two columns of 298.
    ''' </summary>
    Public Sub GridChkVariablenFormatieren()
        Try
            With grt_MessauftragVariablen
                .Columns(0).Name = "Variablen"
                .Columns(1).Name = "VariablenWerte"
                .Columns("Variablen").HeaderText = Lng.Menu(26)
                .Columns("VariablenWerte").HeaderText = Lng.Menu(27)
                .RowCount = 1
                .Rows(0).Cells("Variablen").Value = String.Empty
                .Rows(0).Cells("VariablenWerte").Value = String.Empty
                .Width = grb_Variablen.Width - 20
                .Columns("Variablen").Width = CInt((.Width * 50 / 100) - 2)
                .Columns("VariablenWerte").Width = CInt((.Width * 50 / 100) - 2)
            End With
            DgvFormat(grt_MessauftragVariablen)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub 'Erstellung der Gridtabellen
    ''' <summary>
    ''' Confirms the entries. Each variable value goes into LaufvariablenPalettenlauf and into
    ''' section "Values" of LastUsedValues.dat; each area choice goes into section "Areas". Then the
    ''' dialog closes as confirmed, and FormClosed carries on with the run.
    ''' </summary>
    Private Sub ButWeiter_Click(sender As Object, e As EventArgs) Handles butWeiter.Click
        Try
            ' The folder setting is joined to the file name without a separator, so the stored
            ' folder must end with one.
            Dim SpeicherfileName As String = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"

            With grt_MessauftragVariablen 'Einträge Variablen
                ' After the first confirmation, EintraegeDarstellen stops counting an opening as
                ' the first automatic takeover.
                InputAfterFirstInputMenu = True

                DefinierteAnzahlDerProgramme = AnzahlProgramme

                ' One row of values, with column i holding grid row i in display order.
                ReDim LaufvariablenPalettenlauf(0, .RowCount - 1)
                For i = 0 To .RowCount - 1
                    LaufvariablenPalettenlauf(0, i) = .Rows(i).Cells("VariablenWerte").Value
                    Dim Abschnitt As String = "Values"
                    ' The key is the displayed label (the comment, else the name), the same text
                    ' EintraegeDarstellen reads back. Two entries with the same label share one
                    ' key, and the later row's value wins.
                    Dim VariablenName As String = .Rows(i).Cells("Variablen").Value
                    Dim VariablenWert As String = .Rows(i).Cells("VariablenWerte").Value
                    Call IniWrite(Abschnitt, VariablenName, VariablenWert,
                                  SpeicherfileName)

                    .Rows(i).Cells("VariablenWerte").Value = VariablenWert
                    .Rows(i).Cells("Variablen").Value = VariablenName
                Next
            End With

            With grt_MessauftragBereiche 'Einträge Bereiche
                For i = 0 To .RowCount - 1
                    Dim Abschnitt As String = "Areas"
                    Dim BereichsName As String = .Rows(i).Cells("Bereiche").Value
                    ' A checkbox value turned into a string is stored as "True" or "False", and
                    ' read back as that text into the checkbox cell.
                    Dim BereichsWahl As String = .Rows(i).Cells("BereicheWahl").Value
                    Call IniWrite(Abschnitt, BereichsName, BereichsWahl,
                                  SpeicherfileName)
                    .Rows(i).Cells("BereicheWahl").Value = BereichsWahl
                    .Rows(i).Cells("Bereiche").Value = BereichsName
                Next
            End With

            ' The flag must be set before Close, because FormClosed and TimerMenuSchliessen_Tick
            ' read it to choose between starting and cancelling the run.
            WerteEingegebenUndBestaetigt = True
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Turns the area checkboxes into AuflistungDerAuswahlDerChckBoxen, 1 for checked and 0 for
    ''' unchecked, one element per grid row. It runs in both close paths before the entries are
    ''' saved or written into the program.
    ''' </summary>
    Public Sub CheckBoxenBelegung()
        Try
            With grt_MessauftragBereiche 'Zuordnung Auswahl Checkbox
                'Bereiche übernehmen
                For gtBereiches As Integer = 0 To .RowCount - 1
                    Dim aktGTZeile As DataGridViewCheckBoxCell = .Rows(gtBereiches).Cells("BereicheWahl")
                    ' The array grows by one element each pass, so for 3 rows it ends with indices
                    ' 0 to 2.
                    ReDim Preserve AuflistungDerAuswahlDerChckBoxen(gtBereiches)
                    Select Case aktGTZeile.Value
                        Case True
                            AuflistungDerAuswahlDerChckBoxen(gtBereiches) = 1
                        Case False
                            AuflistungDerAuswahlDerChckBoxen(gtBereiches) = 0
                    End Select
                Next
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without setting WerteEingegebenUndBestaetigt, so the run is cancelled in FormClosed
    ''' or in TimerMenuSchliessen_Tick.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles butAbbrechen.Click
        Try
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Fills both grids from the program's declared areas and variables. Each entry takes its first
    ''' value from the last-used file, from the values set earlier, or from the start-reset rules.
    ''' Afterwards it resizes the columns to fit the content.
    ''' </summary>
    Private Sub EintraegeDarstellen()
        Try
            Dim AnzahlDerBereiche As Integer = PalettenDeklarierteBereiche.Length
            ' Without areas, the variables group spans both layout columns and takes the whole
            ' width.
            If AnzahlDerBereiche > 0 Then
                grb_Bereiche.Visible = True
                TlpSingleMulti.SetColumnSpan(grb_Variablen, 1)
            Else
                grb_Bereiche.Visible = False
                TlpSingleMulti.SetColumnSpan(grb_Variablen, 2)
            End If
            ' An Integer used as a condition is True for any value other than 0, so this runs for
            ' one area or more.
            If AnzahlDerBereiche Then
                With grt_MessauftragBereiche
                    .RowCount = AnzahlDerBereiche

                    For i = 0 To AnzahlDerBereiche - 1
                        Dim RowIndex As Integer = i + 1
                        Dim RowIndexName As String = RowIndex.ToString
                        ' Row headers are numbered from 1: the area with index 0 shows "1".
                        .Rows(i).HeaderCell.Value = RowIndexName

                        ' The header gets at least the text width plus 35, and only grows, so a
                        ' row numbered 10 can widen it but a later shorter number does not shrink
                        ' it.
                        Dim textSize As Size = TextRenderer.MeasureText(RowIndexName, .Font)
                        If .RowHeadersWidth < textSize.Width + 35 Then .RowHeadersWidth = textSize.Width + 35

                        Dim rowName As String = String.Empty
                        ' An empty or missing comment falls back to the declared name. The text
                        ' chosen here is also the INI key for the area.
                        Select Case PalettenDeklarierteBereiche(i).Kommentar
                            Case "", Nothing, String.Empty
                                rowName = PalettenDeklarierteBereiche(i).Name
                            Case Else
                                rowName = PalettenDeklarierteBereiche(i).Kommentar
                        End Select
                        .Rows(i).Cells("Bereiche").Value = rowName

                        'Falls noch kein Eintrag vorhanden ist wird ein Eintrag erstellt
                        If GesetztBereiche.Count <= i Then GesetztBereiche.Add(CStr(True))

                        'Feststellen ob beim Start genullt werden soll
                        Dim WertAusIni As String = ""
                        If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen Then
                            ' Reads the last-used choice from section "Areas" only for areas that
                            ' are not reset at start, and only when a value is found.
                            If Not PalettenDeklarierteBereiche(i).BeimStartNullen Then
                                Dim Section As String = "Areas"
                                Dim Item As String = grt_MessauftragBereiche.Rows(i).Cells("Bereiche").Value.ToString
                                Dim [Default] As String = ""
                                Dim LastStep As String = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"
                                WertAusIni = IniRead(Section, Item, [Default], LastStep)
                                If Not WertAusIni = "" Then .Rows(i).Cells("BereicheWahl").Value = WertAusIni
                            End If
                        End If

                        ' GesetztBereiche was padded with "True" up to this row, so this branch
                        ' runs for every row, and both of its cases set the checkbox. A value read
                        ' from the INI file above is put back afterwards.
                        If i <= GesetztBereiche.Count Then
                            ' True only before the first confirmation in this session, and only
                            ' when automatic takeover is switched on.
                            Select Case Not InputAfterFirstInputMenu And APPSetting.LetzteVariablenAutomatischUebernehmen
                                Case True
                                    Select Case PalettenDeklarierteBereiche(i).BeimStartNullen
                                        Case True

                                            ' An area declared as reset at start is always shown
                                            ' unchecked, whatever was chosen before.
                                            .Rows(i).Cells("BereicheWahl").Value = False

                                        Case Else

                                            ' An earlier value of "0" or False leaves the box
                                            ' unchecked; any other value, including the "True"
                                            ' used for padding, checks it.
                                            Select Case GesetztBereiche(i)
                                                Case "0", False
                                                    .Rows(i).Cells("BereicheWahl").Value = False
                                                Case Else
                                                    .Rows(i).Cells("BereicheWahl").Value = True
                                            End Select
                                    End Select

                                Case False

                                    Select Case PalettenDeklarierteBereiche(i).BeimStartNullen
                                        Case True
                                            .Rows(i).Cells("BereicheWahl").Value = False
                                        Case Else

                                            Select Case GesetztBereiche(i)
                                                Case "0", False

                                                    .Rows(i).Cells("BereicheWahl").Value = False

                                                Case Else

                                                    .Rows(i).Cells("BereicheWahl").Value = True
                                            End Select
                                    End Select
                            End Select
                        Else
                            .Rows(i).Cells("BereicheWahl").Value = True
                        End If
                        If Not WertAusIni = "" Then .Rows(i).Cells("BereicheWahl").Value = WertAusIni

                    Next
                    Try
                        ' Exceptions from the height change are ignored, so a failed resize does
                        ' not stop filling the variables.
                        If PalettenDeklarierteBereiche.Length Then .Height = grb_Bereiche.Height - 30
                    Catch
                    End Try

                End With
                ' Unfrozen, so the area name column fills the width left over after the checkbox
                ' column.
                ChangeDgvWidth(grt_MessauftragBereiche, False)
            End If

            ' The group is hidden when no variables are declared.
            Dim AnzahlDerVariablen As Integer = PalettenDeklarierteVariablen.Length
            grb_VariablenTabelle.Visible = AnzahlDerVariablen > 0

            If AnzahlDerVariablen Then
                With grt_MessauftragVariablen
                    .RowCount = AnzahlDerVariablen
                    ' With the two designer columns the outer loop runs once, with n = 0, so
                    ' GesetztVariablen is read from column 0.
                    For n = 0 To .ColumnCount - 2
                        For i = 0 To AnzahlDerVariablen - 1
                            Dim RowIndex As Integer = i + 1
                            Dim RowIndexName As String = RowIndex.ToString
                            .Rows(i).HeaderCell.Value = RowIndexName

                            Dim textSize As Size = TextRenderer.MeasureText(RowIndexName, .Font)
                            If .RowHeadersWidth < textSize.Width + 35 Then .RowHeadersWidth = textSize.Width + 35

                            Dim rowName As String = String.Empty
                            Select Case PalettenDeklarierteVariablen(i).Kommentar
                                Case "", Nothing, String.Empty
                                    rowName = PalettenDeklarierteVariablen(i).Name
                                Case Else
                                    rowName = PalettenDeklarierteVariablen(i).Kommentar
                            End Select
                            .Rows(i).Cells("Variablen").Value = rowName
                            With .Rows(i).Cells("VariablenWerte")
                                .Value = String.Empty

                                'Werte aus der Inidatei eintragen
                                If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen Then
                                    Dim WertAusIni As String = ""
                                    Dim section As String
                                    Dim item As String
                                    Dim default_ As String
                                    Dim lastStep As String
                                    ' Same rule as for areas: true only on the first, automatic
                                    ' takeover of the session.
                                    Dim CheckAutomatischeUebername As Boolean = Not InputAfterFirstInputMenu And APPSetting.LetzteVariablenAutomatischUebernehmen
                                    Select Case CheckAutomatischeUebername
                                        Case True

                                            ' On automatic takeover, a variable that is reset at
                                            ' start keeps its empty value instead of the last-used
                                            ' one.
                                            If PalettenDeklarierteVariablen(i).BeimStartNullen = False Then
                                                section = "Values"
                                                item = grt_MessauftragVariablen.Rows(i).Cells("Variablen").Value.ToString
                                                default_ = ""
                                                lastStep = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"
                                                WertAusIni = IniRead(section, item, default_, lastStep)
                                            End If
                                        Case Else

                                            ' Opened by hand or after a confirmation, the
                                            ' last-used value is offered even for variables that
                                            ' are reset at start.
                                            section = "Values"
                                            item = grt_MessauftragVariablen.Rows(i).Cells("Variablen").Value.ToString
                                            default_ = ""
                                            lastStep = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"

                                            WertAusIni = IniRead(section, item, default_, lastStep)
                                    End Select
                                    ' A key that is missing or empty in the INI file leaves the
                                    ' cell empty.
                                    If Not WertAusIni = "" Then .Value = WertAusIni
                                ElseIf i <= MdlDeclarations.AnzahlDerVariablen - 1 Then
                                    ' Without the INI setting, values come from GesetztVariablen,
                                    ' but only for indices below
                                    ' MdlDeclarations.AnzahlDerVariablen. Variables reset at start
                                    ' stay empty.
                                    If GesetztVariablen IsNot Nothing Then
                                        Select Case PalettenDeklarierteVariablen(i).BeimStartNullen
                                            Case True
                                                .Value = ""
                                            Case Else

                                                .Value = GesetztVariablen(i, n)

                                        End Select

                                    Else
                                        .Value = ""
                                    End If
                                Else
                                    .Value = ""
                                End If

                                ' A cell with a preset list gets a darker background, marking it
                                ' as one filled from the menu and not by typing.
                                If Not PalettenDeklarierteVariablen(i).VorauswahlString = "" Then
                                    .Style.BackColor = Color.FromArgb(63, 83, 90)
                                End If
                            End With
                        Next
                    Next

                    Try
                        If PalettenDeklarierteVariablen.Length Then .Height = grb_Variablen.Height - 30
                    Catch
                    End Try
                    .ClearSelection()
                    ' Starts on the value cell of the first variable, because the label column is
                    ' never edited.
                    .CurrentCell = .Rows(0).Cells(1)
                End With
                ' Frozen, so the label column stays in view when the values are scrolled sideways.
                ChangeDgvWidth(grt_MessauftragVariablen, True)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once after loading. With automatic takeover on, the first opening only sets the flag
    ''' and waits for the operator. Every later opening, which Load made invisible, presses Weiter
    ''' by itself.
    ''' </summary>
    Private Sub TimerEventButtonClick_Tick(sender As Object, e As EventArgs) Handles TimerEventButtonClick.Tick
        Try
            TimerEventButtonClick.Stop()
            If APPSetting.LetzteVariablenAutomatischUebernehmen Then
                If APPSetting.ErsteVariablenEingabeUebernommen Then butWeiter.PerformClick()
                APPSetting.ErsteVariablenEingabeUebernommen = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#End Region

#Region "Funktionen"
    ''' <summary>
    ''' A click on the value column opens the selection menu. A hit outside the cells gives column
    ''' -1 and opens nothing.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_MouseDown(sender As Object, e As MouseEventArgs) Handles grt_MessauftragVariablen.MouseDown
        Try
            Dim senderGrid As DataGridView = grt_MessauftragVariablen
            Dim hti As DataGridView.HitTestInfo = Nothing

            hti = senderGrid.HitTest(e.Location.X, e.Location.Y)
            CurCell.Row = hti.RowIndex
            CurCell.Col = hti.ColumnIndex

            If CurCell.Col > 0 Then
                CreateContextMenu(sender, e)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Click handler of each menu item. The item's text is written into the cell in CurCell; the
    ''' item whose text is the clear label empties the cell.
    ''' </summary>
    Private Sub ContextMenuDGV_Click(sender As Object, e As EventArgs)
        Try
            With grt_MessauftragVariablen
                If sender.ToString = Lng.PalettenlaufWerteDerVariablen(13) Then
                    .Rows(CurCell.Row).Cells(CurCell.Col).Value = ""
                Else
                    .Rows(CurCell.Row).Cells(CurCell.Col).Value = sender.ToString
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Builds and shows the menu for a mouse click on a value cell. It returns False when no
    ''' variables are declared. Label cells only make the grid read-only. For a cell with a preset
    ''' list, the grid turns read-only, so a value can come only from the menu.
    ''' </summary>
    Private Function CreateContextMenu(sender As Object, e As MouseEventArgs) As Boolean

        Try
            ' With no declared variables, or none at all, there is nothing to offer, and the menu
            ' is not built.
            If Not PalettenDeklarierteVariablen?.Length > 0 Then Return False
            Dim hti As DataGridView.HitTestInfo = Nothing
            With grt_MessauftragVariablen
                Dim senderGrid As DataGridView = grt_MessauftragVariablen

                hti = senderGrid.HitTest(e.Location.X, e.Location.Y)
                CurCell.Row = hti.RowIndex
                CurCell.Col = hti.ColumnIndex

                If hti.Type = DataGridViewHitTestType.Cell Then
                    Dim Cell As DataGridViewCell = senderGrid.Rows(CurCell.Row).Cells(CurCell.Col)
                    senderGrid.ClearSelection()
                    senderGrid.Refresh()
                    Cell.Selected = True

                    Select Case CurCell.Col
                        Case 0
                            senderGrid.ReadOnly = True
                        Case Else
                            senderGrid.ReadOnly = False

                            Select Case e.Button

                                ' Both mouse buttons open the menu; the items are rebuilt on every
                                ' click, so the menu always matches the row that was hit.
                                Case MouseButtons.Right, MouseButtons.Left

                                    taskmenu.Items.Clear()

                                    If Not PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString = "" Then

                                        senderGrid.ReadOnly = True

                                        ' The clear entry is offered only when the cell already
                                        ' holds a value.
                                        If senderGrid.Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                            Dim item As ToolStripMenuItem
                                            item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                                .BackColor = Color.FromArgb(19, 46, 53),
                                                .ForeColor = Color.White
                                            }
                                            AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                            AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                                            AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                            taskmenu.Items.Add(item)
                                        End If
                                        senderGrid.ReadOnly = PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> ""

                                        ' The preset text holds the choices separated by "|":
                                        ' "A|B|C" gives three menu items in that order.
                                        Dim ListeDerAuswahl() As String = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")
                                        For i = 0 To ListeDerAuswahl.Count - 1
                                            Dim item As ToolStripMenuItem
                                            item = New ToolStripMenuItem(ListeDerAuswahl(i)) With {
                                                .BackColor = Color.FromArgb(19, 46, 53),
                                                .ForeColor = Color.White}
                                            AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                            AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                                            AddHandler item.MouseLeave, AddressOf Menu_MouseLeave
                                            taskmenu.Items.Add(item)

                                            ' The choice that matches the current value is checked
                                            ' and selected. If the cell is empty, the first choice
                                            ' is selected instead.
                                            If senderGrid.Rows(CurCell.Row).Cells(CurCell.Col).Value = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(i) Then
                                                item.Checked = True
                                                item.Select()
                                            End If

                                            If senderGrid.Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString = "" And i = 0 Then
                                                item.Select()
                                            End If
                                        Next
                                    End If

                                    ' The menu opens at the mouse position within the grid.
                                    taskmenu.Show(grt_MessauftragVariablen, e.Location)
                            End Select

                    End Select
                End If

            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' After a typed edit, CurCell is taken from the current cell and checked against the grid
    ''' bounds before the menu is opened at that cell.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grt_MessauftragVariablen.CellEndEdit
        Try
            Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
            CurCell.Row = senderGrid.CurrentCell.RowIndex
            CurCell.Col = senderGrid.CurrentCell.ColumnIndex
            If CurCell.Row > -1 AndAlso CurCell.Col > -1 Then
                If (CurCell.Row < senderGrid.Rows.Count) And (CurCell.Col < senderGrid.Columns.Count) Then
                    CreateContextAfterKeyPress(sender)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps CurCell in step with keyboard moves. Arrow keys store the cell the grid is about to
    ''' move to; Tab is handled here; Enter opens the menu at the current cell.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_KeyDown(sender As Object, e As KeyEventArgs) Handles grt_MessauftragVariablen.KeyDown
        Try
            Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)
            Select Case e.KeyValue
                Case Keys.Enter
                    CurCell.Row = senderGrid.CurrentCell.RowIndex
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex
                Case Keys.Down
                    CurCell.Row = senderGrid.CurrentCell.RowIndex + 1
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex
                Case Keys.Left
                    CurCell.Row = senderGrid.CurrentCell.RowIndex
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex - 1
                Case Keys.Up
                    CurCell.Row = senderGrid.CurrentCell.RowIndex - 1
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex
                Case Keys.Right
                    CurCell.Row = senderGrid.CurrentCell.RowIndex
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex + 1
                Case Keys.Tab

                    CurCell.Row = senderGrid.CurrentCell.RowIndex
                    CurCell.Col = senderGrid.CurrentCell.ColumnIndex
            End Select

            ' With two columns on row 2 of 5: from the last column, Tab gives row 3, column 0,
            ' which SelectionChanged moves to column 1. On the last row it wraps to row 0, column
            ' 0. From column 0 it goes one row down; on the last row it wraps to row 0, column 1.
            If e.KeyValue = Keys.Tab Then
                If CurCell.Col = senderGrid.Columns.Count - 1 Then
                    Select Case CurCell.Col
                        Case 0
                            CurCell.Col = 0
                        Case Else
                            CurCell.Col -= 1
                    End Select
                    Select Case CurCell.Row
                        Case senderGrid.Rows.Count - 1
                            CurCell.Row = 0
                            CurCell.Col = 0
                        Case Else
                            CurCell.Row += 1
                    End Select
                Else
                    Select Case CurCell.Col
                        Case 0
                            CurCell.Col = 0
                        Case Else
                            CurCell.Col -= 1
                    End Select
                    Select Case CurCell.Row
                        Case senderGrid.Rows.Count - 1
                            CurCell.Row = 0
                            CurCell.Col += 1
                        Case Else
                            CurCell.Row += 1
                    End Select
                End If
                senderGrid.ClearSelection()
                ' Setting CurrentCell raises SelectionChanged, which moves a label-column target
                ' onto the value column.
                senderGrid.CurrentCell = senderGrid.Rows(CurCell.Row).Cells(CurCell.Col)
            End If

            If e.KeyValue = Keys.Enter Then
                If CurCell.Row > -1 AndAlso CurCell.Col > -1 Then
                    If (CurCell.Row < senderGrid.Rows.Count) And (CurCell.Col < senderGrid.Columns.Count) Then
                        CreateContextAfterKeyPress(sender)
                    End If
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Keyboard version of CreateContextMenu: the same items, but the menu is placed at the current
    ''' cell and not at a mouse position.
    ''' </summary>
    Private Function CreateContextAfterKeyPress(sender As Object) As Boolean

        Try
            If Not PalettenDeklarierteVariablen?.Length > 0 Then Return False

            With grt_MessauftragVariablen
                If CurCell.Row > -1 And CurCell.Col > -1 Then
                    Dim Cell As DataGridViewCell = .Rows(CurCell.Row).Cells(CurCell.Col)
                    .ClearSelection()
                    Cell.Selected = True

                    Select Case CurCell.Col
                        Case 0
                            .ReadOnly = True
                        Case Else
                            taskmenu.Items.Clear()

                            ' A preset list turns the grid read-only and adds the clear entry and
                            ' the choices. Without one, the menu is shown with no items.
                            If Not PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString = "" Then

                                .ReadOnly = True

                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                    Dim item As ToolStripMenuItem
                                    item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                        .BackColor = Color.FromArgb(19, 46, 53),
                                        .ForeColor = Color.White}
                                    AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(item)
                                End If

                                Dim ListeDerAuswahl() As String = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")
                                For i = 0 To ListeDerAuswahl.Count - 1
                                    Dim item As ToolStripMenuItem
                                    item = New ToolStripMenuItem(ListeDerAuswahl(i)) With {
                                        .BackColor = Color.FromArgb(19, 46, 53),
                                        .ForeColor = Color.White}
                                    AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler item.MouseEnter, AddressOf Menu_MouseEnter
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(item)

                                    If .Rows(CurCell.Row).Cells(CurCell.Col).Value = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(i) Then
                                        item.Checked = True
                                        item.Select()
                                    End If

                                    If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString = "" And i = 0 Then
                                        item.Select()
                                    End If
                                Next
                            End If

                            ' The position is the sum of the widths of columns 0 to Col and the
                            ' heights of rows 0 to Row. With widths 120 and 200 and rows 50 high,
                            ' the cell at row 2, column 1 gives X 320, Y 150.
                            Dim menuPoint As New PCDMIS_OI.Position_
                            For tmpCol = 0 To CurCell.Col
                                menuPoint.X += .Columns(tmpCol).Width
                            Next

                            For tmpRow = 0 To CurCell.Row
                                menuPoint.Y += .Rows(tmpRow).Height
                            Next

                            taskmenu.Show(grt_MessauftragVariablen, menuPoint.X, menuPoint.Y)
                    End Select
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keeps the cursor off the label column and sets read-only for each row.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_SelectionChanged(sender As Object, e As EventArgs) Handles grt_MessauftragVariablen.SelectionChanged
        Try
            Dim senderGrid As DataGridView = DirectCast(sender, DataGridView)

            ' A hit outside the rows leaves no current cell.
            If CurCell.Row = -1 Then
                senderGrid.CurrentCell = Nothing
            End If
            If Not senderGrid.CurrentCell Is Nothing Then
                If senderGrid.CurrentCell.ColumnIndex = 0 Then
                    senderGrid.CurrentCell = senderGrid.Item(1, senderGrid.CurrentCell.RowIndex)
                    senderGrid.ReadOnly = True
                ElseIf PalettenDeklarierteVariablen?.Length > 0 Then
                    ' Rows with a preset list can only be filled from the menu; the others can be
                    ' typed into.
                    senderGrid.ReadOnly = PalettenDeklarierteVariablen(senderGrid.CurrentCell.RowIndex).VorauswahlString <> ""
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Fixes each column at its content width plus padding: 20 for the first, 3 for the others, so
    ''' a first column measured at 140 becomes 160. Then the first column is either frozen or set to
    ''' fill the rest. Exceptions are ignored.
    ''' </summary>
    Private Sub ChangeDgvWidth(dgv As DataGridView, froze As Boolean)
        Try
            For i As Integer = 0 To dgv.Columns.Count - 1
                ' Switching to AllCells makes the grid compute the content width, which is read,
                ' and the column is then fixed at that width.
                dgv.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Dim width As Integer = dgv.Columns(i).Width
                dgv.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                If i = 0 Then
                    dgv.Columns(i).Width = width + 20
                Else
                    dgv.Columns(i).Width = width + 3
                End If

            Next

            Select Case froze
                Case True
                    dgv.Columns(0).Frozen = True
                Case False
                    dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Formeigenschaften"

    ''' <summary>
    ''' Enabled from FormClosed for a single run, so this work runs after the dialog has closed.
    ''' When confirmed, it saves the entries, writes them into the program and starts it. Otherwise
    ''' it cancels the run and sets the main window's timer.
    ''' </summary>
    Private Sub TimerMenuSchliessen_Tick(sender As Object, e As EventArgs) Handles TimerMenuSchliessen.Tick
        Try
            TimerMenuSchliessen.Enabled = False

            If WerteEingegebenUndBestaetigt Then

                CheckBoxenBelegung()
                ' The entries are saved next to the program source with the extension changed:
                ' "Teil.prg" becomes "Teil.val".
                LetzteEingabenSpeichern(Path.ChangeExtension(APPSetting.ProgrammQuelle, ".val"))
                VariablenImProgrammErsetzen()
                ' Both run types write the run type and barcode variables; only a multi run also
                ' writes the variables into the program.
                Select Case APPSetting.Lauftyp

                    Case "Einfachlauf"
                        LaufTypUndBarcodeStringVariableschreiben()
                    Case "Mehrfachlauf"
                        LaufTypUndBarcodeStringVariableschreiben()
                        VariableInsProgrammSchreiben()

                    Case Else

                End Select

                FrmHaupt.ProgrammStart()
            Else
                Call Programmabbruch()
                LaufStatusFarbeEinschalten()
                FrmHaupt.TimerSetzen(FrmHaupt.TimerProgrammAngehalten, True)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' A single run shows the main window again and hands the rest to TimerMenuSchliessen. A
    ''' confirmed multi run saves the entries and copies them to a fixture file; an unconfirmed one
    ''' is cancelled.
    ''' </summary>
    Private Sub Frm_ProgrammVariablenEingabe_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    FrmHaupt.Show()
                    TimerMenuSchliessen.Enabled = True
                Case "Mehrfachlauf"

                    If WerteEingegebenUndBestaetigt Then

                        CheckBoxenBelegung()
                        Dim DateiName As String = ProgrammVerzeichnis

                        Dim DateiNameProgrammKopie As String = Path.GetDirectoryName(DateiName)
                        Dim ProgrammNameOhneEndung As String = Path.GetFileNameWithoutExtension(DateiName)


                        Dim Ursprungsdatei As String = Path.ChangeExtension(APPSetting.ProgrammQuelle, ".val")
                        ' The zero-based fixture index is appended. For "Teil.prg" and
                        ' EingabenFuerPlatz 2, shown in the title as P3, the file becomes
                        ' "Teil_2.val" in the program's folder.
                        Dim ZieldateiUrsprung As String = $"{Path.Combine(DateiNameProgrammKopie, ProgrammNameOhneEndung)}_{APPSetting.EingabenFuerPlatz}.val"
                        ' With a local program copy, the fixture file goes into the default
                        ' program folder instead.
                        If APPSetting.MessungMitLokalerProgrammKopie Then
                            Dim CopyFolder As String = APPSetting.ProgrammDefaultPath
                            ZieldateiUrsprung = $"{Path.Combine(CopyFolder, ProgrammNameOhneEndung)}_{APPSetting.EingabenFuerPlatz}.val"
                        End If

                        LetzteEingabenSpeichern(Ursprungsdatei)

                        ' File.Copy with True overwrites an older fixture file. If nothing was
                        ' saved, no copy is made.
                        If File.Exists(Ursprungsdatei) Then _
                            File.Copy(Ursprungsdatei, ZieldateiUrsprung, True)
                    Else
                        Call Programmabbruch()
                        LaufStatusFarbeEinschalten()
                    End If
                Case Else
            End Select
        Catch ex As UnauthorizedAccessException
            ' A write or copy that is refused by access rights is shown to the operator and not
            ' written to the error log.
            MessageBox.Show(ex.Message, $"{Application.ProductName} {AppVersion}", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The hover colour of the menu items is set here and reset in Menu_MouseLeave; both handlers
    ''' are attached to every item when the menu is built.
    ''' </summary>
    Private Sub Menu_MouseEnter(sender As Object, e As EventArgs)
        CType(sender, ToolStripMenuItem).ForeColor = AdjustColor(Color.White, Nothing, Nothing)
    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        CType(sender, ToolStripMenuItem).ForeColor = AdjustColor(Color.Black, Nothing, Nothing)
    End Sub
#End Region

#Region "Tabelleneigenschaften"

#End Region

#Region "Formdesign"
    ''' <summary>
    ''' Turns on double buffering at the first paint to reduce flicker on later repaints of the
    ''' form.
    ''' </summary>
    Private Sub FrmVariableEinzelUndMehrfachlaufEinrichten_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint
        Me.DoubleBuffered = True
    End Sub

#End Region

#Region "Letzte Eingaben"
    ''' <summary>
    ''' Writes the entries of both grids into valFile in the layout ValDateiLesen reads back: one
    ''' clamping place, each area as 1 (checked) or 0, and each variable value under Value{n}_0.
    ''' Only the rows of declared areas and variables count, not the empty placeholder row.
    ''' </summary>
    Private Sub LetzteEingabenSpeichern(valFile As String)
        Try
            Dim areaCount As Integer = Math.Min(If(PalettenDeklarierteBereiche Is Nothing, 0, PalettenDeklarierteBereiche.Length), grt_MessauftragBereiche.RowCount)
            Dim valueCount As Integer = Math.Min(If(PalettenDeklarierteVariablen Is Nothing, 0, PalettenDeklarierteVariablen.Length), grt_MessauftragVariablen.RowCount)

            IniWrite("File settings", "Number of clamping places", "1", valFile)
            IniWrite("File settings", "Number of areas", CStr(areaCount), valFile)
            IniWrite("File settings", "Number of values", CStr(valueCount), valFile)

            For i As Integer = 0 To areaCount - 1
                Dim chk As Boolean = CBool(If(grt_MessauftragBereiche.Rows(i).Cells("BereicheWahl").Value, False))
                IniWrite("Areas settings", "Area" & i, If(chk, "1", "0"), valFile)
            Next

            For i As Integer = 0 To valueCount - 1
                IniWrite("Values settings", "Value" & i & "_0", CStr(grt_MessauftragVariablen.Rows(i).Cells("VariablenWerte").Value), valFile)
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

End Class
