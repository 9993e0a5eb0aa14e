' Lets the user set, for each clamping place of a pallet run, the values of the run's declared
' variables and which declared areas take part, before the run starts. On load the form either
' closes at once when nothing is declared, or hides the main form and builds both grids through
' VariablePalettenlaufEinrichten and EintraegeDarstellen. Those two fill the cells from the
' .default or .val file beside the routine, from GesetztVariablen and GesetztBereiche, or from
' LastUsedValues.dat. Mouse and key handlers on the value grid keep CurCell, curRow, curCol and
' LetzteSpalte in step, and open menus for preset choices, copying across places and offset
' counting. BtOk sets WerteEingegebenUndBestaetigt before closing, and the close path then runs
' SaveChanges from a timer. SaveChanges writes and re-reads the .val file and starts the program,
' or aborts the run when the entry was not confirmed.
Imports System.Drawing
Imports System.IO
Imports System.Threading

Public Class FrmVariablePalettenlaufEinrichten

    ''' <summary>
    ''' Routine whose .val and .default files sit beside it, found through Path.ChangeExtension.
    ''' When the constructor leaves it Nothing, Load falls back to APPSetting.ProgrammQuelle.
    ''' </summary>
    Private routineSource As String
    ''' <summary>
    ''' Routine copy whose .val file RefreshValFile overwrites with the source's .val file. When it
    ''' is Nothing, Load uses ProgrammVerzeichnis instead.
    ''' </summary>
    Private routineCopy As String
    ''' <summary>
    ''' Index of the first visible value column, and -1 until a build finds one. SetForAll copies
    ''' from this column, SelectionChanged sends focus here away from the names column, and the Tab
    ''' handling leans on it for hidden columns.
    ''' </summary>
    Private FirstVisibleColumn As Integer
    ''' <summary>
    ''' Path of the routine with the extension .default, set in Load. BtSetDefault writes it, and a
    ''' build with loadDefault reads it.
    ''' </summary>
    Private ValDefault As String
    ''' <summary>
    ''' True while the grid counts as showing default values, that is after the .default file was
    ''' read or after SaveLastUsedValues(True). While it is True, EintraegeDarstellen does not lay
    ''' last used values over the cells.
    ''' </summary>
    Private CanLoadDefault As Boolean
    ''' <summary>
    ''' Bounds the form takes on load. Only the three-argument constructor sets it, and Load reads
    ''' it whenever variables or areas are declared.
    ''' </summary>
    Private rect As ClsRectangle

    ''' <summary>
    ''' A grid position together with the cell text recorded when that position was taken.
    ''' CellValueChanged compares against this text, and ContextMenuDGV_Click writes to this
    ''' position.
    ''' </summary>
    Public Structure CellAdress
        Public Row As Integer
        Public Col As Integer
        Public value As String
    End Structure

    ''' <summary>
    ''' Snapshot taken in CellValidating, before the edit is committed. CellEndEdit compares the
    ''' committed text against it to notice a real change.
    ''' </summary>
    Structure DgvCell_
        Dim row As Integer
        Dim column As Integer
        Dim value As String
    End Structure

    ''' <summary>
    ''' Cell last addressed by a click or a key. A Row of -1 stands for a header or a hit outside
    ''' the cells.
    ''' </summary>
    Private CurCell As CellAdress

    ''' <summary>
    ''' Cell under the last right click. The offset action and GetLastValue work on this row.
    ''' </summary>
    Private curRow As Integer
    Private curCol As Integer

    ''' <summary>
    ''' Toggle state of PbImage_Click: True while one picture cell fills the layout panel.
    ''' </summary>
    Private ImgMaximized As Boolean
    ''' <summary>
    ''' Original column widths and row heights of TlpPaletEinrichten, captured on the first image
    ''' click so that a second click can restore them.
    ''' </summary>
    Private tlpRowCol As Utils.TlpHelper
    Private tTip As ToolTip

    Private dgvCell As DgvCell_
    ''' <summary>
    ''' Cell that was left last, or the cell where Enter was pressed. KeyUp compares its row with
    ''' the current row to tell whether Enter on the last row stayed in place.
    ''' </summary>
    Private OldCell As DataGridViewCell

    ''' <summary>
    ''' Designer constructor. It leaves both paths and rect unset, so Load substitutes the paths
    ''' from the settings.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        LblCurRoutine.Text = Nothing
    End Sub

    ''' <summary>
    ''' Takes the routine path, the path of its copy and the form bounds. A path passed as Nothing
    ''' is replaced in Load.
    ''' </summary>
    Public Sub New(mrSource As String, mrCopy As String, rectangle As ClsRectangle)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        routineSource = mrSource
        routineCopy = mrCopy
        rect = rectangle
    End Sub

    ''' <summary>
    ''' Resolves the paths and decides between closing at once and building the entry grids. The
    ''' default buttons, the layout of the buttons and the tooltip are set up only after the grids
    ''' are built.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If routineSource Is Nothing Then
                routineSource = APPSetting.ProgrammQuelle
            End If
            If routineCopy Is Nothing Then
                routineCopy = ProgrammVerzeichnis
            End If


            ' The label shows only the file name; the tooltip set below carries the full path.
            LblCurRoutine.Text = Path.GetFileNameWithoutExtension(routineSource)

            CanLoadDefault = False
            ' With neither variables nor areas there is nothing to enter. The entry is therefore
            ' marked as confirmed, which SaveChanges needs before it carries on with the run.
            If PalettenDeklarierteVariablen.Length = 0 AndAlso PalettenDeklarierteBereiche.Length = 0 Then
                WerteEingegebenUndBestaetigt = True
                Me.Close()
            Else
                ' Reset so that the column loop in the build picks the first visible column
                ' afresh.
                FirstVisibleColumn = -1
                HideParent()

                Me.Left = If(rect.Left < 0, 0, rect.Left)
                Me.Top = If(rect.Top < 0, 0, rect.Top)
                Me.Width = rect.Width
                Me.Height = rect.Height

                ValDefault = Path.ChangeExtension(routineSource, ".default")

                ' Saving defaults depends on Freigabe. The load button is offered only when a
                ' .default file already exists.
                BtSetDefault.Enabled = Freigabe
                BtLoadDefault.Visible = IO.File.Exists(ValDefault)

                ' When the settings ask for defaults and the file exists, the grid is built from
                ' .default. A disabled BtLoadDefault then serves as the marker for "defaults
                ' shown, unchanged", and the edit handlers enable it again once a value differs.
                If APPSetting.LoadDefaultValuesPallet AndAlso IO.File.Exists(ValDefault) Then
                    BtLoadDefault.Enabled = False
                    VariablePalettenlaufEinrichten(True)
                Else
                    BtLoadDefault.Enabled = True
                    VariablePalettenlaufEinrichten()
                End If

                ' Places BtLoadDefault to the right of BtSetDefault, with twice the right margin
                ' and twice the border width as the gap. For example, X 10, width 100, margin 3
                ' and border 1 give 10 + 100 + 6 + 2 = 118.
                BtLoadDefault.Location = New System.Drawing.Point(CInt(BtSetDefault.Location.X + BtSetDefault.Size.Width + BtSetDefault.Margin.Right * 2 + BtLoadDefault.FlatAppearance.BorderSize * 2), BtLoadDefault.Location.Y)
                LblDefaultIsLoaded.Location = New System.Drawing.Point(CInt(BtLoadDefault.Location.X + BtLoadDefault.Size.Width + LblDefaultIsLoaded.Margin.Left), LblDefaultIsLoaded.Location.Y)

                ' Mirrors the same spacing to put BtOk to the left of BtCancel.
                BtOk.Location = New System.Drawing.Point(CInt(BtCancel.Location.X - BtOk.Size.Width - BtOk.Margin.Right * 2 - BtOk.FlatAppearance.BorderSize * 2), BtOk.Location.Y)

                LblPalletAssignmentChanged.Visible = MdlDGV.ContentNotEqualsDefault(dgvVariablePalettenlaufEinrichten, ValDefault)

                ' The label shows that defaults are loaded exactly when the load button is visible
                ' but disabled. BtLoadDefault_EnabledChanged keeps this rule in force afterwards.
                LblDefaultIsLoaded.Visible = BtLoadDefault.Visible And Not BtLoadDefault.Enabled

                tTip = New ToolTip With {.ShowAlways = True, .InitialDelay = 500}
                tTip.SetToolTip(LblCurRoutine, routineSource)

                'Set Ready
                Me.Refresh()
            End If


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Hides the main form while values are entered. When called off the main form's thread, it
    ''' also marshals the call through Invoke.
    ''' </summary>
    Private Sub HideParent()
        Try
            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub()
                                    HideParent()
                                End Sub)
            End If

            If FrmHaupt.Visible Then
                FrmHaupt.Hide()
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both grids: captions, one value column per program with visibility taken from the
    ''' release list, and one row per declared variable. The values come from the .default file or
    ''' the .val file, and then from EintraegeDarstellen. It is called from Load and again from
    ''' BtLoadDefault_Click with loadDefault True.
    ''' </summary>
    Private Sub VariablePalettenlaufEinrichten(Optional loadDefault As Boolean = False)

        Try
            '##########################################################################################################################################
            '#### Erstellt das Maskenfeld zur Eingabe der Variablenwerte
            '##########################################################################################################################################
            Dim Pos As Integer
            Dim formatError As Boolean = False

            ' Cleared on every build, so only BtOk (or the nothing-to-enter path in Load) can
            ' confirm the entry.
            WerteEingegebenUndBestaetigt = False

            Text = Lng.PalettenlaufWerteDerVariablen(1)

            'Datengrid mit den Auswahlfeldern
            With dgvMessauftragPalettenlaufBereiche
                .Columns(0).Name = "Bereiche"
                .Columns(1).Name = "BereicheWahl"
                .Columns("Bereiche").HeaderText = Lng.PalettenlaufWerteDerVariablen(4)
                .Columns("BereicheWahl").HeaderText = "✔"
                ' The names column takes the grid width minus 52, which leaves 50 for the check
                ' column and 2 to spare.
                .Columns("Bereiche").Width = .Width - 52
                .Columns("BereicheWahl").Width = 50
                formatError = MdlDGV.DgvFormat(dgvMessauftragPalettenlaufBereiche)
            End With

            'Beschriftung der Buttons
            BtOk.Text = Lng.PalettenlaufWerteDerVariablen(2)
            BtCancel.Text = Lng.PalettenlaufWerteDerVariablen(3)

            'Beschriftung der Gruboxen
            GrbBereiche.Text = Lng.PalettenlaufWerteDerVariablen(9)
            GrbVariablen.Text = Lng.PalettenlaufWerteDerVariablen(10)

            BtSetDefault.Text = Lng.PalettenlaufWerteDerVariablen(18)
            BtLoadDefault.Text = Lng.PalettenlaufWerteDerVariablen(19)
            LblDefaultIsLoaded.Text = Lng.PalettenlaufWerteDerVariablen(20)
            LblPalletAssignmentChanged.Text = Lng.PalettenlaufWerteDerVariablen(21)


            'Datengrid mit den Eingabefelder
            DefinierteAnzahlDerProgramme = APPSetting.ReihenRichtungAnzahlDerVersaetze * APPSetting.SpannplatzRichtungAnzahlDerVersaetze

            With dgvVariablePalettenlaufEinrichten
                ' Clears columns and rows so that a rebuild from BtLoadDefault starts from an
                ' empty grid.
                .Columns.Clear()
                .Rows.Clear()
                formatError = MdlDGV.DgvFormat(dgvVariablePalettenlaufEinrichten)
                ' Column 0 holds the variable names; columns 1 to AnzahlProgramme hold one program
                ' each, named "VariablenWerte" plus its number.
                .ColumnCount = AnzahlProgramme + 1

                .Columns(0).Name = "Variablen"
                .Columns("Variablen").SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(0).ReadOnly = True

                For Pos = 1 To AnzahlProgramme
                    .Columns(Pos).Name = "VariablenWerte" & Pos.ToString
                    .Columns("VariablenWerte" & Pos.ToString).SortMode = DataGridViewColumnSortMode.NotSortable

                    ' Visibility follows the ReleaseStatus entry for the program number in
                    ' ForTestReleasedList.ini. A missing entry counts as True.
                    .Columns(Pos).Visible = CBool(IniRead("ReleaseStatus", Pos.ToString, CStr(True), APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
                    ' Set only while it is still -1. After Load's reset it takes the first visible
                    ' column, and on a later rebuild the earlier value is kept.
                    If FirstVisibleColumn = -1 Then
                        If .Columns(Pos).Visible Then
                            FirstVisibleColumn = Pos
                        End If
                    End If
                Next

                .Columns("Variablen").HeaderText = Lng.PalettenlaufWerteDerVariablen(4)

                For Pos = 1 To AnzahlProgramme
                    .Columns("VariablenWerte" & Pos.ToString).HeaderText = Lng.PalettenlaufWerteDerVariablen(5) & " " & Pos
                Next

                If PalettenDeklarierteVariablen.Length > 0 Then
                    .RowCount = PalettenDeklarierteVariablen.Length
                    For Pos = 0 To .RowCount - 1
                        ' The shown name is the variable's comment when it has one, otherwise its
                        ' name. The same text is the key under "Values" in LastUsedValues.dat.
                        Dim namenVariable As String = If(Not String.IsNullOrEmpty(PalettenDeklarierteVariablen(Pos).Kommentar), PalettenDeklarierteVariablen(Pos).Kommentar, PalettenDeklarierteVariablen(Pos).Name)
                        .Rows(Pos).Cells("Variablen").Value = namenVariable
                    Next

                    ' With loadDefault, the .default file is read and CanLoadDefault is set, so
                    ' EintraegeDarstellen will not put last used values over the defaults.
                    ' Otherwise the routine's .val file is read when it exists.
                    Select Case loadDefault
                        Case True
                            If File.Exists(ValDefault) Then
                                ValDateiLesen(ValDefault, False)
                                CanLoadDefault = True
                            End If
                        Case Else
                            Dim valFile As String = Path.ChangeExtension(routineSource, ".val")
                            If File.Exists(valFile) Then
                                ValDateiLesen(valFile, False)
                            End If
                    End Select

                    ' Darstellung der Eintäge im DataGridView
                    EintraegeDarstellen()

                    'Selelct first element of ECP TextBox
                    If FirstVisibleColumn = -1 Then FirstVisibleColumn = 1
                    .Rows(0).Cells(FirstVisibleColumn).Selected = True
                    .CurrentCell = .Rows(0).Cells(FirstVisibleColumn)

                End If
            End With

            ' Sizes the columns to their content and freezes the names column for horizontal
            ' scrolling.
            ChangeDgvWidth(dgvVariablePalettenlaufEinrichten, True)

            ' Brings the window to the front and starts the focus timer.
            MeHandle()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Looks the window up by its title, which the build has just set, and brings it to the
    ''' foreground and makes it active. It then starts TimerSetFocus, so the caret is placed into
    ''' the grid only after the window is up. The lookup runs before the thread check, and errors
    ''' are dropped without logging.
    ''' </summary>
    Private Sub MeHandle()
        Try

            Dim Handle As Integer = mdlAPI.FindWindow(Nothing, Me.Text)

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              MeHandle()
                          End Sub)
            Else

                mdlAPI.SetForegroundWindow(Handle)
                mdlAPI.SetActiveWindow(Handle)
                TimerSetFocus.Start()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs once per start, because the timer is stopped first. It clears the area selection,
    ''' focuses the value grid and opens the current cell for editing with its text selected. An
    ''' exception from a missing current cell is ignored.
    ''' </summary>
    Private Sub TimerSetFocus_Tick(sender As Object, e As EventArgs) Handles TimerSetFocus.Tick
        Try

            If Me.InvokeRequired Then
                Me.Invoke(Sub()
                              TimerSetFocus.Stop()
                          End Sub)
            Else
                TimerSetFocus.Stop()
            End If

            dgvMessauftragPalettenlaufBereiche.ClearSelection()
            Me.Focus()

            With dgvVariablePalettenlaufEinrichten
                .ReadOnly = False
                .Focus()
                Try
                    ' Reassigns the current cell to itself before BeginEdit, so the cell is
                    ' current again once the grid has focus.
                    .CurrentCell = .Rows(.CurrentCell?.RowIndex)?.Cells(.CurrentCell.ColumnIndex)
                    .BeginEdit(True)
                Catch ex As Exception
                End Try
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' True when any cell, the names column included, has a null or empty formatted value. On an
    ''' exception it logs the error and returns False.
    ''' </summary>
    Private Function HasDgvEmptyCell(ByRef dgv As DataGridView) As Boolean
        Try
            Return (From row As DataGridViewRow In dgv.Rows.Cast(Of Object)
                    From cell As DataGridViewCell In row.Cells.Cast(Of Object)
                    Where String.IsNullOrEmpty(cell.FormattedValue)
                    Select cell).ToList.Count > 0
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    ''' <summary>
    ''' Copies each area's checkbox into AuflistungDerAuswahlDerChckBoxen as 1 (checked) or 0. The
    ''' array is resized row by row, so it ends with exactly as many entries as the area grid has
    ''' rows. With no rows it is left untouched. SaveChanges calls this after reading the .val file
    ''' back.
    ''' </summary>
    Private Sub BelegungDerCheckBoxenErmitteln()
        '##########################################################################################################################################
        '#### Datengrid mit den Auswahlfeldern
        '##########################################################################################################################################
        Try
            With dgvMessauftragPalettenlaufBereiche
                For Pos As Integer = 0 To .RowCount - 1
                    Dim chkcell As DataGridViewCheckBoxCell = .Rows(Pos).Cells("BereicheWahl")
                    ReDim Preserve AuflistungDerAuswahlDerChckBoxen(Pos)
                    AuflistungDerAuswahlDerChckBoxen(Pos) = If(chkcell.Value = True, 1, 0)
                Next
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the area grid (numbered rows, names, checked state) and the value cells of every
    ''' place. Where the values come from depends on whether last used values are proposed, whether
    ''' defaults are shown, and on the flags of each variable. It runs inside every build, after the
    ''' .val or .default file was read.
    ''' </summary>
    Private Sub EintraegeDarstellen()
        Try
            Dim Pos As Integer
            Dim arraySize As Integer = PalettenDeklarierteVariablen.Length
            Dim areaCount As Integer = 0

            '##########################################################################################################################################
            '### Aufteilung der Spalten
            '### Vorraussetzungen Anzahl der Spalten und Zeilen 
            '##########################################################################################################################################

            areaCount = PalettenDeklarierteBereiche?.Length

            With TlpPaletEinrichten
                ' Without areas, the area column of the layout panel is collapsed to width 0.
                If areaCount <= 0 Then
                    .ColumnStyles(1).Width = 0
                End If
            End With

            If areaCount > 0 Then
                With dgvMessauftragPalettenlaufBereiche
                    .RowCount = areaCount
                    For Pos = 0 To areaCount - 1
                        Dim Nummer As String = (Pos + 1).ToString
                        .Rows(Pos).HeaderCell.Value = Nummer
                        Dim textSize As Size = TextRenderer.MeasureText(Nummer, .Font)
                        ' Widens the row headers to the text width plus 35 and never narrows them;
                        ' a header "12" measuring 14 pixels gives 49.
                        If .RowHeadersWidth < textSize.Width + 35 Then .RowHeadersWidth = textSize.Width + 35

                        Dim NamenBereiche As String = If(Not String.IsNullOrEmpty(PalettenDeklarierteBereiche(Pos).Kommentar), PalettenDeklarierteBereiche(Pos).Kommentar, PalettenDeklarierteBereiche(Pos).Name)
                        .Rows(Pos).Cells("Bereiche").Value = NamenBereiche

                        ' Pads GesetztBereiche with True, so every area index has an entry.
                        ' Existing entries are kept.
                        If Not (GesetztBereiche.Count > Pos) Then GesetztBereiche.Add(True)

                        Dim gespeichertesBereichsWert As String = ""
                        ' The last used state is looked up under "Areas" by the shown area name.
                        If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen Then
                            gespeichertesBereichsWert = IniRead("Areas", .Rows(Pos).Cells("Bereiche").Value.ToString(), "", APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat")
                            If gespeichertesBereichsWert <> "" Then
                                .Rows(Pos).Cells("BereicheWahl").Value = gespeichertesBereichsWert
                            End If
                        End If

                        ' Areas with BeimStartNullen always start unchecked. Otherwise a last-used
                        ' state is kept; without one, a stored "0" or "False" unchecks the area and
                        ' any other entry checks it.
                        If gespeichertesBereichsWert = "" OrElse PalettenDeklarierteBereiche(Pos).BeimStartNullen Then
                        Select Case Pos
                            Case <= GesetztBereiche.Count
                                Select Case PalettenDeklarierteBereiche(Pos).BeimStartNullen
                                    Case False
                                        Select Case GesetztBereiche(Pos)
                                            Case "0", "False"
                                                .Rows(Pos).Cells("BereicheWahl").Value = False
                                            Case Else
                                                .Rows(Pos).Cells("BereicheWahl").Value = True
                                        End Select
                                    Case True
                                        .Rows(Pos).Cells("BereicheWahl").Value = False
                                End Select

                            Case Else
                                .Rows(Pos).Cells("BereicheWahl").Value = True
                        End Select
                        End If


                    Next

                    ChangeDgvWidth(dgvMessauftragPalettenlaufBereiche, False)
                End With
            End If
            '##########################################################################################################################################
            '#### Anzeigen der Variablen und Werte 
            '##########################################################################################################################################
            With dgvVariablePalettenlaufEinrichten
                ' The value grid is hidden when no variables are declared.
                .Visible = arraySize > 0
                If arraySize > 0 Then
                    .RowCount = arraySize
                    ' The outer loop runs over the places, where PosR 0 is column
                    ' "VariablenWerte1". The inner loop runs over the variables, so the row
                    ' headers and names are written once per place.
                    For PosR As Integer = 0 To .ColumnCount - 2
                        For Pos = 0 To arraySize - 1
                            Dim Nummer As String = (Pos + 1).ToString
                            .Rows(Pos).HeaderCell.Value = Nummer
                            Dim textSize As Size = TextRenderer.MeasureText(Nummer, .Font)
                            If .RowHeadersWidth < textSize.Width + 35 Then .RowHeadersWidth = textSize.Width + 35

                            Dim namenVariable As String = If(Not String.IsNullOrEmpty(PalettenDeklarierteVariablen(Pos).Kommentar), PalettenDeklarierteVariablen(Pos).Kommentar, PalettenDeklarierteVariablen(Pos).Name)
                            .Rows(Pos).Cells("Variablen").Value = namenVariable

                            If PosR <= .ColumnCount Then

                                With .Rows(Pos).Cells("VariablenWerte" & PosR + 1)
                                    ' Cleared first, so every branch that sets nothing leaves the
                                    ' cell empty.
                                    .Value = ""

                                    ' Last used values apply only while the setting is on and the
                                    ' grid is not showing defaults. Variables with BeimStartNullen
                                    ' stay empty. The stored value is keyed by name alone, so the
                                    ' same text goes into every place.
                                    If APPSetting.ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen AndAlso CanLoadDefault = False Then
                                        If PalettenDeklarierteVariablen(Pos).BeimStartNullen = False Then
                                            Dim gespeichertesVariablenWert = IniRead("Values", .DataGridView.Rows(Pos).Cells("Variablen").Value.ToString(), "", APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat")
                                            If gespeichertesVariablenWert <> "" Then
                                                .Value = gespeichertesVariablenWert
                                            End If
                                        End If
                                    Else
                                        ' Otherwise, rows within AnzahlDerVariablen and places
                                        ' within AnzahlDerSpannplaetze take their value from
                                        ' GesetztVariablen through CurrentCellValue. Rows beyond
                                        ' that count stay empty.
                                        Select Case Pos
                                            Case <= AnzahlDerVariablen - 1
                                                Select Case PosR <= AnzahlDerSpannplaetze - 1
                                                    Case True
                                                        Select Case GesetztVariablen IsNot Nothing
                                                            Case True
                                                                .Value = CurrentCellValue(Pos, PosR)
                                                            Case Else
                                                                .Value = ""
                                                        End Select

                                                    Case Else
                                                        ' For places beyond AnzahlDerSpannplaetze, a ForAll
                                                        ' variable copies the cell one column to the left,
                                                        ' which this loop has already filled. With 4 places
                                                        ' set, for example, PosR 4 writes VariablenWerte5
                                                        ' from VariablenWerte4.
                                                        Select Case PalettenDeklarierteVariablen(Pos).BeimStartNullen
                                                            Case True
                                                                .Value = ""
                                                            Case Else
                                                                Select Case PalettenDeklarierteVariablen(Pos).ForAll
                                                                    Case True
                                                                        .Value = .DataGridView.Item(PosR, Pos).FormattedValue
                                                                    Case Else
                                                                        .Value = ""
                                                                End Select
                                                        End Select

                                                End Select
                                            Case Else
                                                .Value = ""
                                        End Select
                                    End If

                                    ' Cells of variables with a preset list get their own
                                    ' background, which marks that they are filled from the menu
                                    ' rather than typed.
                                    If PalettenDeklarierteVariablen(Pos).VorauswahlString <> "" Then
                                        .DataGridView.Rows(Pos).Cells("VariablenWerte" & PosR + 1).Style.BackColor = Color.FromArgb(63, 83, 90)
                                    End If
                                End With
                            End If
                        Next
                    Next

                    ChangeDgvWidth(dgvVariablePalettenlaufEinrichten, True)
                End If

            End With


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Value for one variable at one place from GesetztVariablen. BeimStartNullen gives an empty
    ''' value. For a ForAll variable, an empty stored value falls back to place 0, so a value set
    ''' only there applies to every place; for example, an empty (2,3) with (2,0) = "5" gives "5".
    ''' Any exception, an index outside the array among them, gives an empty value.
    ''' </summary>
    Private Function CurrentCellValue(iRow As Integer, iCol As Integer) As String
        Try
            Select Case PalettenDeklarierteVariablen(iRow).BeimStartNullen
                Case True
                    Return ""
                Case Else
                    Select Case PalettenDeklarierteVariablen(iRow).ForAll
                        Case True
                            ' Split always returns at least one element, so the length check
                            ' passes. The fallback is skipped only when the presets contain an
                            ' empty entry.
                            Dim vValues = PalettenDeklarierteVariablen(iRow).VorauswahlString.Split("|")
                            If vValues.Length > 0 Then
                                If Not vValues.Contains(GesetztVariablen(iRow, iCol)) And GesetztVariablen(iRow, iCol) = "" Then
                                    Return GesetztVariablen(iRow, 0)
                                End If
                            End If

                    End Select
                    Return GesetztVariablen(iRow, iCol)
            End Select
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Hit-tests the click and makes a value cell current, recording LetzteSpalte and LetzteZeile
    ''' (which can be -1). A right click rebuilds taskmenu, and a left click records CurCell and
    ''' opens the preset menu. Finally the cell's text is stored in CurCell.value, which
    ''' CellValueChanged compares against.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvVariablePalettenlaufEinrichten.MouseDown
        Try

            Dim hitTest As DataGridView.HitTestInfo = Nothing
            Dim dgvCel As DataGridViewCell = Nothing

            With CType(sender, DataGridView)

                hitTest = .HitTest(e.Location.X, e.Location.Y)
                ' Column 0 is excluded because the names are never edited.
                If hitTest.ColumnIndex > 0 AndAlso hitTest.RowIndex > -1 Then .CurrentCell = .Rows(hitTest.RowIndex).Cells(hitTest.ColumnIndex)
                LetzteSpalte = hitTest.ColumnIndex
                LetzteZeile = hitTest.RowIndex

                Select Case e.Button
                    Case MouseButtons.Right
                        ' The menu is rebuilt on every right click, so items from an earlier menu
                        ' never remain.
                        taskmenu.Items.Clear()
                        curRow = hitTest.RowIndex
                        curCol = hitTest.ColumnIndex

                        ' On a value cell the menu offers transfer of the column (8), transfer
                        ' across the row (17) and column selection (7). Numeric cells also get the
                        ' offset block.
                        If hitTest.ColumnIndex > 0 And hitTest.RowIndex > -1 Then
                            dgvCel = .Rows(hitTest.RowIndex).Cells(hitTest.ColumnIndex)
                            If .RowCount > 0 Then
                                Dim item As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(8))
                                item.BackColor = Color.FromArgb(19, 46, 53)
                                item.ForeColor = Color.White
                                AddHandler item.Click, AddressOf ContextMenuEinstellungen_Click
                                AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                taskmenu.Items.Add(item)
                                item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(17))
                                item.BackColor = Color.FromArgb(19, 46, 53)
                                item.ForeColor = Color.White
                                AddHandler item.Click, AddressOf ContextMenuEinstellungen_Click
                                AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                taskmenu.Items.Add(item)
                                item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(7))
                                item.BackColor = Color.FromArgb(19, 46, 53)
                                item.ForeColor = Color.White
                                AddHandler item.Click, AddressOf ContextMenuEinstellungen_Click
                                AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                taskmenu.Items.Add(item)

                                ' The offset entries appear only when IsNumeric accepts the cell's
                                ' value. The text box starts with the current increment.
                                If IsNumeric(.Rows(curRow).Cells(curCol).Value) Then
                                    item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(11))
                                    item.BackColor = Color.FromArgb(19, 46, 53)
                                    item.ForeColor = Color.White
                                    item.Enabled = False
                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(item)

                                    Dim txbOffset As New ToolStripTextBox With
                                    {
                                        .BackColor = Color.FromArgb(63, 83, 90),
                                        .ForeColor = Color.White,
                                        .Text = APPSetting.OffsetWertZumHochzaehlen
                                    }
                                    ' KeyPress limits the characters that can be typed, and
                                    ' TextChanged stores every valid positive value right away, so
                                    ' no confirmation key is needed.
                                    AddHandler txbOffset.KeyPress, AddressOf TbOffset_KeyPress
                                    AddHandler txbOffset.TextChanged, AddressOf TbOffset_TextChanged
                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(txbOffset)
                                    item = New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(12))
                                    item.BackColor = Color.FromArgb(19, 46, 53)
                                    item.ForeColor = Color.White
                                    AddHandler item.Click, AddressOf ContextMenuEinstellungen_Click
                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(item)

                                End If
                            End If
                        Else
                            ' Outside the value cells, the menu offers only the Tab direction, as
                            ' a two-entry list. Its index 0 and 1 match the setting values 0 and
                            ' 1.
                            If .RowCount > 0 Then
                                Dim pItem As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(14))
                                pItem.BackColor = Color.FromArgb(19, 46, 53)
                                pItem.ForeColor = Color.White
                                pItem.Enabled = False
                                AddHandler pItem.MouseMove, AddressOf Menu_MouseMove
                                AddHandler pItem.MouseLeave, AddressOf Menu_MouseLeave

                                taskmenu.Items.Add(pItem)

                                Dim CbItem As New ToolStripComboBox With {
                                    .BackColor = Color.FromArgb(63, 83, 90),
                                    .ForeColor = Color.White,
                                    .FlatStyle = FlatStyle.Flat,
                                    .DropDownStyle = ComboBoxStyle.DropDownList
                                    }
                                AddHandler pItem.MouseMove, AddressOf Menu_MouseMove
                                AddHandler pItem.MouseLeave, AddressOf Menu_MouseLeave

                                CbItem.Items.Add(Lng.PalettenlaufWerteDerVariablen(16))
                                CbItem.Items.Add(Lng.PalettenlaufWerteDerVariablen(15))
                                Select Case APPSetting.TabRichtungVariablenPalettenlauf
                                    Case 0
                                        CbItem.Text = Lng.PalettenlaufWerteDerVariablen(16)
                                    Case 1
                                        CbItem.Text = Lng.PalettenlaufWerteDerVariablen(15)
                                End Select

                                AddHandler CbItem.SelectedIndexChanged, AddressOf ComboBoxEinstellungen_Click

                                taskmenu.Items.Add(CbItem)
                            End If
                        End If
                        ' The menu opens at the mouse point, given in grid coordinates.
                        taskmenu.Show(dgvVariablePalettenlaufEinrichten, e.Location)

                    Case MouseButtons.Left
                        ' Left click: CurCell comes from the hit test, and CreateContextMenu
                        ' recomputes it from the same point before building the preset menu.
                        CurCell = New CellAdress With {.Row = hitTest.RowIndex, .Col = hitTest.ColumnIndex}
                        curCol = CurCell.Col

                        If CurCell.Col > 0 Then
                            Dim test As Boolean = CreateContextMenu(sender, e)
                        End If
                End Select

                ' Records the cell's text before any edit, for the change check in
                ' CellValueChanged.
                If CurCell.Col > 0 And CurCell.Row > -1 Then CurCell.value = .Item(CurCell.Col, CurCell.Row).Value.ToString
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the chosen index as the Tab direction, which KeyDown reads: 0 for the first entry, 1
    ''' for the second.
    ''' </summary>
    Private Sub ComboBoxEinstellungen_Click(sender As Object, e As EventArgs)
        Try
            Dim cmbCombo As ToolStripComboBox = CType(sender, ToolStripComboBox)
            APPSetting.TabRichtungVariablenPalettenlauf = CStr(cmbCombo.SelectedIndex)
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TbOffset_Click(sender As Object, e As KeyEventArgs)
        Try
            Dim TxbValue As ToolStripTextBox = sender
            If e.KeyValue = Keys.Enter Then
                If Not String.IsNullOrEmpty(TxbValue.Text) Then
                    If IsNumeric(TxbValue.Text) Then
                        APPSetting.OffsetWertZumHochzaehlen = TxbValue.Text
                        APPSetting.OffsetWertZumHochzaehlen = APPSetting.OffsetWertZumHochzaehlen.ToString.Replace(",", ".")
                        TxbValue.Text = APPSetting.OffsetWertZumHochzaehlen
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a comma into a dot and parses with the invariant culture, so "1,5" and "1.5" both
    ''' store 1.5. Zero, negative or unparsable text leaves the stored increment unchanged.
    ''' </summary>
    Private Sub TbOffset_TextChanged(sender As Object, e As EventArgs)
        Try
            Dim TxbValue As ToolStripTextBox = CType(sender, ToolStripTextBox)
            Dim offsetText As String = TxbValue.Text.Replace(","c, "."c)

            Dim getal As Double
            If Double.TryParse(offsetText, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, getal) Then
                Dim parse As Double = getal
                If parse > 0 Then APPSetting.OffsetWertZumHochzaehlen = parse
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Public Sub TbOffset_KeyPress(sender As Object, e As KeyPressEventArgs)

        ' Backspace passes through. Besides it, only digits, comma and period get into the box;
        ' every other key press is marked as handled, so a minus sign cannot be typed either.
        Select Case CStr(e.KeyChar)
            Case Chr(Keys.Back)
            Case Else
                Select Case Asc(e.KeyChar)
                    Case 48 To 57, 8, 44, 46
                    Case Else
                        e.Handled = True
                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Tells the menu items apart by their text, compared with the localized strings, so the order
    ''' of the Case lines decides between equal texts. Any action that writes a differing value sets
    ''' NewValue, which enables BtLoadDefault and clears the "defaults loaded" state.
    ''' </summary>
    Private Sub ContextMenuEinstellungen_Click(sender As Object, e As EventArgs)
        Try
            Dim dgv As DataGridView = dgvVariablePalettenlaufEinrichten
            Dim dgvCel As DataGridViewCell = Nothing

            Dim NewValue As Boolean = False

            Select Case sender.ToString
                Case Lng.PalettenlaufWerteDerVariablen(12)
                    'Offset auswahl was der user gewählt hat
                    Dim cellValue As String = dgv.Rows(curRow).Cells(curCol).Value
                    For pos As Integer = curCol + 1 To dgv.Columns.Count - 1
                        If dgv.Rows(curRow).Cells(pos).Visible = True Then
                            Dim cellVal As Double = GetLastValue(curCol, pos)
                            Dim newVal As Double = cellVal + CDbl(APPSetting.OffsetWertZumHochzaehlen)

                            dgvCel = dgv.Rows(curRow).Cells(pos)
                            If dgvCel.Value?.ToString.Equals(newVal.ToString) <> True Then NewValue = True
                            dgvCel.Value = newVal
                        End If

                    Next
                ' Opens the column selection form without waiting, with the value grid handed to
                ' it.
                Case Lng.PalettenlaufWerteDerVariablen(7) 'Spalte "Spaltenauswahl"
                    If LetzteSpalte > 0 Then
                        Dim Spaltenauswahl As New FrmSpaltenauswahl(dgv)
                        Spaltenauswahl.Show()
                    End If
                Case Lng.PalettenlaufWerteDerVariablen(8) 'Spalte "Übertragen"
                    '* Übertragung des Einstellungswertes in alle anderen Programmvariableneinstellungsspalten
                    Dim curValues() As String = Nothing
                    If LetzteSpalte > 0 Then

                        For iRow As Integer = 0 To dgv.RowCount - 1
                            ReDim Preserve curValues(iRow)
                            curValues(iRow) = dgv.Rows(iRow).Cells(LetzteSpalte).Value
                        Next

                        For PosR As Integer = 1 To AnzahlProgramme
                            For Pos As Integer = 0 To dgv.RowCount - 1
                                dgvCel = dgv.Rows(Pos).Cells(PosR)
                                If dgvCel.Value?.ToString.Equals(curValues(Pos)) <> True Then NewValue = True
                                dgvCel.Value = curValues(Pos)
                            Next

                        Next


                    End If
                ' Copies the current cell's value into every value column of its row, hidden ones
                ' included.
                Case Lng.PalettenlaufWerteDerVariablen(17) 'Übertragen wenn mehrere Spalten angezeigt werden
                    If LetzteSpalte > 0 Then
                        '* Ermitteln der Zeile des Datengrid
                        Dim val As String = dgv.Rows(dgv.CurrentCell.RowIndex).Cells(dgv.CurrentCell.ColumnIndex).Value
                        For PosR As Integer = 1 To dgv.ColumnCount - 1
                            dgvCel = dgv.Rows(dgv.CurrentCell.RowIndex).Cells(PosR)
                            If dgvCel.Value?.ToString.Equals(val) <> True Then NewValue = True
                            dgvCel.Value = val
                        Next
                    End If
            End Select

            If NewValue Then BtLoadDefault.Enabled = True

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the row curRow from EndCol - 1 back to StartCol and returns the first visible cell's
    ''' value. This is what makes the offset chain through hidden columns. When no visible cell is
    ''' found, it returns 0.
    ''' </summary>
    Private Function GetLastValue(StartCol As Integer, EndCol As Integer) As String
        Try
            With dgvVariablePalettenlaufEinrichten
                For pos As Integer = EndCol - 1 To StartCol Step -1
                    If .Rows(curRow).Cells(pos).Visible = True Then
                        Return .Rows(curRow).Cells(pos).Value
                    End If
                Next
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Predicts the cell a key leads to and stores it in CurCell; the arrow keys stop at the grid
    ''' edges. Tab is computed here by the code's own rules and then set as the current cell. Enter
    ''' opens the preset menu for the cell. The cell text is recorded afterwards for the change
    ''' check.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_KeyDown(sender As Object, e As KeyEventArgs) Handles dgvVariablePalettenlaufEinrichten.KeyDown
        Try
            Dim dgv As DataGridView = dgvVariablePalettenlaufEinrichten

            If e.KeyCode = Keys.Enter Then
                OldCell = dgv.Rows(dgv.CurrentCell.RowIndex).Cells(dgv.CurrentCell.ColumnIndex)
            End If

            Select Case e.KeyValue
                Case Keys.Enter
                    CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex, .Col = dgv.CurrentCell.ColumnIndex}

                Case Keys.Down
                    If dgv.CurrentCell.RowIndex <> dgv.RowCount - 1 Then
                        CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex + 1, .Col = dgv.CurrentCell.ColumnIndex}
                    End If

                Case Keys.Left
                    If dgv.CurrentCell.ColumnIndex <> 1 Then
                        CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex, .Col = dgv.CurrentCell.ColumnIndex - 1}
                    End If

                Case Keys.Up
                    If dgv.CurrentCell.RowIndex <> 0 Then
                        CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex - 1, .Col = dgv.CurrentCell.ColumnIndex}
                    End If

                Case Keys.Right
                    If dgv.CurrentCell.ColumnIndex <> dgv.ColumnCount - 1 Then
                        CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex, .Col = dgv.CurrentCell.ColumnIndex + 1}
                    End If

                Case Keys.Tab
                    CurCell = New CellAdress With {.Row = dgv.CurrentCell.RowIndex, .Col = dgv.CurrentCell.ColumnIndex}

            End Select

            If e.KeyValue = Keys.Tab Then

                ' Direction 0 steps the column back by one and the row forward by one. At the last
                ' row, the row returns to 0 and the column is stepped forward again. With 3 rows,
                ' (row 1, column 2) gives (2, 1) and (row 2, column 2) gives (0, 2).
                Select Case APPSetting.TabRichtungVariablenPalettenlauf
                    Case 0
                        Select Case CurCell.Col = dgv.Columns.Count - 1
                            Case True
                                Select Case CurCell.Col
                                    Case 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Col -= 1
                                End Select
                                Select Case CurCell.Row = dgv.Rows.Count - 1
                                    Case True
                                        CurCell.Row = 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Row += 1
                                End Select
                            Case Else
                                Select Case CurCell.Col
                                    Case 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Col -= 1
                                End Select
                                Select Case CurCell.Row = dgv.Rows.Count - 1
                                    Case True
                                        CurCell.Row = 0
                                        CurCell.Col += 1
                                    Case Else
                                        CurCell.Row += 1
                                End Select
                        End Select

                    ' Direction 1 changes the cell only at the last column: the column goes to 0
                    ' and the row moves on, or wraps to (0, 0) at the last row. Everywhere else
                    ' the target is the current cell.
                    Case 1
                        Select Case CurCell.Col = dgv.Columns.Count - 1
                            Case True
                                Select Case CurCell.Col
                                    Case 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Col = 0
                                End Select

                                Select Case CurCell.Row = dgv.Rows.Count - 1
                                    Case True
                                        CurCell.Row = 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Row += 1
                                End Select
                            Case Else
                                Select Case CurCell.Col
                                    Case 0
                                        CurCell.Col = 0
                                    Case Else
                                        CurCell.Col = CurCell.Col
                                End Select

                                Select Case CurCell.Row = dgv.Rows.Count - 1
                                    Case True
                                        CurCell.Row = CurCell.Row
                                        CurCell.Col = CurCell.Col
                                    Case Else
                                        CurCell.Row = CurCell.Row
                                End Select
                        End Select

                End Select

                dgv.ClearSelection()
                ' A hidden target column is moved left. Just left of the first visible column it
                ' goes to 0; otherwise it walks to the nearest visible column, so with column 3
                ' hidden and column 2 visible the target becomes column 2.
                If dgv.Columns(CurCell.Col).Visible = False Then
                    Select Case CurCell.Col = FirstVisibleColumn - 1
                        Case True
                            CurCell.Col = 0
                        Case Else
                            Dim cel As Integer = 1
                            For pos As Integer = CurCell.Col To 1 Step -1
                                If dgv.Columns(pos - 1).Visible = True Then
                                    CurCell.Col -= cel
                                    If dgv.Columns(CurCell.Col).Visible = True Then Exit For
                                    cel += 1
                                End If
                            Next
                    End Select
                End If

                ' An assignment the grid rejects is ignored, and the current cell stays where it
                ' was.
                Try
                    dgv.CurrentCell = dgv.Rows(CurCell.Row).Cells(CurCell.Col)
                Catch ex As Exception
                End Try

            End If

            If e.KeyValue = Keys.Enter Then
                ' Opens the preset menu only for a value cell inside the grid's bounds.
                If CurCell.Row >= 0 And CurCell.Col > 0 Then
                    If CurCell.Row < dgv.Rows.Count And CurCell.Col < dgv.Columns.Count Then
                        Dim test As Boolean = CreateContextAfterKeyPress(sender)
                    End If
                End If
            End If

            If CurCell.Col > 0 And CurCell.Row > -1 Then CurCell.value = dgv.Item(CurCell.Col, CurCell.Row).Value.ToString

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enter on the last row, except in the last cell of the grid, moves the focus to row 0. The
    ''' scan starts at the current column itself, so when that column is visible and released, the
    ''' move goes to the top of the same column. The move happens only when OldCell is on the same
    ''' row, that is when Enter did not move the cell.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_KeyUp(sender As Object, e As KeyEventArgs) Handles dgvVariablePalettenlaufEinrichten.KeyUp
        Try
            If e.KeyCode = Keys.Enter Then
                With CType(sender, DataGridView)
                    If .CurrentCell IsNot Nothing Then
                        If .CurrentCell.ColumnIndex = .Columns.Count - 1 Then
                            If .CurrentCell.RowIndex = .Rows.Count - 1 Then
                                Exit Sub
                            End If
                        End If
                        If .CurrentCell.ColumnIndex <= .Columns.Count - 2 Then
                            If .CurrentCell.RowIndex = .Rows.Count - 1 Then
                                For CelPos As Integer = .CurrentCell.ColumnIndex To .Columns.Count - 1
                                    If .Columns(CelPos).Visible Then
                                        Dim ReleasedStatus As Boolean = CBool(IniRead("ReleaseStatus", CelPos.ToString, CStr(True), APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
                                        If ReleasedStatus Then
                                            If .CurrentCell.RowIndex = .Rows.Count - 1 Then
                                                If OldCell.RowIndex = .CurrentCell.RowIndex Then
                                                    .ClearSelection()
                                                    .CurrentCell = .Rows(0).Cells(CelPos)
                                                    .CurrentCell.Selected = True
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                End With
            End If

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' At CellLeave the current cell is still the one being left, so this records it for KeyUp.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellLeave
        Try
            With CType(sender, DataGridView)
                OldCell = .Rows(.CurrentCell.RowIndex).Cells(.CurrentCell.ColumnIndex)
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' A click on a name makes the grid read-only and moves the selection to column 1 of that row;
    ''' a click on a value makes it writable again. The clicked position goes to LetzteSpalte and
    ''' LetzteZeile for the menu actions.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellClick
        Try
            Dim dgv = CType(sender, DataGridView)

            If dgv.CurrentCell IsNot Nothing Then
                If e.ColumnIndex > 0 Then
                    dgv.ReadOnly = False
                Else
                    dgv.ReadOnly = True
                    Try
                        dgv.Item(0, dgv.CurrentCell.RowIndex).Selected = False
                        dgv.Item(1, dgv.CurrentCell.RowIndex).Selected = True
                    Catch ex As Exception
                    End Try
                End If
            End If

            LetzteSpalte = e.ColumnIndex
            LetzteZeile = e.RowIndex

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while BtLoadDefault is disabled, that is while defaults are shown. A value of the
    ''' recorded cell that differs from CurCell.value enables the button, and
    ''' BtLoadDefault_EnabledChanged then hides the "defaults loaded" label.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellValueChanged
        Try
            Dim dgv As DataGridView

            If BtLoadDefault.Enabled = False Then
                dgv = CType(sender, DataGridView)

                If (e.RowIndex > -1 And e.ColumnIndex > -1) Then
                    If CurCell.Col > 0 Then
                        If e.RowIndex = CurCell.Row AndAlso e.ColumnIndex = CurCell.Col Then
                            If dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString <> CurCell.value Then
                                BtLoadDefault.Enabled = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' During validation, Value still holds the committed text and the edit is in e.FormattedValue,
    ''' so this records the text before the change for CellEndEdit.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellValidating
        Try
            Dim dgv = CType(sender, DataGridView)
            If (e.RowIndex > -1 And e.ColumnIndex > 0) Then
                dgvCell.row = e.RowIndex
                dgvCell.column = e.ColumnIndex
                dgvCell.value = dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvVariablePalettenlaufEinrichten_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellBeginEdit
        ' The names column can never enter edit mode.
        If e.ColumnIndex = 0 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' After an edit, it enables BtLoadDefault when the committed text differs from the
    ''' CellValidating snapshot. On the last row it moves on to row 0 of the next released column.
    ''' Edits in the first visible column are spread to the other places by SetForAll.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvVariablePalettenlaufEinrichten.CellEndEdit
        Try
            'Eintragen eines Wertes
            With CType(sender, DataGridView)

                If .CurrentCell IsNot Nothing Then
                    If BtLoadDefault.Enabled = False Then
                        If .CurrentCell.RowIndex > -1 And .CurrentCell.ColumnIndex > -1 Then
                            If dgvCell.column > 0 Then
                                If .CurrentCell.RowIndex = dgvCell.row AndAlso .CurrentCell.ColumnIndex = dgvCell.column Then
                                    If .Rows(.CurrentCell.RowIndex).Cells(.CurrentCell.ColumnIndex).Value.ToString <> dgvCell.value Then
                                        BtLoadDefault.Enabled = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                    If .CurrentCell.ColumnIndex < .Columns.Count - 1 Then
                        If .CurrentCell.RowIndex = .Rows.Count - 1 Then

                            ' Looks for the next column whose ReleaseStatus entry is True. The
                            ' move is deferred with BeginInvoke, so it runs after the grid has
                            ' finished ending the edit rather than inside this handler.
                            For CelPos As Integer = .CurrentCell.ColumnIndex + 1 To .Columns.Count - 1
                                Dim ReleasedStatus As Boolean = CBool(IniRead("ReleaseStatus", CelPos.ToString, CStr(True), APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini"))
                                If ReleasedStatus Then
                                    .ClearSelection()
                                    Try
                                        Dim nextCol As Integer = CelPos
                                        Dim grid As DataGridView = CType(sender, DataGridView)
                                        grid.BeginInvoke(New MethodInvoker(Sub()
                                                                               Try
                                                                                   grid.CurrentCell = grid.Rows(0).Cells(nextCol)
                                                                               Catch
                                                                               End Try
                                                                           End Sub))
                                    Catch
                                    End Try
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

                ' An edit in the first visible column carries to the other places when the
                ' variable is ForAll.
                If e.ColumnIndex = FirstVisibleColumn Then
                    SetForAll(CType(sender, DataGridView), e.RowIndex, e.ColumnIndex)
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' A click on a row header (column -1) clears the current cell of the area grid.
    ''' </summary>
    Private Sub DgvMessauftragPalettenlaufBereiche_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMessauftragPalettenlaufBereiche.CellClick
        Try
            With CType(sender, DataGridView)
                If .CurrentCell IsNot Nothing Then
                    If e.ColumnIndex > -1 Then
                        .CurrentCell = .CurrentCell
                    Else
                        .CurrentCell = Nothing
                    End If
                End If
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the area grid's column widths after a checkbox edit, with the names column
    ''' filling the rest.
    ''' </summary>
    Private Sub DgvMessauftragPalettenlaufBereiche_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvMessauftragPalettenlaufBereiche.CellEndEdit
        With CType(sender, DataGridView)
            ChangeDgvWidth(CType(sender, DataGridView), False)
        End With
    End Sub

    ''' <summary>
    ''' Handles a preset menu entry. The delete entry (13) empties the cell at CurCell, and any
    ''' other entry writes its text there, so a preset with the delete entry's text counts as
    ''' delete. The first visible column is then taken from the current row, and a choice in that
    ''' column is spread by SetForAll.
    ''' </summary>
    Private Sub ContextMenuDGV_Click(sender As Object, e As EventArgs)
        Try
            Dim cmbItem As System.Windows.Forms.ToolStripMenuItem
            cmbItem = TryCast(sender, System.Windows.Forms.ToolStripMenuItem)
            With dgvVariablePalettenlaufEinrichten
                Select Case sender.ToString
                    Case Lng.PalettenlaufWerteDerVariablen(13) 'Menüeintrag "löschen"
                        .Rows(CurCell.Row).Cells(CurCell.Col).Value = ""

                    Case Else
                        .Rows(CurCell.Row).Cells(CurCell.Col).Value = cmbItem.ToString

                End Select

                For i = 1 To .ColumnCount - 1
                    If .Rows(.CurrentCell.RowIndex).Cells(i).Visible = True Then
                        FirstVisibleColumn = i
                        Exit For
                    End If
                Next

                If FirstVisibleColumn = -1 Then FirstVisibleColumn = 1

                If CurCell.Col = FirstVisibleColumn Then
                    SetForAll(dgvVariablePalettenlaufEinrichten, dgvVariablePalettenlaufEinrichten.CurrentCell.RowIndex, dgvVariablePalettenlaufEinrichten.CurrentCell.ColumnIndex)
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and shows the preset menu for a clicked value cell, first selecting only that cell. A
    ''' variable with a "|"-separated preset list makes the grid read-only, so values come only from
    ''' the menu. The menu holds a delete entry when the cell has text, then each preset, with the
    ''' preset equal to the cell checked; for "A|B|C" and a cell "B" that is delete, A, B (checked),
    ''' C. A click on column 0 only makes the grid read-only.
    ''' </summary>
    Private Function CreateContextMenu(sender As Object, e As MouseEventArgs) As Boolean
        Try

            Dim hitTest As DataGridView.HitTestInfo = Nothing
            Dim dgvCel As DataGridViewCell = Nothing

            With dgvVariablePalettenlaufEinrichten
                hitTest = .HitTest(e.Location.X, e.Location.Y)
                CurCell = New CellAdress With {.Row = hitTest.RowIndex, .Col = hitTest.ColumnIndex}

                Select Case hitTest.Type
                    Case DataGridViewHitTestType.Cell

                        dgvCel = .Rows(CurCell.Row).Cells(CurCell.Col)
                        .ClearSelection()
                        dgvCel.Selected = True

                        Select Case CurCell.Col
                            Case Is > 0
                                Select Case e.Button
                                    Case MouseButtons.Left, MouseButtons.Right
                                        taskmenu.Items.Clear()

                                        If PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> "" Then
                                            .ReadOnly = True
                                            If (.Rows(CurCell.Row).Cells(CurCell.Col).Value IsNot Nothing) Then
                                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                                    Dim item As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13))
                                                    item.BackColor = Color.FromArgb(19, 46, 53)
                                                    item.ForeColor = Color.White
                                                    AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                                    taskmenu.Items.Add(item)
                                                End If

                                            End If

                                            For i = 0 To Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|").Count - 1
                                                Dim item As New ToolStripMenuItem(Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(i))
                                                item.BackColor = Color.FromArgb(19, 46, 53)
                                                item.ForeColor = Color.White
                                                AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                                AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                                AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                                taskmenu.Items.Add(item)
                                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value = Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(i) Then
                                                    item.Checked = True
                                                    item.Select()
                                                End If
                                                If (.Rows(CurCell.Row).Cells(CurCell.Col).Value IsNot Nothing) Then
                                                    ' With an empty cell the first preset is selected,
                                                    ' so the keyboard starts there.
                                                    If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString = "" AndAlso i = 0 Then

                                                        item.Select()
                                                    End If
                                                End If
                                            Next

                                        End If
                                        taskmenu.Show(dgvVariablePalettenlaufEinrichten, e.Location)
                                End Select
                            Case Else
                                .ReadOnly = True
                        End Select

                End Select
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keyboard version of CreateContextMenu for the cell in CurCell, with the same delete entry
    ''' and presets. The menu is placed at the sum of the widths of the displayed columns up to and
    ''' including the cell, and of the heights of the displayed rows up to and including its row,
    ''' each kept within the grid size. Widths of 120, 80 and 80 with two rows of 22 give (280, 44).
    ''' It returns True in every case.
    ''' </summary>
    Private Function CreateContextAfterKeyPress(sender As Object) As Boolean
        Try

            Dim hitTest As DataGridView.HitTestInfo = Nothing
            Dim dgvCel As DataGridViewCell = Nothing

            With dgvVariablePalettenlaufEinrichten

                If CurCell.Row > -1 And CurCell.Col > -1 Then
                    dgvCel = .Rows(CurCell.Row).Cells(CurCell.Col)
                    .ClearSelection()
                    dgvCel.Selected = True

                    Select Case CurCell.Col
                        Case Is <= 0
                            .ReadOnly = True
                        Case Else
                            .ReadOnly = False
                            taskmenu.Items.Clear()

                            If PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> "" Then
                                .ReadOnly = True
                                If .Rows(CurCell.Row).Cells(CurCell.Col).Value.ToString <> "" Then
                                    Dim item As New ToolStripMenuItem(Lng.PalettenlaufWerteDerVariablen(13))
                                    item.BackColor = Color.FromArgb(19, 46, 53)
                                    item.ForeColor = Color.White
                                    AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
                                    AddHandler item.MouseLeave, AddressOf Menu_MouseLeave

                                    taskmenu.Items.Add(item)
                                End If
                                .ReadOnly = If(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString <> "", True, False)

                                For i = 0 To Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|").Count - 1
                                    Dim item As New ToolStripMenuItem(Split(PalettenDeklarierteVariablen(CurCell.Row).VorauswahlString, "|")(i))
                                    item.BackColor = Color.FromArgb(19, 46, 53)
                                    item.ForeColor = Color.White
                                    AddHandler item.Click, AddressOf ContextMenuDGV_Click
                                    AddHandler item.MouseMove, AddressOf Menu_MouseMove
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

                            Dim MenuPosition As Position_

                            For pos As Integer = 0 To CurCell.Col
                                If .Columns(pos).Displayed Then
                                    MenuPosition.X += .Columns(pos).Width
                                End If
                            Next
                            If MenuPosition.X > .Width Then MenuPosition.X = .Width

                            For pos As Integer = 0 To CurCell.Row
                                If .Rows(pos).Displayed Then
                                    MenuPosition.Y += .Rows(pos).Height
                                End If
                            Next
                            If MenuPosition.Y > .Height Then MenuPosition.Y = .Height

                            taskmenu.Show(dgvVariablePalettenlaufEinrichten, MenuPosition.X, MenuPosition.Y)
                    End Select

                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keeps the current cell off the names column by redirecting it to the first visible value
    ''' column of the same row. A value cell becomes read-only when its variable has a preset list,
    ''' so typing is blocked there. A CurCell row of -1 clears the current cell.
    ''' </summary>
    Private Sub DgvVariablePalettenlaufEinrichten_SelectionChanged(sender As Object, e As EventArgs) Handles dgvVariablePalettenlaufEinrichten.SelectionChanged
        Try
            If FirstVisibleColumn < 0 Then FirstVisibleColumn = 0
            With dgvVariablePalettenlaufEinrichten
                If CurCell.Row = -1 Then .CurrentCell = Nothing
                If .CurrentCell IsNot Nothing Then
                    Select Case .CurrentCell.ColumnIndex
                        Case -1, 0
                            .CurrentCell = .Item(FirstVisibleColumn, .CurrentCell.RowIndex)
                        Case Else
                            .CurrentCell.ReadOnly = If(PalettenDeklarierteVariablen(.CurrentCell.RowIndex).VorauswahlString <> "", True, False)
                    End Select
                End If
            End With
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each column by switching it to AllCells auto size, reading the width and switching
    ''' back to None. It adds 20 for the names column and 3 for the others, so a measured 97 becomes
    ''' 117. The names column keeps that width as its minimum, and it is then frozen (froze) or set
    ''' to fill the remaining width. Layout is resumed on failure as well.
    ''' </summary>
    Private Sub ChangeDgvWidth(dgv As DataGridView, froze As Boolean)
        Dim Pos As Integer
        Try
            dgv.SuspendLayout()
            For Pos = 0 To dgv.Columns.Count - 1
                dgv.Columns(Pos).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Dim tempWidth = dgv.Columns(Pos).Width
                dgv.Columns(Pos).AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                Select Case Pos
                    Case 0
                        dgv.Columns(Pos).Width = tempWidth + 20
                    Case Else
                        dgv.Columns(Pos).Width = tempWidth + 3
                End Select
            Next

            dgv.Columns(0).MinimumWidth = dgv.Columns(0).Width

            Select Case froze
                Case True
                    dgv.Columns(0).Frozen = True
                Case False
                    dgv.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End Select

            dgv.ResumeLayout()

        Catch ex As Exception
            dgv.ResumeLayout()
        End Try

    End Sub

    ''' <summary>
    ''' For a ForAll variable, copies the edited cell's EditedFormattedValue, which already holds
    ''' uncommitted typing, into every visible cell of the row right of FirstVisibleColumn. With
    ''' columns 1 to 4 visible and "7" typed in column 1, columns 2 to 4 get "7". Hidden cells keep
    ''' their values.
    ''' </summary>
    Private Sub SetForAll(dgv As DataGridView, iRow As Integer, iCol As Integer)
        Try
            If iCol > 0 Then
                If PalettenDeklarierteVariablen(iRow).ForAll Then
                    dgv.SuspendLayout()
                    Dim newValue As String = dgv.Rows(iRow).Cells(iCol).EditedFormattedValue

                    For i As Integer = FirstVisibleColumn + 1 To dgv.ColumnCount - 1
                        If dgv.Rows(iRow).Cells(i).Visible Then dgv.Rows(iRow).Cells(i).Value = newValue
                    Next
                    dgv.ResumeLayout()

                End If

            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the current entries as defaults. SaveLastUsedValues(True) sets CanLoadDefault, and
    ''' with asDefault LetzteEingabenSpeichern writes to ValDefault rather than to the .val path.
    ''' Disabling BtLoadDefault marks the grid as showing defaults, and the button and label show
    ''' once the file exists.
    ''' </summary>
    Private Sub BtSetDefault_Click(sender As Object, e As EventArgs) Handles BtSetDefault.Click
        Try
            SaveLastUsedValues(True)
            Dim valFile As String = Path.ChangeExtension(routineSource, ".val")
            LetzteEingabenSpeichern(valFile, True)
            BtLoadDefault.Enabled = False

            If File.Exists(ValDefault) Then
                BtLoadDefault.Visible = True
                LblDefaultIsLoaded.Visible = True
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grids from the .default file. The button is disabled only after the rebuild, so
    ''' the changes the rebuild makes are not caught by CellValueChanged, which acts only while the
    ''' button is disabled.
    ''' </summary>
    Private Sub BtLoadDefault_Click(sender As Object, e As EventArgs) Handles BtLoadDefault.Click
        Try
            VariablePalettenlaufEinrichten(True)
            BtLoadDefault.Enabled = False

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the main form again and leaves the saving to TimerMenuSchliessen, so SaveChanges runs
    ''' from a later timer tick rather than inside the close event.
    ''' </summary>
    Private Sub Me_FormClosed(sender As Object, e As Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FrmHaupt.Show()
        TimerMenuSchliessen.Start()
    End Sub

    ''' <summary>
    ''' The timer is stopped first so the saving runs once.
    ''' </summary>
    Private Sub TimerMenuSchliessen_Tick(sender As Object, e As EventArgs) Handles TimerMenuSchliessen.Tick
        Try
            TimerMenuSchliessen.Stop()
            SaveChanges()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' With a confirmed entry, it stores the last used values, writes the .val file and reads it
    ''' back, collects the area choices, updates the main form, prepares and writes the pallet run,
    ''' copies the .val file to the routine copy and starts the program. Without confirmation,
    ''' Programmabbruch runs instead. The form is disposed in both cases.
    ''' </summary>
    Private Sub SaveChanges()
        Dim method As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try

            If WerteEingegebenUndBestaetigt Then
                DefinierteAnzahlDerProgramme = AnzahlProgramme

                ' With False, CanLoadDefault is cleared, so the grid no longer counts as showing
                ' defaults.
                SaveLastUsedValues(False)
                ' The .val file must be written before RefreshValFile, which copies it over the
                ' routine copy's .val file; read back, it gives the values of every place.
                Dim valFile As String = Path.ChangeExtension(routineSource, ".val")
                LetzteEingabenSpeichern(valFile, False)
                ValDateiLesen(valFile, True)
                BelegungDerCheckBoxenErmitteln()
                FrmHaupt.WerteAnzeigen()
                StarteinstellungenPalettenlauf()
                MdlPreparePallet.PalettenVariablenImProgrammErsetzen()
                LaufTypUndBarcodeStringVariableschreiben()
                Thread.Sleep(100)

                RefreshValFile()
                FrmHaupt.ProgrammStart()
            Else
                Programmabbruch()
            End If
            Me.Dispose()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the routine's .val file over the copy's .val file, and only when the copy already has
    ''' one. It first waits while FileInUse reports the file busy, at most 41 polls of 50 ms (about
    ''' 2 s), and copies either way. Denied access is shown in a topmost message box titled with the
    ''' method name; other errors are dropped.
    ''' </summary>
    Private Sub RefreshValFile()
        Dim method As String = (New StackTrace).GetFrame(0).GetMethod.Name
        Try

            Dim copyValFile As String = Path.ChangeExtension(routineCopy, ".val")
            If File.Exists(copyValFile) Then
                Dim i As Integer = 0
                Do Until FileInUse(copyValFile) = False Or i > 40
                    i += 1
                    Thread.Sleep(50)
                Loop

                IO.File.Copy(Path.ChangeExtension(routineSource, ".val"), copyValFile, True)
            End If

        Catch ex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, method, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears PalletPlaces and closes. WerteEingegebenUndBestaetigt is still False from the build,
    ''' so SaveChanges takes the abort branch.
    ''' </summary>
    Private Sub But_Abbrechen_Click(sender As Object, e As EventArgs) Handles BtCancel.Click
        Try
            PalletPlaces = Nothing
            Me.Close()
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hover effect for menu items: the colour from AdjustColor for white and bold text.
    ''' Menu_MouseLeave sets it back to regular.
    ''' </summary>
    Private Sub Menu_MouseMove(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        item.ForeColor = AdjustColor(Color.White, Nothing, Nothing)
        item.Font = New Font(item.Font, FontStyle.Bold)

    End Sub

    Private Sub Menu_MouseLeave(sender As Object, e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

        item.ForeColor = AdjustColor(Color.Black, Nothing, Nothing)
        item.Font = New Font(item.Font, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' Keeps the rule from Load: the "defaults loaded" label shows exactly when the load button is
    ''' visible and disabled.
    ''' </summary>
    Private Sub BtLoadDefault_EnabledChanged(sender As Object, e As EventArgs) Handles BtLoadDefault.EnabledChanged
        LblDefaultIsLoaded.Visible = BtLoadDefault.Visible And Not BtLoadDefault.Enabled
    End Sub

    ''' <summary>
    ''' Reads a .val file into LaufvariablenPalettenlauf (value × place) and into a flat list in
    ''' value-major order. With 2 values and 3 places the list is Value0_0, Value0_1, Value0_2,
    ''' Value1_0, and so on. Missing counts default to 1, and a missing file gives an empty list
    ''' with the array left untouched.
    ''' </summary>
    Private Function ListOfValues(valFile As String) As List(Of String)
        Try
            If File.Exists(valFile) Then
                ReDim LaufvariablenPalettenlauf(-1, -1)
                Dim Settings As New List(Of String)
                Dim CountOfRows As Integer = IniRead("File settings", "Number of clamping places", CStr(1), valFile)
                Dim CountOfValues As Integer = IniRead("File settings", "Number of values", CStr(1), valFile)

                ReDim LaufvariablenPalettenlauf(CountOfValues - 1, CountOfRows - 1)
                For iVal As Integer = 0 To CountOfValues - 1
                    For iRow As Integer = 0 To CountOfRows - 1
                        Settings.Add(IniRead("Values settings", "Value" & iVal & "_" & iRow, "", valFile))
                        LaufvariablenPalettenlauf(iVal, iRow) = Settings.Last
                    Next
                Next

                Return Settings
            End If
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Toggles between one picture cell filling TlpPaletEinrichten and the original layout. The
    ''' first call records every original column width and row height. Maximizing zeroes the other
    ''' columns and every other row from 1 on, so row 0 keeps its height. The picture is hidden
    ''' while the layout changes.
    ''' </summary>
    Private Sub PbImage_Click(sender As Object, e As EventArgs)
        With TlpPaletEinrichten
            Dim pbImage As PictureBox = CType(sender, PictureBox)
            Try
                Dim posInAda3d As TableLayoutPanelCellPosition = .GetCellPosition(pbImage)
                pbImage.Visible = False
                .SuspendLayout()

                If tlpRowCol Is Nothing Then
                    tlpRowCol = New Utils.TlpHelper With {.Row = New List(Of Utils.TlpCells), .Col = New List(Of Utils.TlpCells)}

                    For pos As Integer = 0 To .ColumnCount - 1
                        tlpRowCol.Col.Add(New Utils.TlpCells With {.Index = pos, .Original = CInt(TlpPaletEinrichten.ColumnStyles(pos).Width), .Show = (CInt(TlpPaletEinrichten.ColumnStyles(pos).Width) > 0)})
                    Next

                    For pos As Integer = 0 To .RowCount - 1
                        tlpRowCol.Row.Add(New Utils.TlpCells With {.Index = pos, .Original = CInt(TlpPaletEinrichten.RowStyles(pos).Height), .Show = (CInt(TlpPaletEinrichten.RowStyles(pos).Height) > 0)})
                    Next

                End If


                If ImgMaximized = False Then
                    For ColPos As Integer = 0 To .ColumnCount - 1
                        If ColPos <> posInAda3d.Column Then
                            .ColumnStyles(ColPos).Width = 0
                        End If
                    Next

                    For RowPos As Integer = 1 To .RowCount - 1
                        If RowPos <> posInAda3d.Row Then
                            .RowStyles(RowPos).Height = 0
                        End If
                    Next
                Else
                    For ColPos As Integer = 0 To tlpRowCol.Col.Count - 1
                        .ColumnStyles(ColPos).Width = tlpRowCol.Col(ColPos).Original
                    Next

                    For RowPos As Integer = 1 To tlpRowCol.Row.Count - 1
                        .RowStyles(RowPos).Height = tlpRowCol.Row(RowPos).Original
                    Next
                End If
                ImgMaximized = Not ImgMaximized
            Catch ex As Exception
                Mdl_ErrorLog.WriteError(ex.Message, False, False)
            Finally
                .ResumeLayout()
                pbImage.Visible = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Confirms the entry; the close path then runs SaveChanges with the confirmed branch.
    ''' </summary>
    Private Sub BtOk_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        WerteEingegebenUndBestaetigt = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Writes both grids into the routine's .val file, or with asDefault into the .default file
    ''' beside it, in the layout ValDateiLesen reads back: one clamping place per value column,
    ''' each area as 1 (checked) or 0, and the value of variable n at place p under Value{n}_{p}.
    ''' </summary>
    Private Sub LetzteEingabenSpeichern(valFile As String, asDefault As Boolean)
        Try
            ' With asDefault the valFile argument is ignored and the .default path is used.
            Dim target As String = If(asDefault, ValDefault, valFile)
            If String.IsNullOrEmpty(target) Then Exit Sub

            ' One place per value column, without the names column and never below 0.
            Dim placeCount As Integer = Math.Max(dgvVariablePalettenlaufEinrichten.ColumnCount - 1, 0)
            ' The counts are capped by both the declared array and the grid rows, so neither is
            ' indexed past its end.
            Dim areaCount As Integer = Math.Min(If(PalettenDeklarierteBereiche Is Nothing, 0, PalettenDeklarierteBereiche.Length), dgvMessauftragPalettenlaufBereiche.RowCount)
            Dim valueCount As Integer = Math.Min(If(PalettenDeklarierteVariablen Is Nothing, 0, PalettenDeklarierteVariablen.Length), dgvVariablePalettenlaufEinrichten.RowCount)

            IniWrite("File settings", "Number of clamping places", CStr(placeCount), target)
            IniWrite("File settings", "Number of areas", CStr(areaCount), target)
            IniWrite("File settings", "Number of values", CStr(valueCount), target)

            For i As Integer = 0 To areaCount - 1
                ' An unset checkbox value counts as unchecked.
                Dim chk As Boolean = CBool(If(dgvMessauftragPalettenlaufBereiche.Rows(i).Cells("BereicheWahl").Value, False))
                IniWrite("Areas settings", "Area" & i, If(chk, "1", "0"), target)
            Next

            For i As Integer = 0 To valueCount - 1
                For place As Integer = 0 To placeCount - 1
                    IniWrite("Values settings", "Value" & i & "_" & place, CStr(dgvVariablePalettenlaufEinrichten.Rows(i).Cells("VariablenWerte" & (place + 1)).Value), target)
                Next
            Next
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the shown entries as the last used ones in LastUsedValues.dat, keyed by the shown
    ''' text of each variable and area, which EintraegeDarstellen proposes again. A variable takes
    ''' the value of the first visible place. With asDefault the grid counts as showing the
    ''' defaults, so a rebuild does not put last used values over them.
    ''' </summary>
    Private Sub SaveLastUsedValues(asDefault As Boolean)
        Try
            Dim lastUsedFile As String = APPSetting.FolderAlleUserEinstellungen & "LastUsedValues.dat"
            ' The first visible place stands for all places; column 1 is used when none has been
            ' found yet.
            Dim col As Integer = If(FirstVisibleColumn > 0, FirstVisibleColumn, 1)

            With dgvVariablePalettenlaufEinrichten
                Dim valueCount As Integer = Math.Min(If(PalettenDeklarierteVariablen Is Nothing, 0, PalettenDeklarierteVariablen.Length), .RowCount)
                ' Values are written only when that column exists in the grid.
                If col < .ColumnCount Then
                    For i As Integer = 0 To valueCount - 1
                        IniWrite("Values", CStr(.Rows(i).Cells("Variablen").Value), CStr(.Rows(i).Cells(col).Value), lastUsedFile)
                    Next
                End If
            End With

            With dgvMessauftragPalettenlaufBereiche
                Dim areaCount As Integer = Math.Min(If(PalettenDeklarierteBereiche Is Nothing, 0, PalettenDeklarierteBereiche.Length), .RowCount)
                For i As Integer = 0 To areaCount - 1
                    IniWrite("Areas", CStr(.Rows(i).Cells("Bereiche").Value), CStr(.Rows(i).Cells("BereicheWahl").Value), lastUsedFile)
                Next
            End With

            ' Marks whether the grid now shows defaults, which EintraegeDarstellen checks before
            ' proposing last used values.
            CanLoadDefault = asDefault
        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Class
