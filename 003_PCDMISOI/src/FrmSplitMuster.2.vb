' Edits the pattern that splits a barcode into variables: a grid holds each variable's ID, start
' position, section length and number, and two radio buttons choose splitting by a separator
' string or by fixed lengths. Load copies BarcodeSplitParameter into the grid and controls, takes
' over the position of FrmEinstellungen and hides it. OK writes the grid back into
' BarcodeSplitParameter and closes, and closing always shows FrmEinstellungen again at this form's
' position. The shared field OldCell, set by mouse-down, begin-edit and selection changes, marks
' the cell that the next edit check or context-menu choice acts on. A right-click on a number cell
' offers numbers to assign, and a click outside the cells offers importing variable names from the
' flow-control commands of a part program.
Imports System.ComponentModel
Imports System.Threading

Public Class FrmSplitMuster
    ''' <summary>
    ''' True from construction until Load reaches its end; the radio-button and count-box handlers
    ''' exit while it is True, so filling the controls in Load does not resize columns or rebuild
    ''' rows.
    ''' </summary>
    Private WirdGeladen As Boolean = True
    ''' <summary>
    ''' One context menu is reused for every click; MouseDown empties and refills it each time
    ''' before showing it.
    ''' </summary>
    Private taskmenu As ContextMenuStrip
    ''' <summary>
    ''' Holds a reference to a grid cell, not a copy of its value, so reading OldCell.Value later
    ''' gives that cell's current content. Menu clicks and the edit checks use its RowIndex to find
    ''' the row they change.
    ''' </summary>
    Private OldCell As DataGridViewCell
    Private CurCell As DataGridViewCell

#Region "Start"

    ''' <summary>
    ''' The grid columns must exist before rows are filled and headers are translated, because every
    ''' later step looks cells up by these column names.
    ''' </summary>
    Private Sub FrmSplitMuster_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            WirdGeladen = True

            'Die Contextmenustrips für die Selektion in der Datagridview Methoden erstellen
            taskmenu = New ContextMenuStrip

            With DgvVariablen

                .ClearSelection()
                ' Creates four unbound columns; the names given here are the keys used by every
                ' Cells("...") and Columns("...") lookup in this form, so renaming one means
                ' changing all of them.
                .ColumnCount = 4
                .Columns.Item(0).Name = "VariableID"
                .Columns.Item(1).Name = "BarcodeAbschnittStart"
                .Columns.Item(2).Name = "BarcodeAbschnittsLaenge"
                .Columns.Item(3).Name = "VariableNumber"

                For Each objColumn As DataGridViewColumn In .Columns
                    objColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                    objColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                    ' Column 0 is VariableID and keeps the default left alignment; the three
                    ' numeric columns are centred.
                    If objColumn.Index > 0 Then
                        objColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    End If
                Next

                .BackgroundColor = Me.BackColor
                ' The four arrays of BarcodeSplitParameter must each hold at least VariablenAnzahl
                ' elements; a shorter array throws in the loop below and the Catch logs it,
                ' leaving the form only partly filled.
                .RowCount = BarcodeSplitParameter.VariablenAnzahl

                For i = 0 To BarcodeSplitParameter.VariablenAnzahl - 1
                    .Rows(i).Cells("VariableID").Value = BarcodeSplitParameter.VariablenIDs(i)
                    .Rows(i).Cells("VariableNumber").Value = BarcodeSplitParameter.VariablenNummern(i)
                    .Rows(i).Cells("BarcodeAbschnittsLaenge").Value = BarcodeSplitParameter.AbschnittsLaenge(i)
                    .Rows(i).Cells("BarcodeAbschnittStart").Value = BarcodeSplitParameter.AbschnittStart(i)
                Next

            End With

            'Die Texte einsetzen
            '-------------------
            Me.Text = Lng.Einstellungen.Item(50)
            ' Captions are taken by fixed index from Lng.Einstellungen, entries 50 to 60 in this
            ' method; entry 102 is the import menu caption and is also compared on click.
            RbByChars.Text = Lng.Einstellungen.Item(51)
            RbByLength.Text = Lng.Einstellungen.Item(52)
            LblTrennzeichen.Text = Lng.Einstellungen.Item(53)
            LblVariablenCount.Text = Lng.Einstellungen.Item(54)

            With Me.DgvVariablen
                .Columns("VariableID").HeaderText = Lng.Einstellungen.Item(55)
                .Columns("VariableNumber").HeaderText = Lng.Einstellungen.Item(56)
                .Columns("BarcodeAbschnittsLaenge").HeaderText = Lng.Einstellungen.Item(57)
                .Columns("BarcodeAbschnittStart").HeaderText = Lng.Einstellungen.Item(58)
            End With

            'Die Buttons übersetzen
            '----------------------
            BtOk.Text = Lng.Einstellungen.Item(59)
            BtCancel.Text = Lng.Einstellungen.Item(60)

            'Die Rb als erstes festlegen
            Select Case BarcodeSplitParameter.MusterType
                Case MusterTypes.NachLaenge
                    RbByLength.Checked = True

                Case MusterTypes.NachTrennzeichen
                    RbByChars.Checked = True
            End Select

            TbTrennzeichen.Visible = RbByChars.Checked
            LblTrennzeichen.Visible = RbByChars.Checked

            'Das Trennzeichen einsetzen
            '--------------------------
            TbTrennzeichen.Text = BarcodeSplitParameter.TrennString

            'Die Einstellung für die Variablenanzahl
            '---------------------------------------
            TbVariablenCount.Text = BarcodeSplitParameter.VariablenAnzahl

            ObjekteSichtbarUnsichtbar()

            'Formattierung Datagridview
            '--------------------------
            Dim ValueHasChanged As Boolean = False
            ValueHasChanged = MdlDGV.DgvFormat(Me.DgvVariablen)

            'Position von OrgForm übernehmen und OrgForm ausblenden
            '------------------------------------------------------
            With FrmEinstellungen
                ' Negative coordinates are clamped to 0 so the form is never placed past the left
                ' or top screen edge; for example a settings form at Left = -8 puts this form at
                ' Left = 0.
                If .Left < 0 Then
                    Me.Left = 0
                Else
                    Me.Left = .Left
                End If

                If .Top < 0 Then
                    Me.Top = 0
                Else
                    Me.Top = .Top
                End If

                ' The settings form stays hidden while this form is open and is shown again in
                ' FrmSplitMuster_FormClosed.
                .Hide()
            End With

            Me.Refresh()

            WirdGeladen = False

        Catch ex As Exception
            ' Like every handler in this form, the exception is logged with its stack trace and
            ' swallowed, so a failure leaves the controls in whatever state they had reached.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' In separator mode the start and length columns are hidden, since splitting there does not
    ''' use them, and the separator box is shown; in length mode the reverse holds. Widths are
    ''' shares of the grid width: hidden gives VariableID 66 percent with the number column filling
    ''' the rest; visible gives VariableID half, number and start a sixth each, and length filling
    ''' the rest. For a 600-pixel grid that is 300, 100, 100 and about 100, or 396 and the rest when
    ''' hidden.
    ''' </summary>
    Private Sub ObjekteSichtbarUnsichtbar()
        ' Serves only as a Case label, so the second branch below matches a visible length column.
        Const ChangeVisible As Boolean = True

        Try
            With DgvVariablen
                .Columns("BarcodeAbschnittsLaenge").Visible = Not RbByChars.Checked
                .Columns("BarcodeAbschnittStart").Visible = Not RbByChars.Checked

                Select Case .Columns("BarcodeAbschnittsLaenge").Visible
                    Case False
                        ' The Double product is converted to the Integer Width by rounding, for
                        ' example 601 * 0.66 = 396.66 gives 397.
                        .Columns("VariableID").Width = .Width * 0.66
                        .Columns("VariableNumber").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                    Case ChangeVisible
                        .Columns("VariableID").Width = .Width * 0.5
                        .Columns("VariableNumber").Width = .Width * 0.5 / 3
                        .Columns("BarcodeAbschnittStart").Width = .Width * 0.5 / 3
                        .Columns("BarcodeAbschnittsLaenge").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                End Select

            End With

            TbTrennzeichen.Visible = RbByChars.Checked
            LblTrennzeichen.Visible = RbByChars.Checked

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Runs only for user changes after Load; both radio handlers do the same so either button's
    ''' change relays out the grid.
    ''' </summary>
    Private Sub RbtNachTrennzeichenTrennen_CheckedChanged(sender As Object, e As EventArgs) Handles RbByChars.CheckedChanged
        Try
            If WirdGeladen = True Then Exit Sub

            ObjekteSichtbarUnsichtbar()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors the separator handler; switching modes raises both events, and each re-applies the
    ''' same layout.
    ''' </summary>
    Private Sub RbtAbschnitteNachLaengeDefinieren_CheckedChanged(sender As Object, e As EventArgs) Handles RbByLength.CheckedChanged
        Try
            If WirdGeladen = True Then Exit Sub

            ObjekteSichtbarUnsichtbar()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Any mouse press clears the selection and rebuilds the menu. A hit on a cell selects it and
    ''' stores it in OldCell; a press outside every cell, with any button, shows only the import
    ''' entry.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_MouseDown(sender As Object, e As MouseEventArgs) Handles DgvVariablen.MouseDown
        ' Serves only as a Case label for separator mode in the two Select blocks below.
        Const LimitetMenu As Boolean = True

        Try
            Dim TaskGroupHitTest As DataGridView.HitTestInfo = Nothing
            Dim TaskGroupCell As DataGridViewCell = Nothing
            Dim nMenuItem As ToolStripMenuItem

            Dim MenuEntries As New List(Of String)

            With DgvVariablen

                .ClearSelection()

                ' Das Kontextmenü leert sich (sonst werden immer mehr Einträge erzeugt!
                taskmenu.Items.Clear()


                ' Die Cell wird selektiert
                '-------------------------
                TaskGroupHitTest = .HitTest(e.Location.X, e.Location.Y)

                If TaskGroupHitTest.Type = DataGridViewHitTestType.Cell Then
                    TaskGroupCell = .Rows(TaskGroupHitTest.RowIndex).Cells(TaskGroupHitTest.ColumnIndex)

                    ' Die Cell wird selektiert und als OldCell gemerkt
                    '--------------------------------------------------
                    TaskGroupCell.Selected = True

                    OldCell = .Rows(TaskGroupHitTest.RowIndex).Cells(TaskGroupHitTest.ColumnIndex)

                    ' ReadOnly applies to the whole grid: pressing an ID cell allows typing, while
                    ' pressing a number cell blocks it, so numbers are set only through the menu.
                    ' Start and length cells are made editable by the SelectionChanged handler.
                    Select Case .Columns(TaskGroupHitTest.ColumnIndex).Name

                        Case "VariableID"
                            .ReadOnly = False

                        Case "VariableNumber"

                            .ReadOnly = True

                            ' A row needs a non-empty VariableID before it can get a number; an
                            ' empty cell counts as empty because VB compares Nothing equal to the
                            ' empty string. The operator And evaluates both sides.
                            If Not IsNothing(.Rows(TaskGroupHitTest.RowIndex).Cells("VariableID").Value) And _
                                   Not .Rows(TaskGroupHitTest.RowIndex).Cells("VariableID").Value = "" Then

                                If e.Button = MouseButtons.Right Then

                                    'Filtert den Menuitem
                                    'Das Menü soll nur welche anzeigen, die noch nicht vergeben sind
                                    Dim MaxNr As Integer = 0
                                    For i = 0 To .RowCount - 1
                                        If Not IsNothing(.Rows(i).Cells("VariableID").Value) And Not .Rows(i).Cells("VariableID").Value = "" Then
                                            Select Case RbByChars.Checked
                                                Case False
                                                    If IsNumeric(.Rows(i).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                        If .Rows(i).Cells("BarcodeAbschnittsLaenge").Value > 0 Then
                                                            If Not IsNothing(.Rows(i).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                                If IsNumeric(.Rows(i).Cells("VariableNumber").Value) Then
                                                                    If .Rows(i).Cells("VariableNumber").Value > MaxNr Then
                                                                        MaxNr = .Rows(i).Cells("VariableNumber").Value
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If

                                                Case LimitetMenu
                                                    If IsNumeric(.Rows(i).Cells("VariableNumber").Value) Then
                                                        If .Rows(i).Cells("VariableNumber").Value > MaxNr Then
                                                            MaxNr = .Rows(i).Cells("VariableNumber").Value
                                                        End If
                                                    End If
                                            End Select

                                        End If
                                    Next


                                    ' Offers the numbers 1 to MaxNr + 1, but never RowCount + 1:
                                    ' the entry i + 1 for i = RowCount is added only if MaxNr <
                                    ' RowCount, which cannot hold once i has reached RowCount.
                                    ' With three rows and numbers 1 and 2 given, MaxNr is 2 and
                                    ' the menu lists 1, 2 and 3; with no numbers it lists only 1.
                                    ' In length mode the list is built only if the clicked row's
                                    ' length is numeric, otherwise only the empty entry appears.
                                    Select Case RbByChars.Checked
                                        Case False
                                            If IsNumeric(.Rows(TaskGroupHitTest.RowIndex).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                If Not IsNothing(.Rows(TaskGroupHitTest.RowIndex).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                    For i = 0 To MaxNr
                                                        Select Case i = .RowCount
                                                            Case True
                                                                If MaxNr < .RowCount Then MenuEntries.Add(CStr(i + 1))
                                                            Case Else
                                                                MenuEntries.Add(CStr(i + 1))
                                                        End Select
                                                    Next

                                                End If
                                            End If

                                        Case LimitetMenu
                                            'Die Einträge zum Menü hinzufügen
                                            '---------------------------------
                                            For i = 0 To MaxNr
                                                Select Case i = .RowCount
                                                    Case True
                                                        If MaxNr < .RowCount Then MenuEntries.Add(CStr(i + 1))
                                                    Case Else
                                                        MenuEntries.Add(CStr(i + 1))
                                                End Select
                                            Next

                                    End Select


                                    ' Einen leeren Eintrag zum Löschen der Nummer hinzufügen
                                    MenuEntries.Add(Nothing)

                                    ' Each item calls ContextMenuVariablenAnzahl_Click, which
                                    ' decides by the item's caption whether to assign a number,
                                    ' import names or delete.
                                    For i = 0 To MenuEntries.Count - 1
                                        nMenuItem = New ToolStripMenuItem(MenuEntries(i))

                                        AddHandler nMenuItem.Click, AddressOf ContextMenuVariablenAnzahl_Click

                                        taskmenu.Items.Add(nMenuItem)

                                        ' Sets the caption colour of the item just added to black.
                                        taskmenu.Items(taskmenu.Items.Count - 1).ForeColor = Color.Black


                                    Next
                                    ' Das Menü wird eingeblendet
                                    '---------------------------
                                    taskmenu.Show(DgvVariablen, e.Location)
                                End If
                            End If

                        Case Else
                    End Select

                Else
                    ' A press outside the cells offers only the import entry, whose caption comes
                    ' from Lng.Einstellungen entry 102; the click handler compares against that
                    ' same text.
                    nMenuItem = New ToolStripMenuItem(Lng.Einstellungen.Item(102))
                    AddHandler nMenuItem.Click, AddressOf ContextMenuVariablenAnzahl_Click
                    taskmenu.Items.Add(nMenuItem)
                    taskmenu.Items(taskmenu.Items.Count - 1).ForeColor = Color.Black

                    ' Das Menü wird eingeblendet
                    '---------------------------
                    taskmenu.Show(DgvVariablen, e.Location)


                End If

            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares each row's number as text with myStr and returns True at the first match; empty
    ''' cells are skipped, and an exception is logged and gives False.
    ''' </summary>
    Private Function NummerWurdeSchonVergeben(ByVal myStr As String) As Boolean

        Try

            With DgvVariablen

                For R = 0 To .RowCount - 1
                    If Not IsNothing(.Rows.Item(R).Cells("VariableNumber").Value) Then
                        If .Rows.Item(R).Cells("VariableNumber").Value.ToString = myStr Then
                            Return True
                        End If
                    End If
                Next

            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Normalises the typed count and then sets the row count to it. The new Text set inside
    ''' EintragGetestetZahlErkannt raises this handler again, so the inner call resizes the grid
    ''' first and the outer one repeats it: "3.7" becomes "4" and four rows, "0" or "abc" become
    ''' "1". Reducing the count drops rows from the end together with their values.
    ''' </summary>
    Private Sub TbxVariablenAnzahl_TextChanged(sender As Object, e As EventArgs) Handles TbVariablenCount.TextChanged
        Try
            If WirdGeladen Then Exit Sub

            EintragGetestetZahlErkannt(TbVariablenCount, sender.Text, "Text")

            With Me.DgvVariablen

                ' Es entspricht der Eingabe
                .RowCount = TbVariablenCount.Text
                .ClearSelection()

            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Always returns True; callers use it only for its effect on myObject. With "Text", an empty
    ''' or non-numeric string sets the text to 1. With "Value", a non-numeric string sets the cell
    ''' to 1, and an empty one clears the cell and OldCell, renumbering the grid when OldCell held a
    ''' variable number.
    ''' </summary>
    Private Function EintragGetestetZahlErkannt(ByVal myObject As Object, ByVal curStr As String, ByVal Propertie As String) As Boolean
        ' The replacement written for any invalid or too-small entry.
        Const ValueIsCorrect = 1

        Try
            With myObject

                Select Case IsNumeric(curStr)

                    Case False
                        Select Case Propertie
                            Case "Value"
                                Select Case curStr
                                    Case Nothing, ""
                                        ' Before a numeric variable number is cleared,
                                        ' WertGeloeschtEintraegeAktualisieren moves every higher
                                        ' number down by one, so the numbers stay without gaps.
                                        If OldCell.OwningColumn.Name = "VariableNumber" AndAlso IsNumeric(OldCell.Value) Then WertGeloeschtEintraegeAktualisieren(OldCell.Value, curStr)
                                        .Value = Nothing


                                        ' OldCell is normally the same cell as myObject, set by
                                        ' CellBeginEdit, so both clear that one cell.
                                        OldCell.Value = Nothing

                                    Case Else
                                        .Value = ValueIsCorrect

                                End Select


                            Case "Text"
                                Select Case Propertie
                                    Case Nothing, ""
                                        .Text = Nothing
                                    Case Else
                                        .Text = ValueIsCorrect

                                End Select

                        End Select

                    Case True

                        ' curStr is numeric here, so the text is compared as a number: "-3" or
                        ' "0.4" become 1.
                        Select Case curStr < 1
                            Case True
                                Select Case Propertie
                                    Case "Value"
                                        .Value = ValueIsCorrect
                                    Case "Text"
                                        .Text = ValueIsCorrect

                                End Select
                            Case Else
                                Select Case Propertie
                                    Case "Value"
                                        ' CLng rounds to the nearest whole number with halves
                                        ' going to the even one, so "2.5" gives 2, "3.5" gives 4
                                        ' and "7" stays 7. A value beyond the Long range throws,
                                        ' and the Catch logs it and leaves the entry as typed.
                                        .Value = CLng(curStr) \ 1
                                    Case "Text"
                                        .Text = CLng(curStr) \ 1

                                End Select

                        End Select

                End Select

            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Uppercases a VariableID cell, so "var_a" becomes "VAR_A"; an empty cell stays empty. Refresh
    ''' repaints the grid with the new text.
    ''' </summary>
    Private Sub EintraegePruefen(iRow As Integer, iCol As Integer)
        Dim testen As Action = Sub()

                                   'Die Entry auf tippfehler testen
                                   '-------------------------------
                                   With Me.DgvVariablen
                                       If IsNothing(.Rows(iRow).Cells(iCol).Value) Then
                                           .Rows(iRow).Cells(iCol).Value = Nothing
                                       Else
                                           Dim CurStr As String = .Rows(iRow).Cells(iCol).Value.ToString.ToUpper
                                           .Rows(iRow).Cells(iCol).Value = CurStr
                                       End If
                                       .Refresh()
                                   End With
                               End Sub
        Try
            ' Invoke runs the action on the form's thread and waits for it; called from the UI
            ' thread, as here, it runs at once.
            Me.Invoke(testen)

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Records which cell is being edited so CellEndEdit and ChkVNewValue can check the right row
    ''' after the edit.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DgvVariablen.CellBeginEdit
        Try
            With DgvVariablen
                OldCell = .Rows(e.RowIndex).Cells(e.ColumnIndex)
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the ended edit by column: IDs are uppercased, numbers are made unique, start and
    ''' length are normalised to whole numbers of at least 1. ChkVNewValue then repeats the check
    ''' for the column of the selected cell.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariablen.CellEndEdit
        Const ReplaceValue As Boolean = True

        Try
            With DgvVariablen

                Select Case .Columns(e.ColumnIndex).Name

                    Case "VariableID"
                        EintraegePruefen(e.RowIndex, e.ColumnIndex)

                    Case "VariableNumber"

                        Dim ValueSchonVergeben As Boolean
                        ' Clears the same number from any other row so each number belongs to one
                        ' row only.
                        ValueSchonVergeben = EintragSchonVergeben(OldCell.Value)

                        Dim TypeIsNumeric As Boolean = IsNumeric(OldCell.Value)

                        Select Case TypeIsNumeric
                            Case False

                            Case ReplaceValue
                                Dim WertNeuGroesserAlsAlt As Object
                                ' The comparison is late-bound on the two cell values, so numeric
                                ' text and numbers compare as numbers.
                                WertNeuGroesserAlsAlt = (OldCell.Value > .Rows.Item(e.RowIndex).Cells("VariableNumber").Value)

                                Select Case WertNeuGroesserAlsAlt
                                    Case True
                                        WertGeloeschtEintraegeAktualisieren(OldCell.Value, .Rows.Item(e.RowIndex).Cells("VariableNumber").Value)
                                    Case False


                                End Select
                        End Select

                    Case "BarcodeAbschnittsLaenge"
                        ' Examples: "abc" and "0" become 1, "4.6" becomes 5, and an empty entry
                        ' clears the cell.
                        EintragGetestetZahlErkannt(.Rows.Item(e.RowIndex).Cells("BarcodeAbschnittsLaenge"), .Rows.Item(e.RowIndex).Cells("BarcodeAbschnittsLaenge").Value, "Value")

                    Case "BarcodeAbschnittStart"
                        EintragGetestetZahlErkannt(.Rows.Item(e.RowIndex).Cells("BarcodeAbschnittStart"), .Rows.Item(e.RowIndex).Cells("BarcodeAbschnittStart").Value, "Value")


                End Select

            End With

            ' The second pass sees values already normalised, so for start and length cells it
            ' leaves them as they are.
            ChkVNewValue()


        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's caption: a number is given to OldCell's row, the import
    ''' caption reads names from a part program, and any other caption, such as the empty entry,
    ''' deletes the number of OldCell's row.
    ''' </summary>
    Private Sub ContextMenuVariablenAnzahl_Click(sender As Object, e As EventArgs)
        ' Serves only as a Case label for numeric captions.
        Const VariableNumberHasBeenClicked As Boolean = True
        Try
            With DgvVariablen
                Select Case IsNumeric(sender.ToString)

                    Case False
                        Select Case sender.ToString

                            Case Lng.Einstellungen.Item(102)

                                Dim openfile As New OpenFileDialog

                                'Auswahlfenster für ein Part Programm anzeigen
                                '---------------------------------------------
                                Dim KeinProgrammOffen As Boolean = IsNothing(PCD.App.ActivePartProgram)
                                If KeinProgrammOffen Then
                                    openfile.Filter = Lng.SpeichernLadenMenu.Item(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu.Item(9) & "|*.*"
                                    openfile.Multiselect = False
                                    Dim result As DialogResult
                                    result = openfile.ShowDialog()

                                    'Part Programm öffnen
                                    '--------------------
                                    If result = DialogResult.OK Then

                                        PCD.Part = PCD.App.PartPrograms.Open(openfile.FileName, "OFFLINE")
                                        ' Waits half a second after opening before the active
                                        ' program is read.
                                        Thread.Sleep(500)
                                    End If
                                End If


                                ' If the dialog was cancelled or opening failed there is no active
                                ' program, and the grid is only refreshed.
                                If Not IsNothing(PCD.App.ActivePartProgram) Then

                                    PCD.Part = PCD.App.ActivePartProgram

                                    Dim Variablenname As String = String.Empty


                                    'Variablennamen aus den Befehlen des Part Programms übernehmen
                                    '-------------------------------------------------------------
                                    PCD.Cmds = PCD.Part.Commands
                                    ' The command collection is indexed from 1 to Count.
                                    For i = 1 To PCD.Cmds.Count

                                        PCD.Cmd = PCD.Cmds.Item(i)

                                        Dim NameExists As Boolean = False


                                        ' Only flow-control commands contribute names; the left
                                        ' side of their expression is taken as the variable name.
                                        If PCD.Cmd.IsFlowControl Then
                                            Variablenname = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression

                                            ' Testen, ob der Variablenname schon in der Liste drin steht oder nicht
                                            '-----------------------------------------------------------------------
                                            NameExists = False
                                            ' Names are matched case-insensitively, so a name
                                            ' differing only in case from an existing VariableID
                                            ' is not added twice. A row with an empty VariableID
                                            ' does not end the import.
                                            For C = 0 To .RowCount - 1
                                                If .Rows(C).Cells(0).Value?.ToString.ToUpper = Variablenname.ToUpper Then
                                                    NameExists = True
                                                    Exit For
                                                End If
                                            Next

                                            If Not NameExists Then
                                                ' New names go into a new row at the end with only
                                                ' the ID set; number, start and length stay empty
                                                ' until the user fills them.
                                                .Rows.Add()
                                                .Rows(.RowCount - 1).Cells("VariableID").Value = Variablenname
                                            End If

                                        End If

                                    Next

                                    ' Keeps the count box equal to the row count; the TextChanged
                                    ' this raises sets RowCount to the same value.
                                    TbVariablenCount.Text = .RowCount

                                    If KeinProgrammOffen Then
                                        ' Closes the program only when this handler opened it, and
                                        ' waits half a second afterwards.
                                        PCD.Part.Quit()
                                        Thread.Sleep(500)
                                    End If
                                End If

                                .Refresh()

                            Case Else

                                'Wenn ein Eintrag gelöscht wurde, dann müssen alle Einträge aktualisiert werden
                                Dim CellToDelete As DataGridViewCell = .Rows(OldCell.RowIndex).Cells("VariableNumber")

                                For R = 0 To .RowCount - 1

                                    'Alle größeren müssen kleiner werden
                                    Dim CellToChange As DataGridViewCell = .Rows(R).Cells("VariableNumber")
                                    If IsNumeric(CellToChange.Value) AndAlso IsNumeric(CellToDelete.Value) AndAlso CInt(CellToChange.Value) > CInt(CellToDelete.Value) Then
                                        CellToChange.Value = CellToChange.Value - 1
                                    End If
                                Next

                                CellToDelete.Value = Nothing

                        End Select

                    Case VariableNumberHasBeenClicked
                        ' Stores the chosen number as text in OldCell's row. ChkVNewValue then
                        ' clears that number from any other row: rows numbered 1, 2, 3 where row
                        ' three picks 2 end as 1, empty, 2.
                        .Rows(OldCell.RowIndex).Cells("VariableNumber").Value = sender.ToString

                End Select

            End With

            ChkVNewValue()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Re-checks the cell in OldCell's row, choosing the check by the column of the first selected
    ''' cell; with no selection it does nothing.
    ''' </summary>
    Private Sub ChkVNewValue()
        Const ValueHasBeenReplaced As Boolean = True

        Try
            With DgvVariablen
                If .SelectedCells.Count > 0 Then

                    Select Case .Columns(.SelectedCells(0).ColumnIndex).Name

                        Case "VariableID"
                            EintraegePruefen(OldCell.RowIndex, OldCell.ColumnIndex)

                        Case "VariableNumber"

                            Dim ValueSchonVergeben As Boolean
                            ' Passes the row's current number; a matching number in any other row
                            ' is cleared.
                            ValueSchonVergeben = EintragSchonVergeben(.Rows.Item(OldCell.RowIndex).Cells("VariableNumber").Value)

                            Dim TypeIsNumeric As Boolean = IsNumeric(OldCell.Value)

                            Select Case TypeIsNumeric
                                Case False

                                Case ValueHasBeenReplaced
                                    Dim WertNeuGroesserAlsAlt As Object
                                    WertNeuGroesserAlsAlt = (OldCell.Value > .Rows.Item(OldCell.RowIndex).Cells("VariableNumber").Value)

                                    Select Case WertNeuGroesserAlsAlt
                                        Case True
                                            WertGeloeschtEintraegeAktualisieren(OldCell.Value, .Rows.Item(OldCell.RowIndex).Cells("VariableNumber").Value)
                                        Case False

                                    End Select
                            End Select


                        Case "BarcodeAbschnittsLaenge"
                            EintragGetestetZahlErkannt(.Rows.Item(OldCell.RowIndex).Cells("BarcodeAbschnittsLaenge"), .Rows.Item(OldCell.RowIndex).Cells("BarcodeAbschnittsLaenge").Value, "Value")

                        Case "BarcodeAbschnittStart"
                            EintragGetestetZahlErkannt(.Rows.Item(OldCell.RowIndex).Cells("BarcodeAbschnittStart"), .Rows.Item(OldCell.RowIndex).Cells("BarcodeAbschnittStart").Value, "Value")

                    End Select
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Moves every number larger than OldCell's current value down by one, and a 1 that is larger
    ''' is cleared rather than set to 0. With OldCell at 2, numbers 1, 3 and 4 become 1, 2 and 3.
    ''' </summary>
    Private Sub WertGeloeschtEintraegeAktualisieren(OldValue As String, NewValue As String)
        Try
            With Me.DgvVariablen
                For R = 0 To .RowCount - 1
                    Dim CellToChange As DataGridViewCell = .Rows(R).Cells("VariableNumber")

                    ' Empty cells are skipped; a Nothing value gives Nothing through the
                    ' null-conditional operators, which VB compares equal to the empty string.
                    If Not CellToChange?.Value?.ToString = "" Then
                        ' A non-numeric value throws on conversion; the Catch logs it and the rows
                        ' after it stay unchanged.
                        Select Case CInt(CellToChange.Value?.ToString) > CInt(OldCell.Value?.ToString)
                            Case True
                                Select Case CInt(CellToChange.Value?.ToString)
                                    Case 1
                                        CellToChange.Value = Nothing
                                    Case Else
                                        CellToChange.Value = CInt(CellToChange.Value?.ToString) - 1

                                End Select

                            Case Else


                        End Select

                    End If
                Next


            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Searches the rows other than OldCell's row for the number Eintrag; the first match is
    ''' cleared and True returned, so only one duplicate is removed per call. An empty entry breaks
    ''' into an attached debugger and returns False, and a non-numeric entry matches nothing.
    ''' </summary>
    Private Function EintragSchonVergeben(Eintrag As String) As Boolean
        Const NewValueIsNumeric As Boolean = True

        Try
            With Me.DgvVariablen

                ' For strings VB treats Nothing and the empty string as equal, so both tests catch
                ' the same cases.
                Select Case Eintrag = "" Or Eintrag = Nothing
                    Case NewValueIsNumeric
                        If Debugger.IsAttached Then Debugger.Break()
                    Case Else
                        For R = 0 To .RowCount - 1
                            Select Case R
                                Case OldCell.RowIndex
                                Case Else

                                    Select Case IsNumeric(Eintrag)
                                        Case NewValueIsNumeric
                                            ' Late-bound comparison: a cell holding the number 2
                                            ' equals "2", and an empty cell never matches a
                                            ' numeric entry.
                                            Select Case .Rows(R).Cells("VariableNumber").Value = Eintrag
                                                Case True
                                                    .Rows(R).Cells("VariableNumber").Value = Nothing
                                                    Return True
                                            End Select

                                        Case Else
                                    End Select

                            End Select
                        Next

                End Select

            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function


    ''' <summary>
    ''' Keeps OldCell on the selected number, start or length cell and sets the grid-wide ReadOnly
    ''' so only number cells refuse typing. Selecting an ID cell leaves OldCell to MouseDown and
    ''' CellBeginEdit.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_SelectionChanged(sender As Object, e As EventArgs) Handles DgvVariablen.SelectionChanged
        Try
            With DgvVariablen
                If .SelectedCells.Count > 0 Then

                    Select Case .Columns(.SelectedCells.Item(0).ColumnIndex).Name

                        Case "VariableID"
                            .ReadOnly = False

                        Case "VariableNumber"
                            OldCell = .Rows(.SelectedCells(0).RowIndex).Cells("VariableNumber")
                            .ReadOnly = True

                        Case "BarcodeAbschnittsLaenge"
                            OldCell = .Rows(.SelectedCells(0).RowIndex).Cells("BarcodeAbschnittsLaenge")

                            .ReadOnly = False


                        Case "BarcodeAbschnittStart"
                            OldCell = .Rows(.SelectedCells(0).RowIndex).Cells("BarcodeAbschnittStart")

                            .ReadOnly = False

                    End Select
                End If
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the form's state back into BarcodeSplitParameter and closes. The count box and the
    ''' row count are kept equal by the count-box handler and the import, so each index j below
    ''' names an existing row; if they differed, the index would throw, the Catch would log it and
    ''' the form would stay open with the parameter partly written.
    ''' </summary>
    Private Sub ButUebernehmen_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        Const NachTrennzeichen As Boolean = True

        Try

            With BarcodeSplitParameter

                Select Case RbByChars.Checked
                    Case False
                        .MusterType = MusterTypes.NachLaenge

                    Case NachTrennzeichen
                        .MusterType = MusterTypes.NachTrennzeichen


                End Select

                .TrennString = TbTrennzeichen.Text
                .VariablenAnzahl = CInt(TbVariablenCount.Text)


                ' ReDim without Preserve discards the old array; each of the four arrays is
                ' rebuilt to exactly VariablenAnzahl elements in row order.
                ReDim .VariablenIDs(.VariablenAnzahl - 1)
                For j = 0 To .VariablenAnzahl - 1
                    .VariablenIDs(j) = DgvVariablen.Rows(j).Cells("VariableID").Value
                Next

                ReDim .VariablenNummern(.VariablenAnzahl - 1)
                For j = 0 To .VariablenAnzahl - 1
                    .VariablenNummern(j) = DgvVariablen.Rows(j).Cells("VariableNumber").Value
                Next

                ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
                For j = 0 To .VariablenAnzahl - 1
                    .AbschnittsLaenge(j) = DgvVariablen.Rows(j).Cells("BarcodeAbschnittsLaenge").Value
                Next

                ReDim .AbschnittStart(.VariablenAnzahl - 1)
                For j = 0 To .VariablenAnzahl - 1
                    .AbschnittStart(j) = DgvVariablen.Rows(j).Cells("BarcodeAbschnittStart").Value
                Next

            End With

            ' Closing raises FormClosed, which shows the settings form again.
            Me.Close()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything back; changes exist only in the grid, so
    ''' BarcodeSplitParameter keeps its old values.
    ''' </summary>
    Private Sub ButAbbrechen_Click(sender As Object, e As EventArgs) Handles BtCancel.Click
        Try

            Me.Close()

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Runs for OK, Cancel and the window's own close alike, so the settings form always reappears
    ''' at this form's last position.
    ''' </summary>
    Private Sub FrmSplitMuster_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            With FrmEinstellungen
                .Left = Me.Left
                .Top = Me.Top
                .Show()
            End With

        Catch ex As Exception
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region
End Class
