' Collects values for the variables and area check boxes that the part program declares before a
' run, in "Einfachlauf" or "Mehrfachlauf" mode, and passes them on to the run. On load the form
' reads the declarations in PalettenDeklarierteVariablen and PalettenDeklarierteBereiche and fills
' two grids, prefilled from LastUsedValues.dat or from earlier inputs. If nothing is declared, the
' form closes at once without asking. Variables that have a VorauswahlString can only be filled
' from a context menu, which opens on a mouse click, on Enter or at the end of an edit; CurCell
' carries the target cell between these handlers. Confirming stores the values, sets
' WerteEingegebenUndBestaetigt and closes the form. FormClosed then either copies a per-index .val
' file (Mehrfachlauf) or shows FrmHaupt again and enables TimerMenuSchliessen, whose tick applies
' the values and then starts or aborts the program.
Imports System.IO

Public Class FrmVariableEinzelUndMehrfachlaufEinrichten
    Public Sub New()
        InitializeComponent()
    End Sub
#Region "Felder"
    ''' <summary>
    ''' Cell that the mouse, keyboard and end-of-edit handlers last targeted. ContextMenuDGV_Click
    ''' writes into whatever cell this names, so it must still point at the cell the menu was opened
    ''' for when an item is clicked. Hit tests outside any cell leave -1 in Row and/or Col.
    ''' </summary>
    Private CurCell As CellAdress
#End Region
#Region "Eigene Ereignisse"
#Region "Controls Felder"
    ''' <summary>
    ''' Hides FrmHaupt and resets WerteEingegebenUndBestaetigt to False, so closing by any route
    ''' other than confirming is treated as a cancel by FormClosed and TimerMenuSchliessen_Tick.
    ''' </summary>
    Private Sub Frm_ProgrammVariablenEingabe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FrmHaupt.Hide()
            WerteEingegebenUndBestaetigt = False
            ' On openings after the first automatic take-over, the form stays invisible while
            ' TimerEventButtonClick confirms it by itself.
            If APPSetting.ErsteVariablenEingabeUebernommen = True Then Me.Opacity = 0
            Select Case APPSetting.Lauftyp
                Case "Mehrfachlauf"
                    ' In Mehrfachlauf the title shows the one-based number of the row
                    ' EingabenFuerPlatz, followed by the path and program cells of that row in
                    ' FrmHaupt's multi-run grid. For example, index 0 shows as "P1".
                    Me.Text = Lng.PalettenlaufWerteDerVariablen(10) & "      P" & (APPSetting.EingabenFuerPlatz + 1) & "      " & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(APPSetting.EingabenFuerPlatz).Cells("Pfad_Mehrfach").Value & FrmHaupt.dgvMessauftragMehrfachlauf.Rows(APPSetting.EingabenFuerPlatz).Cells("Programm_Mehrfach").Value
                Case Else ' Einfachlauf
                    Me.Text = Lng.PalettenlaufWerteDerVariablen(10)
            End Select
            butWeiter.Text = Lng.PalettenlaufWerteDerVariablen(2)
            butAbbrechen.Text = Lng.PalettenlaufWerteDerVariablen(3)
            Dim ret = grt_MessauftragVariablen.DgvFormat()
            ret = grt_MessauftragBereiche.DgvFormat
            GridChkBereichFormatieren()
            GridChkVariablenFormatieren()
            ' Restores the saved window position and clamps negative coordinates to 0, so the form
            ' never starts off the left or top edge of the screen.
            Me.Left = If(APPSetting.APP_Left < 0, 0, APPSetting.APP_Left)
            Me.Top = If(APPSetting.APP_Top < 0, 0, APPSetting.APP_Top)
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    ' Falls back to the active part program of PCD.App when no part is set yet;
                    ' VariablenUndEinstellungenEinfachlauf needs its FullName to read the
                    ' declarations.
                    If PCD.Part Is Nothing Then PCD.Part = PCD.App.ActivePartProgram
                    VariablenUndEinstellungenEinfachlauf(PCD.Part.FullName, APPSetting.ProgrammQuelle)
                Case "Mehrfachlauf"
                    ' Mehrfachlauf reads the declarations from ProgrammVerzeichnis instead of the
                    ' open part program.
                    VariablenUndEinstellungenEinfachlauf(ProgrammVerzeichnis, APPSetting.ProgrammQuelle)
            End Select
            ' If PalettenDeklarierteBereiche is Nothing, the ?. test yields Nothing, which OrElse
            ' treats as False, so only the variable count decides. With nothing declared the form
            ' marks itself confirmed and closes, which runs the confirmed path in FormClosed.
            If PalettenDeklarierteBereiche?.Length > 0 OrElse PalettenDeklarierteVariablen.Length > 0 Then
                EintraegeDarstellen()
            Else
                WerteEingegebenUndBestaetigt = True
                Me.Close()
            End If
            ' Places butWeiter just left of butAbbrechen. For example, with butAbbrechen at X 400,
            ' a width of 100, a right margin of 3 and a border of 1, X = 400 - 100 - 6 - 2 = 292.
            butWeiter.Location = New Point(butAbbrechen.Location.X - butWeiter.Size.Width - butWeiter.Margin.Right * 2 - (butWeiter.FlatAppearance.BorderSize * 2), butWeiter.Location.Y)
            ' The empty Suspend/Resume pair forces one layout pass after the button move and the
            ' grid changes above.
            SuspendLayout()
            ResumeLayout()
            ' The tick runs after Load has returned, so any automatic click on butWeiter happens
            ' on a fully shown form.
            TimerEventButtonClick.Start()
            butWeiter.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    '####################################### Programmeigene Funktionen #######################################
    Public Sub GridChkBereichFormatieren()
        ' Names the two area columns so that all later code can index them by name. It also leaves
        ' a single empty placeholder row, which EintraegeDarstellen replaces with one row per
        ' declared area.
        Try
            With grt_MessauftragBereiche
                .Columns(0).Name = "Bereiche"
                .Columns(1).Name = "BereicheWahl"
                .Columns("Bereiche").HeaderText = Lng.Menu(24)
                .Columns("BereicheWahl").HeaderText = ""
                ' The placeholder row starts with an empty text and an unticked box.
                .RowCount = 1
                .Rows(0).Cells("Bereiche").Value = ""
                .Rows(0).Cells("BereicheWahl").Value = False
                ' The check box column is fixed at 50 and the text column takes the rest. For
                ' example, a grid 300 wide gives 248 + 50, leaving 2 for the border.
                .Columns("Bereiche").Width = .Width - 52
                .Columns("BereicheWahl").Width = 50
            End With
            Dim ret As Boolean = False
            ret = grt_MessauftragBereiche.DgvFormat
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Names the variable grid's columns for index-by-name access, sizes the grid to its group box
    ''' and adds one empty placeholder row.
    ''' </summary>
    Public Sub GridChkVariablenFormatieren()
        Try
            With grt_MessauftragVariablen
                .Columns(0).Name = "Variablen"
                .Columns(1).Name = "VariablenWerte"
                .Columns("Variablen").HeaderText = Lng.Menu(26)
                .Columns("VariablenWerte").HeaderText = Lng.Menu(27)
                .RowCount = 1
                .Rows(0).Cells("Variablen").Value = ""
                .Rows(0).Cells("VariablenWerte").Value = ""
                .Width = grb_Variablen.Width - 20
                ' The two halves each lose 2 for the borders. For example, a group box 420 wide
                ' gives a grid of 400 and two columns of 198.
                .Columns("Variablen").Width = (.Width * 0.5) - 2
                .Columns("VariablenWerte").Width = (.Width * 0.5) - 2
            End With
            Dim ret As Boolean = False
            ret = grt_MessauftragVariablen.DgvFormat
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Takes over the entered values. Each variable value goes into row 0 of
    ''' LaufvariablenPalettenlauf, and both values and check box states go into LastUsedValues.dat,
    ''' where EintraegeDarstellen reads them back on the next opening.
    ''' </summary>
    Private Sub ButWeiter_Click(sender As Object, e As EventArgs) Handles butWeiter.Click
        Try
            Dim RegistryDatei As String = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"
            With grt_MessauftragVariablen
                ' Once set, EintraegeDarstellen's auto-take condition (InputAfterFirstInputMenu =
                ' False And ...) is False for later openings.
                InputAfterFirstInputMenu = True
                DefinierteAnzahlDerProgramme = AnzahlProgramme
                Dim i As Integer = .RowCount
                ' One row with one column per grid row. Column iVar holds the value of grid row
                ' iVar, so the order matches PalettenDeklarierteVariablen.
                ReDim LaufvariablenPalettenlauf(0, i - 1)
                For iVar As Integer = 0 To i - 1
                    LaufvariablenPalettenlauf(0, iVar) = .Rows(iVar).Cells("VariablenWerte").Value
                    ' The ini key is the displayed text (Kommentar, or Name if Kommentar is
                    ' empty). Two variables showing the same text therefore share one stored
                    ' value.
                    IniWrite("Values", .Rows(iVar).Cells("Variablen").Value, .Rows(iVar).Cells("VariablenWerte").Value, RegistryDatei)
                Next
            End With
            With grt_MessauftragBereiche
                For R As Integer = 0 To .RowCount - 1
                    ' Area states go under section "Areas", keyed by the displayed area text,
                    ' mirroring the IniRead in EintraegeDarstellen.
                    IniWrite("Areas", .Rows(R).Cells("Bereiche").Value, .Rows(R).Cells("BereicheWahl").Value, RegistryDatei)
                Next
            End With
            ' Close raises FormClosed, which carries on with the confirmed values.
            WerteEingegebenUndBestaetigt = True
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each area row's tick into 1 (True) or 0 (False) in AuflistungDerAuswahlDerChckBoxen,
    ''' with array index equal to the row index. It runs on the confirmed path both in FormClosed
    ''' and in TimerMenuSchliessen_Tick.
    ''' </summary>
    Public Sub CheckBoxenBelegung()
        Try
            With grt_MessauftragBereiche
                For iFuerAW As Integer = 0 To .RowCount - 1
                    Dim ZelleAuswertung As DataGridViewCheckBoxCell = DirectCast(.Rows(iFuerAW).Cells("BereicheWahl"), DataGridViewCheckBoxCell)
                    ' The array grows one element per row. A value that matches neither case below
                    ' leaves that element at its default.
                    ReDim Preserve AuflistungDerAuswahlDerChckBoxen(iFuerAW)
                    Select Case ZelleAuswertung.Value()
                        Case True
                            AuflistungDerAuswahlDerChckBoxen(iFuerAW) = 1
                        Case False
                            AuflistungDerAuswahlDerChckBoxen(iFuerAW) = 0
                    End Select
                Next
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing here leaves WerteEingegebenUndBestaetigt False, so FormClosed and
    ''' TimerMenuSchliessen_Tick take their abort branches.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles butAbbrechen.Click
        Try
            Me.Close()
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one row per declared area and per declared variable, prefills each from
    ''' GesetztBereiche/GesetztVariablen or from LastUsedValues.dat, sizes the grids and selects the
    ''' first value cell.
    ''' </summary>
    Private Sub EintraegeDarstellen()
        ' Always True, so "Case ColorScheme" below simply matches True.
        Dim ColorScheme As Boolean = True
        Try
            Dim iBereiche As Integer = PalettenDeklarierteBereiche.Length
            ' Without areas, the variable group spans both columns of TlpSingleMulti and takes the
            ' whole width.
            If iBereiche > 0 Then
                grb_Bereiche.Visible = True
                TlpSingleMulti.SetColumnSpan(grb_Variablen, 1)
            Else
                grb_Bereiche.Visible = False
                TlpSingleMulti.SetColumnSpan(grb_Variablen, 2)
            End If
            ' A nonzero Integer converts to True, so this block runs for one or more areas.
            If iBereiche Then
                With grt_MessauftragBereiche
                    .RowCount = iBereiche
                    For i As Integer = 0 To iBereiche - 1
                        Dim Zeile As String = (i + 1).ToString
                        .Rows(i).HeaderCell.Value = Zeile
                        ' Widens the row header to the measured number text plus 35, never
                        ' narrowing it. For example, a text width of 14 gives at least 49.
                        Dim textSize As Size = TextRenderer.MeasureText(Zeile, .Font)
                        If .RowHeadersWidth < textSize.Width + 35 Then
                            .RowHeadersWidth = textSize.Width + 35
                        End If
                        Dim BereicheName As String = String.Empty
                        ' Kommentar is shown when it is not empty; otherwise the declared Name is
                        ' shown and also used as the ini key.
                        Select Case PalettenDeklarierteBereiche(i).Kommentar
                            Case Is = "", Nothing, String.Empty
                                BereicheName = PalettenDeklarierteBereiche(i).Name
                            Case Else
                                BereicheName = PalettenDeklarierteBereiche(i).Kommentar
                        End Select
                        .Rows(i).Cells("Bereiche").Value = BereicheName
                        ' Appends True for each index not yet present. Since this runs from i = 0
                        ' upward, GesetztBereiche always has more than i entries after this step.
                        If GesetztBereiche.Count <= i Then
                            GesetztBereiche.Add(True)
                        End If
                        Dim ZuletztGesetztBereich As String = ""
                        ' A stored state is read only when suggesting last values is enabled and
                        ' the area is not reset at start; it overrides the rule below at the end
                        ' of this iteration.
                        If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = True Then
                            If PalettenDeklarierteBereiche(i).BeimStartNullen = False Then
                                Dim ZuletztGesetzt As String = IniRead("Areas", grt_MessauftragBereiche.Rows(i).Cells("Bereiche").Value.ToString, "", APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat")
                                If ZuletztGesetzt <> "" Then
                                    .Rows(i).Cells("BereicheWahl").Value = ZuletztGesetzt
                                    ZuletztGesetztBereich = ZuletztGesetzt
                                End If
                            End If
                        End If
                        ' Because of the padding above, i is below GesetztBereiche.Count here, so
                        ' the first branch applies.
                        Select Case i
                            Case Is <= GesetztBereiche.Count
                                ' Both outcomes apply the same rule: if BeimStartNullen is False,
                                ' the box follows GesetztBereiche(i), where 0 or False leaves it
                                ' unticked and anything else ticks it; if BeimStartNullen is True,
                                ' the box is unticked.
                                Select Case InputAfterFirstInputMenu = False And APPSetting.LetzteVariablenAutomatischUebernehmen
                                    Case True
                                        Select Case PalettenDeklarierteBereiche(i).BeimStartNullen
                                            Case False
                                                Select Case GesetztBereiche(i)
                                                    Case 0, False
                                                        .Rows(i).Cells("BereicheWahl").Value = False
                                                    Case Else
                                                        .Rows(i).Cells("BereicheWahl").Value = True
                                                End Select
                                            Case ColorScheme
                                                .Rows(i).Cells("BereicheWahl").Value = False
                                        End Select
                                    Case False
                                        Select Case PalettenDeklarierteBereiche(i).BeimStartNullen
                                            Case False
                                                Select Case GesetztBereiche(i)
                                                    Case 0, False
                                                        .Rows(i).Cells("BereicheWahl").Value = False
                                                    Case Else
                                                        .Rows(i).Cells("BereicheWahl").Value = True
                                                End Select
                                            Case ColorScheme
                                                .Rows(i).Cells("BereicheWahl").Value = False
                                        End Select
                                End Select
                            Case Else
                                .Rows(i).Cells("BereicheWahl").Value = True
                        End Select
                        ' A stored ini state wins last. For example, GesetztBereiche(2) = True
                        ' ticks row 2 first, then a stored "False" replaces it.
                        If ZuletztGesetztBereich <> "" Then .Rows(i).Cells("BereicheWahl").Value = ZuletztGesetztBereich
                    Next
                    Try
                        ' The grid fills its group box minus 30; a failure to resize is ignored.
                        If PalettenDeklarierteBereiche.Length Then
                            .Height = grb_Bereiche.Height - 30

                        End If
                    Catch ex As Exception

                    End Try
                End With
                ' Area grid: columns are sized to their content and column 0 is set to fill (froze
                ' = False).
                ChangeDgvWidth(grt_MessauftragBereiche, False)
            End If

            Dim iVariablen As Integer = PalettenDeklarierteVariablen.Length
            ' Hides the variable table when no variables are declared.
            If iVariablen Then
                grb_VariablenTabelle.Visible = True
            Else
                grb_VariablenTabelle.Visible = False
            End If
            If iVariablen Then
                With grt_MessauftragVariablen
                    .RowCount = iVariablen
                    ' With the two columns set up in GridChkVariablenFormatieren, this loop runs
                    ' once with iSpalten = 0, which also selects the column of GesetztVariablen.
                    For iSpalten As Integer = 0 To .ColumnCount - 2
                        For row As Integer = 0 To iVariablen - 1
                            Dim Zeile As String = (row + 1).ToString
                            .Rows(row).HeaderCell.Value = Zeile
                            Dim textSize As Size = TextRenderer.MeasureText(Zeile, .Font)
                            If .RowHeadersWidth < textSize.Width + 35 Then
                                .RowHeadersWidth = textSize.Width + 35
                            End If
                            Dim VariablenName As String = String.Empty
                            Select Case PalettenDeklarierteVariablen(row).Kommentar
                                Case Is = "", Nothing, String.Empty
                                    VariablenName = PalettenDeklarierteVariablen(row).Name
                                Case Else
                                    VariablenName = PalettenDeklarierteVariablen(row).Kommentar
                            End Select
                            .Rows(row).Cells("Variablen").Value = VariablenName
                            Dim Zelle As DataGridViewCell = .Rows(row).Cells("VariablenWerte")
                            ' Each value starts empty, so a cell that no rule below fills stays
                            ' blank.
                            Zelle.Value = ""
                            If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen = True Then
                                Dim ZuletztGesetzt As String = ""
                                ' When the auto-take condition holds, variables reset at start get
                                ' no stored value; otherwise the stored value is read for every
                                ' variable.
                                Select Case InputAfterFirstInputMenu = False And APPSetting.LetzteVariablenAutomatischUebernehmen
                                    Case True
                                        If PalettenDeklarierteVariablen(row).BeimStartNullen = False Then
                                            ZuletztGesetzt = IniRead("Values", .Rows(row).Cells("Variablen").Value.ToString, "", APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat")
                                        End If
                                    Case False
                                        ZuletztGesetzt = IniRead("Values", .Rows(row).Cells("Variablen").Value.ToString, "", APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat")
                                End Select

                                If ZuletztGesetzt <> "" Then Zelle.Value = ZuletztGesetzt
                            Else
                                ' Without the suggest setting, values come from GesetztVariablen
                                ' for rows below AnzahlDerVariablen, unless the variable is reset
                                ' at start or GesetztVariablen is Nothing.
                                Select Case row
                                    Case Is <= AnzahlDerVariablen - 1
                                        If GesetztVariablen IsNot Nothing Then
                                            Select Case PalettenDeklarierteVariablen(row).BeimStartNullen
                                                Case ColorScheme
                                                    Zelle.Value = ""
                                                Case Else
                                                    Zelle.Value = GesetztVariablen(row, iSpalten)
                                            End Select
                                        Else
                                            Zelle.Value = ""
                                        End If
                                    Case Else
                                        Zelle.Value = ""
                                End Select
                            End If
                            ' Marks pick-list cells by color; SelectionChanged makes them
                            ' read-only, so their value can only come from the context menu.
                            If Not PalettenDeklarierteVariablen(row).VorauswahlString = "" Then Zelle.Style.BackColor = Color.FromArgb(63, 83, 90)
                        Next
                    Next

                    Try
                        If PalettenDeklarierteVariablen.Length Then
                            .Height = grb_Variablen.Height - 30

                        End If
                    Catch ex As Exception

                    End Try
                    ' Rows(0) exists because this block only runs with at least one variable;
                    ' column 1 is the value column.
                    .ClearSelection()
                    .CurrentCell = .Rows(0).Cells(1)
                End With
                ' Variable grid: columns are sized to their content and the name column is frozen
                ' (froze = True).
                ChangeDgvWidth(grt_MessauftragVariablen, True)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs once per opening. With automatic take-over on, the first opening only sets
    ''' ErsteVariablenEingabeUebernommen; every later opening confirms by itself via butWeiter,
    ''' while Load has made the form invisible.
    ''' </summary>
    Private Sub TimerEventButtonClick_Tick(sender As Object, e As EventArgs) Handles TimerEventButtonClick.Tick
        Try
            TimerEventButtonClick.Stop()
            If APPSetting.LetzteVariablenAutomatischUebernehmen = True Then
                If APPSetting.ErsteVariablenEingabeUebernommen = True Then
                    butWeiter.PerformClick()
                End If
                APPSetting.ErsteVariablenEingabeUebernommen = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
#Region "Ereignisse DataGrid Variablen"
    ''' <summary>
    ''' Records the clicked cell. Only value columns (Col &gt; 0) open the menu; clicks outside the
    ''' cells give Col -1 and are ignored.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_MouseDown(sender As Object, e As MouseEventArgs) Handles grt_MessauftragVariablen.MouseDown
        Try
            Dim ClickPoint As DataGridView.HitTestInfo = Nothing
            ClickPoint = grt_MessauftragVariablen.HitTest(e.Location.X, e.Location.Y)
            CurCell = New CellAdress With {.Row = ClickPoint.RowIndex, .Col = ClickPoint.ColumnIndex}
            If CurCell.Col > 0 Then
                Dim ContextMenAnzeigen = CreateContextMenu(sender, e)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for every menu item. The item's ToString is its text: the clear entry empties the
    ''' cell, and any other entry writes its own text into the cell CurCell names.
    ''' </summary>
    Private Sub ContextMenuDGV_Click(sender As Object, e As EventArgs)
        Try
            With grt_MessauftragVariablen
                Select Case sender.ToString
                    Case Lng.PalettenlaufWerteDerVariablen(13)
                        .Rows(CurCell.Row).Cells(CurCell.Col).Value = ""
                    Case Else
                        .Rows(CurCell.Row).Cells(CurCell.Col).Value = sender.ToString
                End Select
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and shows the value menu for the clicked cell. It returns False only when no
    ''' variables are declared and True otherwise, even after a caught error.
    ''' </summary>
    Private Function CreateContextMenu(sender As Object, e As MouseEventArgs) As Boolean
        Try
            If Not PalettenDeklarierteVariablen?.Length > 0 Then Return False
            With grt_MessauftragVariablen
                Dim ClickPoint As DataGridView.HitTestInfo = Nothing
                Dim Zelle As DataGridViewCell = Nothing
                ClickPoint = .HitTest(e.Location.X, e.Location.Y)
                CurCell = New CellAdress With {.Row = ClickPoint.RowIndex, .Col = ClickPoint.ColumnIndex}
                ' Only clicks on a cell count; headers and empty space leave the menu closed.
                Select Case ClickPoint.Type
                    Case DataGridViewHitTestType.Cell
                        Zelle = .Rows(CurCell.Row).Cells(CurCell.Col)
                        .ClearSelection()
                        .Refresh()
                        Zelle.Selected = True
                        Select Case CurCell.Col
                            Case 0
                                ' The name column is never editable.
                                .ReadOnly = True
                            Case Else
                                .ReadOnly = False
                                Select Case e.Button
                                    Case MouseButtons.Left, MouseButtons.Right
                                        taskmenu.Items.Clear()
                                        ' Pick-list row: the grid is read-only and the menu lists
                                        ' a clear entry (only if the cell holds a value) followed
                                        ' by each option.
                                        If PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> "" Then
                                            .ReadOnly = True
                                            If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                                Dim btn As ToolStripMenuItem = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                                    .BackColor = Color.FromArgb(19, 46, 53),
                                                    .ForeColor = Color.White
                                                }
                                                AddHandler btn.Click, AddressOf ContextMenuDGV_Click
                                                AddHandler btn.MouseEnter, AddressOf Menu_MouseEnter
                                                AddHandler btn.MouseLeave, AddressOf Menu_MouseLeave
                                                taskmenu.Items.Add(btn)
                                            End If
                                            .ReadOnly = PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> ""
                                            ' Options are separated by "|". For example, "A|B|C"
                                            ' with the cell holding "B" gives the items clear, A,
                                            ' B (checked and selected), C.
                                            For Iauswahl As Integer = 0 To Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|").Count - 1
                                                Dim btn As ToolStripMenuItem = New ToolStripMenuItem(Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(Iauswahl)) With {
                                                    .BackColor = Color.FromArgb(19, 46, 53),
                                                    .ForeColor = Color.White
                                                }
                                                AddHandler btn.Click, AddressOf ContextMenuDGV_Click
                                                AddHandler btn.MouseEnter, AddressOf Menu_MouseEnter
                                                AddHandler btn.MouseLeave, AddressOf Menu_MouseLeave
                                                taskmenu.Items.Add(btn)
                                                If (.Rows(CurCell.Row).Cells(CurCell.Col).Value) = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(Iauswahl) Then
                                                    btn.Checked = True
                                                    btn.Select()
                                                End If
                                                ' For an empty cell, the first option is
                                                ' preselected.
                                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString = "" And Iauswahl = 0 Then btn.Select()
                                            Next
                                        End If
                                        ' The menu opens at the mouse position inside the grid.
                                        taskmenu.Show(grt_MessauftragVariablen, e.Location)
                                End Select
                        End Select
                End Select

            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' After an edit ends, the menu opens again at the current cell, which is bounds-checked so
    ''' that the row and column indexers cannot throw.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles grt_MessauftragVariablen.CellEndEdit
        Try
            Dim ClickPoint As DataGridView = CType(sender, DataGridView)
            CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex, .Col = ClickPoint.CurrentCell.ColumnIndex}
            If CurCell.Row > -1 Then
                If CurCell.Col > -1 Then
                    If CurCell.Row < ClickPoint.Rows.Count And CurCell.Col < ClickPoint.Columns.Count Then
                        Dim ContextMenAnzeigen = CreateContextAfterKeyPress(sender)
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

#Region "Ereignisse DataGrid variablen 2"
    ''' <summary>
    ''' Arrow keys only move CurCell to the neighbouring cell, which may go out of range (for
    ''' example, Row -1 above the first row). Tab and Enter also move the current cell or open the
    ''' menu.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_KeyDown(sender As Object, e As KeyEventArgs) Handles grt_MessauftragVariablen.KeyDown
        Try
            Dim ClickPoint As DataGridView = CType(sender, DataGridView)
            Select Case e.KeyValue
                Case Keys.Enter
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex, .Col = ClickPoint.CurrentCell.ColumnIndex}
                Case Keys.Down
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex + 1, .Col = ClickPoint.CurrentCell.ColumnIndex}
                Case Keys.Left
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex, .Col = ClickPoint.CurrentCell.ColumnIndex - 1}
                Case Keys.Up
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex - 1, .Col = ClickPoint.CurrentCell.ColumnIndex}
                Case Keys.Right
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex, .Col = ClickPoint.CurrentCell.ColumnIndex + 1}
                Case Keys.Tab
                    CurCell = New CellAdress With {.Row = ClickPoint.CurrentCell.RowIndex, .Col = ClickPoint.CurrentCell.ColumnIndex}
            End Select
            ' Tab goes down the value column rather than across. For example, in a two-column grid
            ' with 5 rows, Tab at (row 2, col 1) sets (3, 0), which SelectionChanged moves to (3,
            ' 1); at the last row (4, 1) it wraps to (0, 0), which becomes (0, 1).
            If e.KeyValue = Keys.Tab Then
                Dim EndeDerZeile As Boolean = CurCell.Col = ClickPoint.Columns.Count - 1
                If EndeDerZeile Then
                    Select Case CurCell.Col
                        Case 0
                            CurCell.Col = 0
                        Case Else
                            CurCell.Col -= 1
                    End Select
                    Select Case CurCell.Row = ClickPoint.Rows.Count - 1
                        Case True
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
                    Select Case CurCell.Row = ClickPoint.Rows.Count - 1
                        Case True
                            CurCell.Row = 0
                            CurCell.Col += 1
                        Case Else
                            CurCell.Row += 1
                    End Select
                End If
                ClickPoint.ClearSelection()
                ClickPoint.CurrentCell = ClickPoint.Rows(CurCell.Row).Cells(CurCell.Col)
            End If
            ' Enter opens the pick menu for the current cell if it lies inside the grid.
            If e.KeyValue = Keys.Enter Then
                If CurCell.Row > -1 Then
                    If CurCell.Col > -1 Then
                        If CurCell.Row < ClickPoint.Rows.Count And CurCell.Col < ClickPoint.Columns.Count Then
                            Dim ContextMenAnzeigen = CreateContextAfterKeyPress(sender)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same menu as CreateContextMenu, but for the keyboard and end-of-edit paths; no mouse
    ''' position exists there, so the menu is placed from the cell geometry. Returns False only when
    ''' no variables are declared.
    ''' </summary>
    Private Function CreateContextAfterKeyPress(sender As Object) As Boolean
        Try
            If Not PalettenDeklarierteVariablen?.Length > 0 Then Return False
            With grt_MessauftragVariablen
                Dim Zelle As DataGridViewCell = Nothing
                ' "And" evaluates both tests; a cell is taken only when both indexes are zero or
                ' more.
                If CurCell.Row > -1 And CurCell.Col > -1 Then
                    Zelle = .Rows(CurCell.Row).Cells(CurCell.Col)
                    .ClearSelection()
                    Zelle.Selected = True
                    Select Case CurCell.Col
                        Case 0
                            .ReadOnly = True
                        Case Else
                            taskmenu.Items.Clear()
                            If PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> "" Then
                                .ReadOnly = True
                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                    Dim btn As ToolStripMenuItem = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13)) With {
                                                .BackColor = Color.FromArgb(19, 46, 53),
                                                .ForeColor = Color.White
                                            }
                                    AddHandler btn.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler btn.MouseEnter, AddressOf Menu_MouseEnter
                                    AddHandler btn.MouseLeave, AddressOf Menu_MouseLeave
                                    taskmenu.Items.Add(btn)
                                End If
                                For Iauswahl As Integer = 0 To Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|").Count - 1
                                    Dim btn As ToolStripMenuItem = New ToolStripMenuItem(Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(Iauswahl)) With {
                                                .BackColor = Color.FromArgb(19, 46, 53),
                                                .ForeColor = Color.White
                                            }
                                    AddHandler btn.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler btn.MouseEnter, AddressOf Menu_MouseEnter
                                    AddHandler btn.MouseLeave, AddressOf Menu_MouseLeave
                                    taskmenu.Items.Add(btn)
                                    If (.Rows(CurCell.Row).Cells(CurCell.Col).Value) = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(Iauswahl) Then
                                        btn.Checked = True
                                        btn.Select()
                                    End If
                                    If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString = "" And Iauswahl = 0 Then btn.Select()
                                Next
                            End If
                            ' The menu opens at the cell's bottom-right corner, summing the widths
                            ' of columns 0..Col and the heights of rows 0..Row from the grid's
                            ' origin. For example, widths of 140 and 103 and rows 22 high give
                            ' (243, 44) for cell (1, 1).
                            Dim Schnittpunkt As Position_ = New Position_
                            For icol As Integer = 0 To CurCell.Col
                                Schnittpunkt.X += .Columns(icol).Width
                            Next
                            For irow As Integer = 0 To CurCell.Row
                                Schnittpunkt.Y += .Rows(irow).Height
                            Next
                            taskmenu.Show(grt_MessauftragVariablen, Schnittpunkt.X, Schnittpunkt.Y)
                    End Select
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keeps the selection on the value column and sets ReadOnly for the selected row; the mouse,
    ''' keyboard and menu paths all rely on this.
    ''' </summary>
    Private Sub Grt_MessauftragVariablen_SelectionChanged(sender As Object, e As EventArgs) Handles grt_MessauftragVariablen.SelectionChanged
        Try
            Dim ClickPoint As DataGridView = CType(sender, DataGridView)
            ' A last hit outside any row clears the current cell.
            If CurCell.Row = -1 Then ClickPoint.CurrentCell = Nothing
            If ClickPoint.CurrentCell IsNot Nothing Then
                If ClickPoint.CurrentCell.ColumnIndex = 0 Then
                    ' Moving the current cell raises this event again, and the second pass sees
                    ' column 1.
                    ClickPoint.CurrentCell = ClickPoint(1, ClickPoint.CurrentCell.RowIndex)
                    ClickPoint.ReadOnly = True
                Else
                    If PalettenDeklarierteVariablen?.Length > 0 Then
                        ' Rows with a pick list are read-only, so typing cannot bypass the menu.
                        ClickPoint.ReadOnly = PalettenDeklarierteVariablen(ClickPoint.CurrentCell.RowIndex).VorauswahlString <> ""
                    End If

                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
#End Region
  
#End Region

    ''' <summary>
    ''' Sizes each column to its content: AllCells measures it, then the mode returns to None and
    ''' the width is fixed at the measured value plus 20 for column 0 or plus 3 for the others. For
    ''' example, 120 measured gives 140 for column 0. Errors are ignored.
    ''' </summary>
    Private Sub ChangeDgvWidth(dgv As DataGridView, froze As Boolean)
        Dim ShowColorScheme As Boolean = True
        Try
            For i = 0 To dgv.Columns.Count - 1
                dgv.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Dim x As Integer = dgv.Columns(i).Width
                dgv.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                Select Case i
                    Case 0
                        dgv.Columns(i).Width = x + 20
                    Case Else
                        dgv.Columns(i).Width = x + 3
                End Select
            Next
            ' ShowColorScheme is always True, so froze = True freezes column 0 and froze = False
            ' makes it fill the remaining width.
            Select Case froze
                Case ShowColorScheme
                    dgv.Columns(0).Frozen = True
                Case Else
                    dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End Select
        Catch ew As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enabled by FormClosed in Einfachlauf and disabled straight away, so it runs once per
    ''' closing, after the form has closed.
    ''' </summary>
    Private Sub TimerMenuSchliessen_Tick(sender As Object, e As EventArgs) Handles TimerMenuSchliessen.Tick
        Try
            TimerMenuSchliessen.Enabled = False
            If WerteEingegebenUndBestaetigt = True Then
                CheckBoxenBelegung()
                ' Saves the last inputs next to APPSetting.ProgrammQuelle with the extension
                ' changed to .val, before the variables are replaced in the program.
                LetzteEingabenSpeichern(Path.ChangeExtension(APPSetting.ProgrammQuelle, ".val"))
                VariablenImProgrammErsetzen()
                ' Both modes write the run type and barcode string; Mehrfachlauf also writes the
                ' variables into the program before the start.
                Select Case APPSetting.Lauftyp
                    Case "Einfachlauf"
                        LaufTypUndBarcodeStringVariableschreiben()
                    Case "Mehrfachlauf"
                        LaufTypUndBarcodeStringVariableschreiben()
                        VariableInsProgrammSchreiben()
                End Select
                FrmHaupt.ProgrammStart()
            Else
                ' On cancel the run is aborted, the status colour is restored and FrmHaupt's
                ' TimerProgrammAngehalten timer is set.
                Programmabbruch()
                LaufStatusFarbeEinschalten()
                FrmHaupt.TimerSetzen(FrmHaupt.TimerProgrammAngehalten, True)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Hands off after closing. Einfachlauf defers its work to TimerMenuSchliessen; Mehrfachlauf
    ''' stores the inputs here and copies them into a .val file for the index EingabenFuerPlatz.
    ''' </summary>
    Private Sub Frm_ProgrammVariablenEingabe_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            Select Case APPSetting.Lauftyp
                Case "Einfachlauf"
                    FrmHaupt.Show()
                    TimerMenuSchliessen.Enabled = True
                Case "Mehrfachlauf"
                    If WerteEingegebenUndBestaetigt = True Then
                        CheckBoxenBelegung()
                        Dim PathVariableCopy As String = System.IO.Path.GetDirectoryName(ProgrammVerzeichnis)
                        Dim FileVariableCopy As String = System.IO.Path.GetFileNameWithoutExtension(ProgrammVerzeichnis)
                        Dim SourceVariableCopy As String = System.IO.Path.ChangeExtension(APPSetting.ProgrammQuelle, ".val")
                        ' The suffix is the zero-based index, unlike the "P" number in the title.
                        ' For example, ProgrammVerzeichnis "Progs\Teil.prg" at index 2 gives
                        ' "Progs\Teil_2.val".
                        Dim TargetVariableCopy As String = String.Format("{0}_{1}.val", System.IO.Path.Combine(PathVariableCopy, FileVariableCopy), APPSetting.EingabenFuerPlatz)
                        ' With a local program copy, the target file goes into ProgrammDefaultPath
                        ' under the same name.
                        Select Case APPSetting.MessungMitLokalerProgrammKopie
                            Case True
                                Dim PathVariableCopy2 As String = APPSetting.ProgrammDefaultPath
                                TargetVariableCopy = String.Format("{0}_{1}.val", System.IO.Path.Combine(PathVariableCopy2, FileVariableCopy), APPSetting.EingabenFuerPlatz)
                        End Select
                        LetzteEingabenSpeichern(SourceVariableCopy)
                        ' Copies only if LetzteEingabenSpeichern produced the source file, and
                        ' overwrites any earlier file for that index.
                        If IO.File.Exists(SourceVariableCopy) Then
                            IO.File.Copy(SourceVariableCopy, TargetVariableCopy, True)
                        End If
                    Else
                        Programmabbruch()
                        LaufStatusFarbeEinschalten()
                    End If
            End Select
        Catch excep As UnauthorizedAccessException
            MessageBox.Show(excep.Message, $"{Application.ProductName} {AppVersion}", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Hover colour for the menu items: the foreground is derived from white on enter and from
    ''' black on leave.
    ''' </summary>
    Private Sub Menu_MouseEnter(sender As Object, e As EventArgs)
        Dim Button As ToolStripMenuItem = sender
        Button.ForeColor = mdlFunktionenBerechnungen.AdjustColor(Color.White, Nothing, Nothing)
    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Dim Button As ToolStripMenuItem = sender
        Button.ForeColor = mdlFunktionenBerechnungen.AdjustColor(Color.Black, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Turns on DoubleBuffered at each repaint.
    ''' </summary>
    Private Sub FrmVariableEinzelUndMehrfachlaufEinrichten_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        DoubleBuffered = True
    End Sub
#End Region

    ''' <summary>
    ''' Row and column pair for a grid cell; hit tests outside the cells store -1 in either field.
    ''' </summary>
    Public Structure CellAdress
        Dim Row As Integer
        Dim Col As Integer
    End Structure

End Class
