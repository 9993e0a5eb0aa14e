Imports PCDMIS_OI.CustControl
''' <summary>
''' Dialog that edits the barcode split pattern held in BarcodeSplitParameter. The grid has one row
''' per variable, with name, start, length and assigned number; a separator box sits beside it. Load
''' copies the stored pattern into the grid, and OK copies the grid back. While the user edits, the
''' other handlers keep the assigned numbers consistent.
''' </summary>
Partial Public Class FrmSplitMuster
    ''' <summary>
    ''' True while Load fills the controls, so that the CheckedChanged and TextChanged handlers skip
    ''' their work; Load sets it back to False as its last step.
    ''' </summary>
    Private WirdGeladen As Boolean = True
    ''' <summary>
    ''' One context menu reused for every right click; MouseDown clears its items before rebuilding
    ''' them, so entries never pile up from earlier clicks.
    ''' </summary>
    Private taskmenu As ContextMenuStrip
    ''' <summary>
    ''' Holds the grid cell last selected or edited, not a copy of its value. The context-menu
    ''' click, ChkVNewValue and the renumbering helpers all read its row and value, so it must be
    ''' set before any of them runs.
    ''' </summary>
    Private OldCell As DataGridViewCell
    Private CurCell As DataGridViewCell


    ''' <summary>
    ''' Builds the four named columns and fills one row per stored variable. It then localizes the
    ''' texts, restores the split mode, and places this dialog where the settings form was before
    ''' hiding that form.
    ''' </summary>
    Private Sub FrmSplitMuster_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try


            ' Setting Checked and Text below raises the change handlers; this flag keeps them from
            ' reformatting or resizing the grid halfway through setup.
            WirdGeladen = True
            taskmenu = New ContextMenuStrip
            With DgvVariablen
                .ClearSelection()
                .ColumnCount = 4
                .Columns(0).Name = "VariableID"
                .Columns(1).Name = "BarcodeAbschnittStart"
                .Columns(2).Name = "BarcodeAbschnittsLaenge"
                .Columns(3).Name = "VariableNumber"
                ' Sorting is turned off so that row order always matches the order of the stored
                ' arrays, which the OK handler writes back by row index.
                For Each column As DataGridViewColumn In .Columns
                    column.SortMode = DataGridViewColumnSortMode.NotSortable
                    column.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If column.Index > 0 Then column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next
                .BackgroundColor = Me.BackColor
                ' The stored arrays are read at indexes 0 to VariablenAnzahl - 1, so each must
                ' hold at least that many entries or the loop below throws and the error is
                ' logged.
                .RowCount = BarcodeSplitParameter.VariablenAnzahl


                For i As Integer = 0 To BarcodeSplitParameter.VariablenAnzahl - 1
                    .Rows(i).Cells("VariableID").Value = BarcodeSplitParameter.VariablenIDs(i)
                    .Rows(i).Cells("VariableNumber").Value = BarcodeSplitParameter.VariablenNummern(i)
                    .Rows(i).Cells("BarcodeAbschnittsLaenge").Value = BarcodeSplitParameter.AbschnittsLaenge(i)
                    .Rows(i).Cells("BarcodeAbschnittStart").Value = BarcodeSplitParameter.AbschnittStart(i)
                Next
            End With

            Me.Text = Lng.Einstellungen(50)
            RbByChars.Text = Lng.Einstellungen(51)
            RbByLength.Text = Lng.Einstellungen(52)
            LblTrennzeichen.Text = Lng.Einstellungen(53)
            LblVariablenCount.Text = Lng.Einstellungen(54)
            With DgvVariablen
                .Columns("VariableID").HeaderText = Lng.Einstellungen(55)
                .Columns("VariableNumber").HeaderText = Lng.Einstellungen(56)
                .Columns("BarcodeAbschnittsLaenge").HeaderText = Lng.Einstellungen(57)
                .Columns("BarcodeAbschnittStart").HeaderText = Lng.Einstellungen(58)
            End With
            BtOk.Text = Lng.Einstellungen(59)
            BtCancel.Text = Lng.Einstellungen(60)


            ' A MusterType matching neither case leaves the designer default, which has the
            ' separator mode checked.
            Select Case BarcodeSplitParameter.MusterType
                Case MusterTypes.NachTrennzeichen
                    RbByChars.Checked = True
                Case MusterTypes.NachLaenge
                    RbByLength.Checked = True
            End Select
            TbTrennzeichen.Visible = RbByChars.Checked
            LblTrennzeichen.Visible = RbByChars.Checked

            TbTrennzeichen.Text = BarcodeSplitParameter.TrennString
            TbVariablenCount.Text = BarcodeSplitParameter.VariablenAnzahl
            ' Called directly because WirdGeladen still suppresses the CheckedChanged handlers
            ' that would normally do this.
            ObjekteSichtbarUnsichtbar()
            DgvFormat(DgvVariablen)
            ' The dialog takes the settings form's position, with a negative coordinate clamped to
            ' 0. The settings form stays hidden until FormClosed shows it again.
            With FrmEinstellungen
                If .Left < 0 Then Me.Left = 0 Else Me.Left = .Left
                If .Top < 0 Then Me.Top = 0 Else Me.Top = .Top
                .Hide()
            End With
            Me.Refresh()

            ' Only after this do radio-button and count-box changes reach their handlers.
            WirdGeladen = False
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the start and length columns only in fixed-length mode, and the separator box only in
    ''' separator mode. Column widths are derived from the grid width.
    ''' </summary>
    Private Sub ObjekteSichtbarUnsichtbar()
        Try
            With DgvVariablen
                .Columns("BarcodeAbschnittsLaenge").Visible = Not RbByChars.Checked
                .Columns("BarcodeAbschnittStart").Visible = Not RbByChars.Checked
                ' Length mode at a grid width of 570 gives the name 285, the number 95 and the
                ' start 95, and the length column fills the rest. Separator mode gives the name
                ' 376 (66%), and the number fills the rest.
                If .Columns("BarcodeAbschnittsLaenge").Visible Then
                    .Columns("VariableID").Width = .Width * 0.5
                    .Columns("VariableNumber").Width = .Width * 0.5 / 3
                    .Columns("BarcodeAbschnittStart").Width = .Width * 0.5 / 3
                    .Columns("BarcodeAbschnittsLaenge").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Else
                    .Columns("VariableID").Width = .Width * 0.66
                    .Columns("VariableNumber").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If
            End With
            TbTrennzeichen.Visible = RbByChars.Checked
            LblTrennzeichen.Visible = RbByChars.Checked
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Both radio buttons route to the same layout refresh, so either one changing the mode updates
    ''' the grid.
    ''' </summary>
    Private Sub RbtNachTrennzeichenTrennen_CheckedChanged(sender As Object, e As EventArgs) Handles RbByChars.CheckedChanged
        Try
            If WirdGeladen = False Then ObjekteSichtbarUnsichtbar()
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Private Sub RbtAbschnitteNachLaengeDefinieren_CheckedChanged(sender As Object, e As EventArgs) Handles RbByLength.CheckedChanged
        Try
            If WirdGeladen = False Then ObjekteSichtbarUnsichtbar()
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Any mouse press selects the hit cell and remembers it in OldCell. The name column becomes
    ''' editable, while the number column is read-only and gets its values only from the context
    ''' menu. A press outside any cell offers the import entry instead.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_MouseDown(sender As Object, e As MouseEventArgs) Handles DgvVariablen.MouseDown
        Try
            Dim M As Windows.Forms.DataGridView.HitTestInfo = CType(Nothing, DataGridView.HitTestInfo)
            Dim lstV As List(Of String) = New List(Of String)
            With DgvVariablen
                .ClearSelection()
                taskmenu.Items.Clear()
                M = .HitTest(e.Location.X, e.Location.Y)
                If M.Type = DataGridViewHitTestType.Cell Then
                    .Rows(M.RowIndex).Cells(M.ColumnIndex).Selected = True
                    OldCell = .Rows(M.RowIndex).Cells(M.ColumnIndex)
                    Select Case .Columns(M.ColumnIndex).Name
                        Case "VariableID"
                            .ReadOnly = False
                        Case "VariableNumber"
                            .ReadOnly = True
                            ' A right click on the number cell shows the menu only when that row
                            ' already has a variable name.
                            If Not IsNothing(.Rows(M.RowIndex).Cells("VariableID").Value) And .Rows(M.RowIndex).Cells("VariableID").Value <> "" Then
                                If e.Button = MouseButtons.Right Then

                                    ' Finds the highest number already assigned among named rows.
                                    ' In length mode a row counts only if its length is a positive
                                    ' number.
                                    Dim MaxWert As Integer = 0
                                    For i As Integer = 0 To .RowCount - 1
                                        If Not IsNothing(.Rows(i).Cells("VariableID").Value) And .Rows(i).Cells("VariableID").Value <> "" Then
                                            Select Case RbByChars.Checked
                                                Case True
                                                    If IsNumeric(.Rows(i).Cells("VariableNumber").Value) AndAlso .Rows(i).Cells("VariableNumber").Value > MaxWert Then MaxWert = .Rows(i).Cells("VariableNumber").Value
                                                Case False
                                                    If IsNumeric(.Rows(i).Cells("BarcodeAbschnittsLaenge").Value) AndAlso .Rows(i).Cells("BarcodeAbschnittsLaenge").Value > 0 AndAlso Not IsNothing(.Rows(i).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                        If IsNumeric(.Rows(i).Cells("VariableNumber").Value) AndAlso .Rows(i).Cells("VariableNumber").Value > MaxWert Then MaxWert = .Rows(i).Cells("VariableNumber").Value
                                                    End If
                                            End Select
                                        End If
                                        'here we just add the variable "number + 1" because 
                                        'the variable may not exist from 0 to max number

                                    Next

                                    Select Case RbByChars.Checked
                                        Case True
                                            ' Offers the numbers 1 to MaxWert + 1, but skips the
                                            ' value RowCount + 1. For example, with 3 rows and
                                            ' MaxWert 1 the items are 1 and 2; with MaxWert 3 they
                                            ' are 1, 2 and 3.
                                            For i = 0 To MaxWert
                                                If i = .RowCount Then
                                                    If MaxWert < .RowCount Then lstV.Add(i + 1)
                                                Else
                                                    lstV.Add(i + 1)
                                                End If
                                            Next
                                        Case False
                                            ' In length mode the numbers are offered only when the
                                            ' clicked row has a numeric length; otherwise the menu
                                            ' holds just the blank entry added next.
                                            If IsNumeric(.Rows(M.RowIndex).Cells("BarcodeAbschnittsLaenge").Value) AndAlso Not IsNothing(.Rows(M.RowIndex).Cells("BarcodeAbschnittsLaenge").Value) Then
                                                For i As Integer = 0 To MaxWert
                                                    If i = .RowCount Then
                                                        If MaxWert < .RowCount Then lstV.Add(i + 1)
                                                    Else
                                                        lstV.Add(i + 1)
                                                    End If
                                                Next
                                            End If
                                    End Select
                                    ' This item has no text, so its click falls into the last
                                    ' branch of the click handler, which clears the number and
                                    ' closes the gap.
                                    lstV.Add(Nothing)
                                    Dim Item As ToolStripMenuItem
                                    For i As Integer = 0 To lstV.Count - 1
                                        Item = New ToolStripMenuItem(lstV.Item(i))
                                        AddHandler Item.Click, AddressOf ContextMenuVariablenAnzahl_Click
                                        taskmenu.Items.Add(Item)
                                        taskmenu.Items.Item(taskmenu.Items.Count - 1).ForeColor = Color.Black
                                    Next
                                    taskmenu.Show(DgvVariablen, e.Location)
                                End If
                            End If
                    End Select

                Else

                    ' The import item's text is the localized string that the click handler
                    ' compares against to start reading variable names from a part program.
                    Dim Item As ToolStripMenuItem = New ToolStripMenuItem(Lng.Einstellungen(102))
                    AddHandler Item.Click, AddressOf ContextMenuVariablenAnzahl_Click
                    taskmenu.Items.Add(Item)
                    taskmenu.Items.Item(taskmenu.Items.Count - 1).ForeColor = Color.Black
                    taskmenu.Show(DgvVariablen, e.Location)


                End If

            End With


            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any row's number text equals myStr. Empty number cells are skipped,
    ''' and an error is logged and yields False.
    ''' </summary>
    Private Function NummerWurdeSchonVergeben(ByVal myStr As String) As Boolean
        Try
            With DgvVariablen
                For izaehler As Integer = 0 To .RowCount - 1
                    If Not IsNothing(.Rows(izaehler).Cells("VariableNumber").Value) Then
                        If .Rows(izaehler).Cells("VariableNumber").Value.ToString = myStr Then Return True
                    End If
                Next
            End With
            Exit Function 'Ende der Funktion hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' The count box drives the grid's row count. Raising it appends empty rows, and lowering it
    ''' drops rows from the end together with their entries.
    ''' </summary>
    Private Sub TbxVariablenAnzahl_TextChanged(sender As Object, e As EventArgs) Handles TbVariablenCount.TextChanged
        Try
            If WirdGeladen = False Then
                ' Normalizes the text first, so the row count below gets a whole number of at
                ' least 1.
                EintragGetestetZahlErkannt(TbVariablenCount, sender.Text, "Text")
                With DgvVariablen
                    .RowCount = TbVariablenCount.Text
                    .ClearSelection()
                End With
            End If
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Forces the given property of myObject to a whole number of at least 1. Propertie picks Value
    ''' for grid cells or Text for text boxes. The result is always True, and errors are logged.
    ''' </summary>
    Private Function EintragGetestetZahlErkannt(ByVal myObject As Object, ByVal curStr As String, ByVal Propertie As String) As Boolean
        Try
            With myObject
                If IsNumeric(curStr) Then
                    ' For example, "0" or "-3" become 1. "2.6" becomes 3 because CLng rounds to
                    ' the nearest whole number, and "2.5" becomes 2 because CLng rounds halves to
                    ' even.
                    If CDbl(curStr) < 1 Then
                        Select Case Propertie
                            Case "Value"
                                .Value = 1
                            Case "Text"
                                .Text = 1
                        End Select
                    Else
                        Select Case Propertie
                            Case "Value"
                                .Value = CLng(curStr) \ 1
                            Case "Text"
                                .Text = CLng(curStr) \ 1
                        End Select
                    End If
                Else
                    Select Case Propertie
                        Case "Value"
                            ' An emptied cell stays empty. OldCell is cleared too; when it held a
                            ' variable number, the numbers above it are shifted down first.
                            Select Case curStr
                                Case Nothing, ""
                                    If OldCell.OwningColumn.Name = "VariableNumber" AndAlso IsNumeric(OldCell.Value) Then WertGeloeschtEintraegeAktualisieren(OldCell.Value, curStr)
                                    .Value = Nothing
                                    OldCell.Value = Nothing
                                Case Else
                                    .Value = 1
                            End Select
                        Case "Text"
                            ' Here the choice is made on Propertie, which is "Text" on this path,
                            ' so any non-numeric text in the count box becomes 1.
                            Select Case Propertie
                                Case Nothing, ""
                                    .Text = Nothing
                                Case Else
                                    .Text = 1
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
    ''' Stores a variable name in upper case and leaves an empty cell empty. Me.Invoke runs the
    ''' change on the form's thread and waits for it to finish.
    ''' </summary>
    Private Sub EintraegePruefen(ByVal iRow As Integer, ByVal iCol As Integer)
        Try
            Me.Invoke(Sub()
                          With DgvVariablen
                              If IsNothing(.Rows(iRow).Cells(iCol).Value) Then
                                  .Rows(iRow).Cells(iCol).Value = Nothing
                              Else
                                  Dim T As String = .Rows(iRow).Cells(iCol).Value.ToString.ToUpper
                                  .Rows(iRow).Cells(iCol).Value = T
                              End If
                              .Refresh()
                          End With
                      End Sub)
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Records the cell about to be edited, so that the end-of-edit checks and the renumbering
    ''' helpers work on its row.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DgvVariablen.CellBeginEdit
        Try
            With DgvVariablen
                OldCell = .Rows(e.RowIndex).Cells(e.ColumnIndex)
            End With
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Checks each edit by column. Names are upper-cased, and start and length are forced to whole
    ''' numbers of at least 1. A number is taken away from any other row that already holds it.
    ''' ChkVNewValue then repeats the check for the selected cell.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DgvVariablen.CellEndEdit
        Try
            With DgvVariablen
                Select Case .Columns(e.ColumnIndex).Name
                    Case "VariableID"
                        EintraegePruefen(e.RowIndex, e.ColumnIndex)

                    Case "VariableNumber"
                        EintragSchonVergeben(OldCell.Value)
                        If IsNumeric(OldCell.Value) Then
                            ' The shift runs only when the remembered value is greater than the
                            ' row's current number.
                            Select Case OldCell.Value > .Rows(e.RowIndex).Cells("VariableNumber").Value
                                Case True
                                    WertGeloeschtEintraegeAktualisieren(OldCell.Value, .Rows(e.RowIndex).Cells("VariableNumber").Value)
                                Case False
                                    'nothing todo, because it was the same variable number
                            End Select
                        End If
                    Case "BarcodeAbschnittsLaenge"
                        EintragGetestetZahlErkannt(.Rows(e.RowIndex).Cells("BarcodeAbschnittsLaenge"), .Rows(e.RowIndex).Cells("BarcodeAbschnittsLaenge").Value, "Value")
                    Case "BarcodeAbschnittStart"
                        EintragGetestetZahlErkannt(.Rows(e.RowIndex).Cells("BarcodeAbschnittStart"), .Rows(e.RowIndex).Cells("BarcodeAbschnittStart").Value, "Value")


                End Select

            End With
            ChkVNewValue()
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles every item of the shared context menu, telling them apart by item text. A numeric
    ''' item assigns that number to OldCell's row; the import item reads variable names from a part
    ''' program. The blank item clears the row's number and moves higher numbers down by one.
    ''' </summary>
    Private Sub ContextMenuVariablenAnzahl_Click(sender As Object, e As EventArgs)
        Try
            With DgvVariablen
                If IsNumeric(sender.ToString) Then
                    .Rows(OldCell.RowIndex).Cells("VariableNumber").Value = sender.ToString
                Else
                    If sender.ToString = Lng.Einstellungen(102) Then

                        Dim dlg As New OpenFileDialog
                        ' True when no part program is active. In that case the user picks a
                        ' program file, which is opened offline here and quit again after the
                        ' names are read, so an already open program is left open.
                        Dim PartProgramCreated As Boolean = IsNothing(PCD.App.ActivePartProgram)
                        If PartProgramCreated Then
                            dlg.Filter = Lng.SpeichernLadenMenu(3) & " (*.prg)|*.PRG|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                            dlg.Multiselect = False
                            If dlg.ShowDialog = DialogResult.OK Then
                                PCD.Part = PCD.App.PartPrograms.Open(dlg.FileName, "OFFLINE")
                                ' The fixed half-second waits give the opened or quit program time
                                ' before its commands are read or the next step runs.
                                System.Threading.Thread.Sleep(500)
                            End If
                        End If
                        If Not IsNothing(PCD.App.ActivePartProgram) Then
                            PCD.Part = PCD.App.ActivePartProgram

                            Dim CurStr As String = String.Empty
                            PCD.Cmds = PCD.Part.Commands
                            ' The command collection is indexed from 1. Only flow-control commands
                            ' are used, and the left side of each one's expression becomes a
                            ' variable name.
                            For i As Integer = 1 To PCD.Cmds.Count
                                PCD.Cmd = PCD.Cmds.Item(i)
                                Dim We_Have_It As Boolean = False
                                If PCD.Cmd.IsFlowControl Then
                                    CurStr = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                                    We_Have_It = False
                                    For k As Integer = 0 To .RowCount - 1
                                        ' Names are compared without regard to case, so an
                                        ' imported name already present in any casing adds no
                                        ' second row.
                                        If .Rows(k).Cells(0).Value?.ToString.ToUpper = CurStr.ToUpper Then
                                            We_Have_It = True
                                            Exit For
                                        End If
                                    Next
                                    If We_Have_It = False Then
                                        .Rows.Add()
                                        .Rows(.RowCount - 1).Cells("VariableID").Value = CurStr
                                    End If
                                End If

                            Next
                            ' Writing the new row count into the count box raises its TextChanged
                            ' handler, which sets RowCount to the same value, so the added rows
                            ' are kept.
                            TbVariablenCount.Text = .RowCount
                            If PartProgramCreated = True Then
                                PCD.Part.Quit()
                                System.Threading.Thread.Sleep(500)
                            End If
                        End If
                        .Refresh()

                    Else


                        ' Removes the selected row's number and moves every number above it down
                        ' by one, so the sequence has no gap. For example, with 1, 2 and 3
                        ' assigned, clearing 2 leaves 1 and 2.
                        Dim selCell As DataGridViewCell = .Rows(OldCell.RowIndex).Cells("VariableNumber")
                        For i As Integer = 0 To .RowCount - 1
                            Dim nextCell As DataGridViewCell = .Rows(i).Cells("VariableNumber")
                            If IsNumeric(selCell.Value) AndAlso IsNumeric(nextCell.Value) AndAlso CInt(nextCell.Value) > CInt(selCell.Value) Then
                                nextCell.Value -= 1
                            End If
                        Next
                        selCell.Value = Nothing
                    End If

                End If
                ChkVNewValue()
            End With


            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the column-specific checks for the selected cell, using OldCell's row. It runs after
    ''' both edits and menu clicks, so each way of changing a value gets the same check.
    ''' </summary>
    Private Sub ChkVNewValue()
        Try
            With DgvVariablen
                If .SelectedCells.Count > 0 Then
                    Select Case .Columns(.SelectedCells(0).ColumnIndex).Name
                        Case "VariableID"
                            EintraegePruefen(OldCell.RowIndex, OldCell.ColumnIndex)

                        Case "VariableNumber"
                            ' Assigning a number takes it away from any other row that held it, so
                            ' each number belongs to at most one row.
                            EintragSchonVergeben(.Rows(OldCell.RowIndex).Cells("VariableNumber").Value)
                            If IsNumeric(OldCell.Value) Then
                                Select Case OldCell.Value > .Rows(OldCell.RowIndex).Cells("VariableNumber").Value
                                    Case True
                                        WertGeloeschtEintraegeAktualisieren(OldCell.Value, .Rows(OldCell.RowIndex).Cells("VariableNumber").Value)
                                    Case False
                                        'nothing todo, because it was the same variable number
                                End Select
                            End If
                        Case "BarcodeAbschnittsLaenge"
                            EintragGetestetZahlErkannt(.Rows(OldCell.RowIndex).Cells("BarcodeAbschnittsLaenge"), .Rows(OldCell.RowIndex).Cells("BarcodeAbschnittsLaenge").Value, "Value")
                        Case "BarcodeAbschnittStart"
                            EintragGetestetZahlErkannt(.Rows(OldCell.RowIndex).Cells("BarcodeAbschnittStart"), .Rows(OldCell.RowIndex).Cells("BarcodeAbschnittStart").Value, "Value")

                    End Select
                End If

            End With
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves every number greater than OldCell's current value down by one, and a number that would
    ''' drop from 1 is cleared instead. For example, with OldCell at 2 and other rows at 1, 3 and 4,
    ''' those rows become 1, 2 and 3. Empty number cells are skipped.
    ''' </summary>
    Private Sub WertGeloeschtEintraegeAktualisieren(ByVal OldValue As String, ByVal NewValue As String)
        Try
            With DgvVariablen

                For i As Integer = 0 To .RowCount - 1
                    Dim numCell As DataGridViewCell = .Rows(i).Cells("VariableNumber")
                    If numCell?.Value?.ToString <> "" Then
                        If CInt(numCell.Value?.ToString) > CInt(OldCell.Value?.ToString) Then

                            Select Case CInt(numCell.Value?.ToString)
                                Case 1
                                    numCell.Value = Nothing
                                Case Else
                                    numCell.Value = CInt(numCell.Value?.ToString) - 1
                            End Select
                        End If
                    End If
                Next
            End With
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the number in the first other row that holds the same numeric entry and returns True.
    ''' Empty or non-numeric entries change nothing and give False.
    ''' </summary>
    Private Function EintragSchonVergeben(ByVal Eintrag As String) As Boolean
        Try
            With DgvVariablen
                Select Case Eintrag = "" Or Eintrag = Nothing
                    Case True
                        'an empty entry cannot be assigned twice
                    Case False

                        For i As Integer = 0 To .RowCount - 1
                            ' OldCell's own row is skipped so that the row just given the number
                            ' keeps it.
                            If i <> OldCell.RowIndex AndAlso IsNumeric(Eintrag) Then
                                If .Rows(i).Cells("VariableNumber").Value = Eintrag Then
                                    .Rows(i).Cells("VariableNumber").Value = Nothing
                                    Return True
                                End If
                            End If
                        Next

                End Select
            End With
            Exit Function 'Ende der Funktion hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Keeps OldCell on the selected cell for the number, start and length columns, and makes the
    ''' grid read-only only when the number column is selected. Selecting a name cell leaves OldCell
    ''' where it was.
    ''' </summary>
    Private Sub DgvVariablenAnzahl_SelectionChanged(sender As Object, e As EventArgs) Handles DgvVariablen.SelectionChanged
        Try
            With DgvVariablen
                If .SelectedCells.Count > 0 Then
                    Select Case .Columns(.SelectedCells(0).ColumnIndex).Name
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
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Copies mode, separator, count and each row's four cells into BarcodeSplitParameter, resizing
    ''' every array to the count, then closes. Rows are read by index from 0 up to the count minus
    ''' 1.
    ''' </summary>
    Private Sub ButUebernehmen_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        Try
            With BarcodeSplitParameter
                Select Case RbByChars.Checked
                    Case True
                        .MusterType = MusterTypes.NachTrennzeichen
                    Case Else
                        .MusterType = MusterTypes.NachLaenge
                End Select
                .TrennString = TbTrennzeichen.Text
                ' The count is read from the text box. Empty or non-numeric text makes the
                ' conversion throw, and the error is logged with the dialog left open and the mode
                ' and separator already written.
                .VariablenAnzahl = TbVariablenCount.Text
                ReDim .VariablenIDs(.VariablenAnzahl - 1)
                For i As Integer = 0 To .VariablenAnzahl - 1
                    .VariablenIDs(i) = DgvVariablen.Rows(i).Cells("VariableID").Value
                Next
                ReDim .VariablenNummern(.VariablenAnzahl - 1)
                For i As Integer = 0 To .VariablenAnzahl - 1
                    .VariablenNummern(i) = DgvVariablen.Rows(i).Cells("VariableNumber").Value
                Next
                ReDim .AbschnittsLaenge(.VariablenAnzahl - 1)
                For i As Integer = 0 To .VariablenAnzahl - 1
                    .AbschnittsLaenge(i) = DgvVariablen.Rows(i).Cells("BarcodeAbschnittsLaenge").Value
                Next
                ReDim .AbschnittStart(.VariablenAnzahl - 1)
                For i As Integer = 0 To .VariablenAnzahl - 1
                    .AbschnittStart(i) = DgvVariablen.Rows(i).Cells("BarcodeAbschnittStart").Value
                Next
            End With
            Me.Close()
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything back, so BarcodeSplitParameter keeps its earlier contents.
    ''' </summary>
    Private Sub ButAbbrechen_Click(sender As Object, e As EventArgs) Handles BtCancel.Click
        Try
            Me.Close()
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs however the dialog is closed. It shows the hidden settings form again at this dialog's
    ''' last position.
    ''' </summary>
    Private Sub FrmSplitMuster_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            With FrmEinstellungen
                .Left = Me.Left
                .Top = Me.Top
                .Show()
            End With
            Exit Sub 'Ende der Sub hier - folgend nun die Fehlerbehandlung:
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
