#Region "Imports"

Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Imports System.Drawing
Imports PCDMIS_OI.PalletRun.Multi
#End Region

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Push Buttons/ PCDMIS Kommunikation"

    '-------------------------------------------------------------------------------
    ' Fall ein Pallettenlauf durchgeführt wurde, Dann wird geprüft ob noch Paletten im laufenden Pallettenlauf
    ' vorhanden sind. Wenn noch Paletten vorhanden würde
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    ' Wenn das Abfrage-PCDMIS-Nachrichten Dialog geöffnet wird, muss auch die Schaltflächetooltips der Messmaschienentasten 'stop' & 'weiter' um fliessen
    ' bei der Programmierung in Deutsch passiert nichts und wird die Deutsche Tooltiptexte der Buttons 'stop' & 'weiter' angezeigt.
    '-------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------
    ' Wenn eine Barcodeliste eingelesen wird, dann wir die Listenbox in die die eingelesene Liste herzeigt, zuerst zurückgestzt.
    ' Das löschentder Liste verursacht die Aktualisierung der Liste.
    ' Bevor die Liste löschen wird mittels RaiseEvent die Folgeaktion aktualisierung gestopt, nach dem Listen löschen wird die Aktualisierung wieder aktivirt.
    '-------------------------------------------------------------------------------


#Region "FarbenMerken und Tabellen vergrössern/verkleinern"

    '-------------------------------------------------------------------------------
    ' Schreibt eine Datei mit Freigabestatus und Position der Palettenplätze
    '-------------------------------------------------------------------------------
    Private Sub WriteForTestReleasedIni()
        Try
            Dim curDGV = dgvFictureAssignment
            ' The parity of the row count decides which rows run right to left, so the numbering
            ' starts left to right in the bottom row whether the grid has an odd or an even number
            ' of rows.
            Dim RemainderRow = curDGV.Rows.Count Mod 2
            Dim Col = curDGV.Columns.Count
            Dim Row = curDGV.Rows.Count
            Dim LetzteZeile = Row - 1
            ' There is one place per grid cell; 4 columns and 3 rows give 12 places, numbered 1 to
            ' 12 in the file.
            Dim tmpCurrentPosListeCount = Col * Row

            Dim tmpCurrentPos = 0
            ' The list is filled with new ClsPlace objects first, so each loop step can write into
            ' the entry at tmpCurrentPos by index.
            Dim tmpCurrentPosListe = New BindingList(Of ClsPlace)
            For i = 0 To tmpCurrentPosListeCount - 1
                tmpCurrentPosListe.Add(New ClsPlace)
            Next

            ' Rows are walked from the bottom up in a serpentine: the bottom row left to right,
            ' the one above it right to left, and so on. For 2 columns and 3 rows the places are
            ' 1=(col 0,row 2), 2=(1,2), 3=(1,1), 4=(0,1), 5=(0,0), 6=(1,0).
            For iRow = Row - 1 To 0 Step -1
                ' Trace with 3 rows: RemainderRow is 1 and row 2 is the last row; row 1 has parity
                ' 1 and runs right to left; row 0 has parity 0 and runs left to right. With 4
                ' rows: RemainderRow is 0, rows 3 and 1 run left to right, and rows 2 and 0 run
                ' right to left.
                If iRow = LetzteZeile Or Not iRow Mod 2 = RemainderRow Mod 2 Then
                    For iCol = 0 To Col - 1
                        'Zuordnung der Listen Nummern
                        Dim tmpDgvCell = CType(curDGV.Item(iCol, iRow), DataGridViewImageCell)
                        ' Use is stored as the negation of what PalletPlaceBlocked returns for the
                        ' cell, so a blocked place is written as False under ReleaseStatus. The
                        ' ClsPlace is passed in before its Col, Row and Use are set.
                        Dim tmpPlaceSet As Boolean = PalletPlaceBlocked(tmpCurrentPosListe.Item(tmpCurrentPos), tmpDgvCell)
                        tmpCurrentPosListe.Item(tmpCurrentPos).Col = iCol
                        tmpCurrentPosListe.Item(tmpCurrentPos).Row = iRow
                        tmpCurrentPosListe.Item(tmpCurrentPos).Use = Not tmpPlaceSet
                        tmpCurrentPos += 1
                    Next
                Else
                    ' These are the same steps as the left-to-right branch, only walking the
                    ' columns from the last one to the first.
                    For iCol = Col - 1 To 0 Step -1
                        'Zuordnung der Listen Nummern
                        Dim tmpDgvCell = CType(curDGV.Item(iCol, iRow), DataGridViewImageCell)
                        Dim tmpPlaceSet As Boolean = PalletPlaceBlocked(tmpCurrentPosListe.Item(tmpCurrentPos), tmpDgvCell)
                        tmpCurrentPosListe.Item(tmpCurrentPos).Col = iCol
                        tmpCurrentPosListe.Item(tmpCurrentPos).Row = iRow
                        tmpCurrentPosListe.Item(tmpCurrentPos).Use = Not tmpPlaceSet
                        tmpCurrentPos += 1
                    Next
                End If
            Next
            ' The StreamWriter path constructor creates the file or overwrites it, so each call
            ' replaces the whole saved state; the Using block closes the file even when a write
            ' throws.
            Using tmpStreamWriterSteckerart As New StreamWriter(Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ForTestReleasedList.ini"))
                tmpStreamWriterSteckerart.WriteLine("[Settings]")
                ' ColumnCount and RowCount let a reader rebuild the grid size that the numbered
                ' entries below refer to.
                tmpStreamWriterSteckerart.WriteLine(String.Format("ColumnCount={0}", Col))
                tmpStreamWriterSteckerart.WriteLine(String.Format("RowCount={0}", Row))

                tmpStreamWriterSteckerart.WriteLine("[ReleaseStatus]")
                ' Keys are the 1-based place numbers in serpentine order, and values are the
                ' Boolean text True or False. An empty grid writes only the section headers and
                ' zero counts.
                For iCount = 1 To tmpCurrentPosListeCount
                    tmpStreamWriterSteckerart.WriteLine(String.Format("{0}={1}", iCount, tmpCurrentPosListe.Item(iCount - 1).Use))
                Next

                tmpStreamWriterSteckerart.WriteLine("[Position]")
                ' Each place gets a Row_n key and a Col_n key with its grid coordinates, so a
                ' reader can map place number n back to its cell.
                For iCount = 1 To tmpCurrentPosListeCount
                    tmpStreamWriterSteckerart.WriteLine(String.Format("Row_{0}={1}", iCount, tmpCurrentPosListe.Item(iCount - 1).Row))
                    tmpStreamWriterSteckerart.WriteLine(String.Format("Col_{0}={1}", iCount, tmpCurrentPosListe.Item(iCount - 1).Col))
                Next
            End Using
            Thread.Sleep(10)
        Catch ex As Exception
            ' Any failure is only logged with its stack trace, and the caller gets no exception.
            ' Such failures include a missing settings folder or a cell that is not a
            ' DataGridViewImageCell. A failure during writing can leave a partly written file
            ' behind.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Wird der MouseHover Ausgelöst, dann wird der Tooltip,
    ' der Anzahl der Paletten anzeigen soll zugewiesen (29.10.2019)
    ' Änderung : Im Tooltip soll, wenn die anzeige der Paletten gab ausgeblendet sind "Mehr Grundeinstellungen" geschrieben sein,
    '-------------------------------------------------------------------------------
    Private Sub ButConfigPallet_MouseHover(ByVal sender As Object, e As EventArgs) Handles butConfigPallet.MouseHover
        ' dgvVisible is only the constant True, used as the Case value below.
        Dim dgvVisible = True
        Try
            Dim butPressed = DirectCast(sender, Button)
            ' ToolTipTextVisible makes the text be chosen once per hover. MouseLeave clears the
            ' tooltip and resets the flag, so the next hover picks the text again from the grid's
            ' visibility at that moment.
            If Me.ToolTipTextVisible = False Then
                Dim tmpVisible = dgvFictureAssignment.Visible ' True = Ansicht Palette # False = Ansicht Grundeinstellungen
                'Vorsicht: die Tooltip Werte sind sonos invertiert, Daher die Vergliche!
                Select Case tmpVisible
                    ' When dgvFictureAssignment is visible, Lng.Menu(39) is shown; otherwise
                    ' Lng.Menu(38) is shown.
                    Case dgvVisible
                        ToolTipPallet.SetToolTip(butPressed, Lng.Menu(39))
                    Case Else
                        ToolTipPallet.SetToolTip(butPressed, Lng.Menu(38))
                End Select
                Me.ToolTipTextVisible = True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Wenn der MouseHover beendet wird, wird die Anzeige des ToolTips beendet und immer zurückgestellt
    '-------------------------------------------------------------------------------
    Private Sub ButConfigPallet_MouseLeave(ByVal sender As Object, e As EventArgs) Handles butConfigPallet.MouseLeave
        Try
            ' Setting the tooltip text to Nothing removes it from the button until the next hover
            ' assigns a new text.
            Me.ToolTipPallet.SetToolTip(butConfigPallet, Nothing)
            Me.ToolTipTextVisible = False
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub ButConfigPallet_EnabledChanged(sender As Object,e As EventArgs) Handles butConfigPallet.EnabledChanged
        Select Case butConfigPallet.Enabled
            ' The background picture follows the enabled state.
            Case True : butConfigPallet.BackgroundImage = My.Resources.PalletOn
            Case False : butConfigPallet.BackgroundImage = My.Resources.PalletOff
        End Select
    End Sub
#End Region

#Region "Palettenlauf Listenbox bearbeiten"
    '-------------------------------------------------------------------------------
    ' Sucht die Position + Programmname + Handling Durchführung der Maus auf Listbox
    '-------------------------------------------------------------------------------
    Private Sub DgvMessauftragListenPalettenlauf_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvMessauftragListenPalettenlauf.MouseMove
        Try
            ' On every move, the pointer position in the grid's client coordinates is stored into
            ' curMausPosY and curMausPosX; nothing else happens here.
            curMausPosY = e.Y
            curMausPosX = e.X
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Kopiert die Zeile in der Palletenlauferstellungsliste
    '-------------------------------------------------------------------------------
    Private Sub DgvMessauftragListenPalettenlauf_RowHeaderMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvMessauftragListenPalettenlauf.RowHeaderMouseDoubleClick
        Try
            ' Editing is allowed when Freigabe is set or when no settings password is configured;
            ' otherwise the double-click is ignored.
            If (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                Dim curDgv As DataGridView = DirectCast(sender, DataGridView)
                ' A double-click on the header of the last row does nothing. For any other row,
                ' InsertDgvRow is called with that row index and the pallet list is marked as
                ' changed.
                If (Not curDgv.RowCount - 1 = e.RowIndex) Then
                    InsertDgvRow(curDgv, e.RowIndex)
                    GeladenePalettenlaufProgrammListeGeaendert = True
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvMessauftragListenPalettenlauf_RowsAdded(ByVal sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvMessauftragListenPalettenlauf.RowsAdded
        Try
            Dim curDgv As DataGridView = DirectCast(sender, DataGridView)
            ' Both flags suppress this handler while the form is closing or a list is being
            ' loaded, so rows filled in bulk are neither numbered here nor mark the list as
            ' changed.
            If Not APP_WirdGeschlossen And Not ListeWirdGeladen Then
                'Init Änderung Nummer wenn Freigabe oder pass = '' gist
                If (Freigabe Or APPSetting.EinstellungenPasswort = "") AndAlso APPSetting.APP_Open Then
                    GeladenePalettenlaufProgrammListeGeaendert = True
                End If
                ' Adding the placeholder row for user entry has already marked the list as changed
                ' above, but that row itself gets no number.
                If e.RowIndex = curDgv.NewRowIndex Then
                    'Nichts tun
                    Exit Sub
                End If

                ' Numbers are 1-based: a row added at index 4 gets "5" both in its header cell and
                ' in its first column.
                Dim stringRowIndex As String = $"{e.RowIndex + 1}"
                curDgv.Rows(e.RowIndex).HeaderCell.Value = stringRowIndex
                curDgv.Item(0, e.RowIndex).Value = stringRowIndex
                ' The row header is set to the measured text width plus 30 pixels, so it widens as
                ' numbers gain digits, for example from "9" to "10".
                curDgv.RowHeadersWidth = TextRenderer.MeasureText(stringRowIndex, curDgv.Font).Width + 30
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub DgvMessauftragListenPalettenlauf_RowsRemoved(ByVal sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles dgvMessauftragListenPalettenlauf.RowsRemoved
        Try
            Dim curDgv As DataGridView = DirectCast(sender, DataGridView)
            ' This is the same guard as in RowsAdded: there is no reaction while the form is
            ' closing or a list is loading.
            If Not APP_WirdGeschlossen And Not ListeWirdGeladen Then
                ' After a removal, the list is marked as changed and renumbered through
                ' ShowDgvRowNumber with -1, but only when editing is allowed; otherwise the
                ' remaining rows keep their old numbers.
                If Freigabe Or APPSetting.EinstellungenPasswort = "" Then

                    'Init Änderung Nummer wenn Freigabe oder pass = '' gist
                    GeladenePalettenlaufProgrammListeGeaendert = True
                    'nummerierung der Programmliste
                    ShowDgvRowNumber(curDgv, -1)
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Grid-Eigenschaften"

    '-------------------------------------------------------------------------------
    ' Aktualisiert die Sortierreihenfolge der Grids durch neue Laufende Nummer in Spalte 1
    '-------------------------------------------------------------------------------
    Private Sub AktualisierenLaufendeListenNummer(ByRef myDGV As DataGridView)
        Try
            ' The grid is chosen by its Name, and the form field of that name is the one updated;
            ' the passed grid is only used to read the Name. A grid with any other name is left
            ' unchanged.
            Select Case myDGV.Name
                Case "dgvMessauftragListen"
                    With dgvMessauftragListen
                        ' Numbering runs only once APP_Open is true.
                        If APPSetting.APP_Open Then
                            For i As Integer = 0 To .RowCount - 1
                                ' Rows whose list cell compares equal to an empty string are
                                ' skipped, but the number still comes from the row position. With
                                ' a blank row at index 1, rows 0 and 2 get 1 and 3.
                                If Not (.Rows(i).Cells("Liste_Liste").Value = "") Then
                                    .Rows(i).Cells("Nummer_Liste").Value = i + 1
                                End If
                            Next
                        End If
                    End With
                Case "dgvMessauftragListenPalettenlauf"
                    With dgvMessauftragListenPalettenlauf
                        If APPSetting.APP_Open Then
                            For i As Integer = 0 To .RowCount - 1
                                ' This works the same as for the list grid, keyed on
                                ' Programm_Liste instead of Liste_Liste.
                                If Not (.Rows(i).Cells("Programm_Liste").Value = "") Then
                                    .Rows(i).Cells("Nummer_Liste").Value = i + 1
                                End If
                            Next
                        End If
                    End With
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Menüpunke durch button Belegen"
    Private Sub ProgrammSperrenEndsperrenMenu_Click(sender As Object, e As EventArgs) Handles ProgrammSperrenEndsperrenMenu.Click
        Try
            ' Locking or releasing a program requires Freigabe or an empty settings password.
            If (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                Dim pos As Integer = -1
                Dim curDGV As DataGridView = Nothing
                ' The active grid is found by comparing the selected tab's caption with the
                ' localized tab names; a caption that matches none leaves curDGV as Nothing and
                ' nothing changes. The matching changed flag is set even when no row turns out to
                ' be selected.
                Select Case Me.RegisterKarten.SelectedTab.Text
                    Case Lng.Registerkarten.Item(1) 'Mehrfachlauf
                        GeladeneListeGeaendert = True
                        curDGV = dgvMessauftragEinzell
                    Case Lng.Registerkarten.Item(2) 'Listenansicht
                        GeladeneListeListeGeaendert = True
                        curDGV = dgvMessauftragListen
                    Case Lng.Registerkarten.Item(17) 'Palettenlauf
                        GeladenePalettenlaufProgrammListeGeaendert = True
                        curDGV = dgvMessauftragListenPalettenlauf
                End Select
                If curDGV IsNot Nothing Then
                    With curDGV
                        If .CurrentCell IsNot Nothing Then
                            pos = .CurrentCell.RowIndex
                            If pos > -1 Then
                                Dim tmpColor As Color = .Rows(pos).DefaultCellStyle.ForeColor
                                ' This toggles the row colour. A row in FarbeFrei or plain black
                                ' becomes FarbeGesperrt; any other colour, including
                                ' FarbeGesperrt, becomes FarbeFrei. A fresh black row therefore
                                ' needs one click to lock and a second to release.
                                Select Case tmpColor
                                    Case APPSetting.FarbeFrei, Color.Black
                                        .Rows(pos).DefaultCellStyle.ForeColor = APPSetting.FarbeGesperrt
                                    Case Else
                                        .Rows(pos).DefaultCellStyle.ForeColor = APPSetting.FarbeFrei
                                End Select
                            End If
                        End If
                    End With

                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region

#Region "Mehrfachlauf Lesen, Schreiben und bearbeiten der Datei Mehrfachlaufliste "
    '-------------------------------------------------------------------------------
    'Falls eine Barkodeliste eingelesen wird, dann wird hier die Liste gesucht und geladen 
    ' mit der Variable "ListenBoxWirdResetet = True", wird die Aktualisierung gestoped weil ja die ListBox Item gelöscht wird
    ' dann wird die Liste aus der Liste BarcodeTabelle herausgesucht zum Laden
    '-------------------------------------------------------------------------------
    Private Function MitBCListeWurdeGeladen() As Boolean
        Try
            Dim listeFullFileName As String = ""
            Dim listePos As Integer = -1
            'Mit true wird das svaColorScheme Event bei Löschung der Liste gestoped
            ListeBoxWirdResetet = True
            ' MyStartBarcodeString converts the scanned text into the key compared with the
            ' Barcode_Liste column; a result of Nothing or an empty string counts as an unknown
            ' barcode.
            Dim tmpStartBCString = MyStartBarcodeString(tbxBarkodeStart.Text)
            Select Case tmpStartBCString
                ' For an unknown barcode, the info message shows the raw scanned text, because the
                ' converted value is empty. The field is then cleared, ListeBoxWirdResetet is
                ' reset and False is returned.
                Case Nothing, ""
                    Dim tmpMyReadableString = tmpStartBCString
                    If String.IsNullOrEmpty(tmpMyReadableString) Then
                        tmpMyReadableString = tbxBarkodeStart.Text
                    End If
                    InfoListeFuerBarCodeNichtEingerichtet(tmpMyReadableString)
                    tbxBarkodeStart.Text = ""
                    'Mit False wird das bei Änderung (in der Listebox) der Event ausgelost und somie die Aktualisierung gestartet
                    ListeBoxWirdResetet = False
                    Return False
                Case Else
                    With dgvMessauftragListen
                        ' The search stops at RowCount - 2, so the last grid row is never matched.
                        ' The first row with an equal barcode wins, and later duplicates are
                        ' ignored.
                        For pos As Integer = 0 To .RowCount - 2
                            If .Rows(pos).Cells("Barcode_Liste").Value = tmpStartBCString Then 'dieser Variante für Array
                                ' The path and file name columns are joined here only to mark that
                                ' a match was found; opening below uses ListenPfad at the same row
                                ' index.
                                listeFullFileName = .Rows(pos).Cells("Pfad_Liste").Value & .Rows(pos).Cells("Liste_Liste").Value
                                tbxBarkodeStart.Text = ""
                                listePos = pos
                                Exit For
                            End If
                        Next
                    End With
            End Select
            ' This point is reached only from the search branch, so the converted barcode is
            ' non-empty and is what the message shows when no row matched.
            If listeFullFileName = "" Then
                Dim tmpMyReadableString = tmpStartBCString
                If String.IsNullOrEmpty(tmpMyReadableString) Then
                    tmpMyReadableString = tbxBarkodeStart.Text
                End If
                InfoListeFuerBarCodeNichtEingerichtet(tmpMyReadableString)
                tbxBarkodeStart.Text = ""


                'Mit False wird das bei Änderung (in der Listebox) der Event ausgelost und somie die Aktualisierung gestartet
                ListeBoxWirdResetet = False
                Return False
            End If
            ' The list is opened only if the file at ListenPfad(listePos) exists; the view then
            ' switches to the single-list grid and its radio button. If the file is missing, no
            ' message is shown.
            If File.Exists(ListenPfad(listePos)) Then
                mdlMehrfacherLauf.AblaufDateiOeffnen(ListenPfad(listePos))
                rbt_AnsichtListe.Checked = True
                rbt_AnsichtListen.Checked = False
                dgvMessauftragMehrfachlauf.Visible = True
                dgvMessauftragListen.Visible = False
            Else
                ListeBoxWirdResetet = False
                Return False
            End If
            'Mit False wird das bei Änderung (in der Listebox) der Event ausgelost und somie die Aktualisierung gestartet
            ListeBoxWirdResetet = False

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            ListeBoxWirdResetet = False
            Return False
        End Try
        ' True is returned after a matched barcode whose list file existed. False is returned for
        ' an unknown or unmatched barcode, a missing list file or a logged exception.
        Return True
    End Function

    Private Sub Grt_Messauftrag_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles dgvMessauftragMehrfachlauf.ColumnWidthChanged
        Try
            ' GridBreiteSetzen runs only after APP_Open is set, so width changes made while the
            ' form is being built do not trigger it.
            If (APPSetting.APP_Open) Then
                GridBreiteSetzen()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Grids (MessauftragEinzell,Listen,Palettenläufe, Liste) vergrössern/verkleinern "

    '-------------------------------------------------------------------------------
    ' Je nach Länge der Spalte oder Breite der Spalte wird die Spalte vergrössert
    '------------------------------------------------------------------------------- 
    Private Sub SizeMessauftragEinzellaufMessauftragListenPalettenlaufListen()
        Try
            ' Only the grid on the selected tab is resized; the three branches do the same
            ' calculation on different grids.
            Select Case Me.RegisterKarten.SelectedTab.Text
                Case Lng.Registerkarten.Item(1) 'Mehrfachlauf
                    With dgvMessauftragEinzell
                        ' SuspendLayout and ResumeLayout bracket the changes, so the grid lays
                        ' itself out once instead of after every column.
                        .SuspendLayout()
                        ' Forcing at least one row avoids a division by zero in the height
                        ' calculation.
                        If .RowCount < 1 Then .RowCount = 1
                        ' Row height is the space below the column headers divided by the row
                        ' count, minus 1. A height of 400, headers of 40 and 9 rows give 360 / 9 -
                        ' 1 = 39. CInt rounds to the nearest integer, with ties to even.
                        Dim neueHoehe As Integer = CInt(CDbl(.Height - .ColumnHeadersHeight) / CDbl(.RowCount) - 1) ' - Sicherheitenabzug. für kleine silber Tabelle -2 Für grosse Tabell -1
                        ' RowTemplate.Height applies to rows created afterwards; rows already in
                        ' the grid keep their height.
                        .RowTemplate.Height = neueHoehe
                        ' Each column except the last gets an equal share of the width beside the
                        ' row headers. A width of 600, row headers of 40 and 4 columns give 560 /
                        ' 4 - 1 = 139.
                        Dim neueBreite As Integer = CInt(CDbl(.Width - .RowHeadersWidth) / CDbl(.ColumnCount) - 1)
                        For i As Integer = 0 To .ColumnCount - 1
                            If Not (i = .ColumnCount - 1) Then
                                .Columns(i).Width = neueBreite
                            Else
                                ' The last column fills whatever width remains, absorbing the
                                ' rounding and the 1-pixel deductions.
                                .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                            End If
                        Next
                        .ResumeLayout()
                    End With
                ' This is the same sizing, applied to the list grid.
                Case Lng.Registerkarten.Item(2) 'Grt_Messauftrag
                    With dgvMessauftragListen
                        .SuspendLayout()
                        If .RowCount < 1 Then .RowCount = 1
                        Dim neueHoehe As Integer = CInt(CDbl(.Height - .ColumnHeadersHeight) / CDbl(.RowCount) - 1) ' - Sicherheitenabzug. für kleine silber Tabelle -2 Für grosse Tabell -1
                        .RowTemplate.Height = neueHoehe
                        Dim neueBreite As Integer = CInt(CDbl(.Width - .RowHeadersWidth) / CDbl(.ColumnCount) - 1)
                        For i As Integer = 0 To .ColumnCount - 1
                            If Not (i = .ColumnCount - 1) Then
                                .Columns(i).Width = neueBreite
                            Else
                                .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                            End If
                        Next
                        .ResumeLayout()
                    End With
                ' This is the same sizing, applied to the pallet run list.
                Case Lng.Registerkarten.Item(17) 'Palettenlaufliste
                    With dgvMessauftragListenPalettenlauf
                        .SuspendLayout()
                        If .RowCount < 1 Then .RowCount = 1
                        Dim neueHoehe As Integer = CInt(CDbl(.Height - .ColumnHeadersHeight) / CDbl(.RowCount) - 1) ' - Sicherheitenabzug. für kleine silber Tabelle -2 Für grosse Tabell -1
                        .RowTemplate.Height = neueHoehe
                        Dim neueBreite As Integer = CInt(CDbl(.Width - .RowHeadersWidth) / CDbl(.ColumnCount) - 1)
                        For i As Integer = 0 To .ColumnCount - 1
                            If Not (i = .ColumnCount - 1) Then
                                .Columns(i).Width = neueBreite
                            Else
                                .Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                            End If
                        Next
                        .ResumeLayout()
                    End With
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#End Region

#Region "Menü Palettenächer/Paletlänge startet PPS manuell(FrmPalettenLauf)"

    '-------------------------------------------------------------------------------
    ' Aufruf des Palettenlaufs
    '-------------------------------------------------------------------------------
    Private Sub PalettenprogrammStartenMenu_Click(sender As Object, e As EventArgs) Handles PalettenprogrammStartenMenu.Click
        ' The menu item goes through StartPalletManual, which does nothing unless the pallet run
        ' tab is selected.
        StartPalletManual()
    End Sub

    '-------------------------------------------------------------------------------
    ' Aufruf des Palettenlaufs
    '-------------------------------------------------------------------------------
    Private Sub StartPalletManual()
        Dim logTrue = True
        ' LogPrcName takes the current method's name from the top stack frame, for use in the
        ' debug log entry.
        Dim LogPrcName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' A manual start is refused while a multi-pallet run is in use.
            If Not MultiPallet Is Nothing Then
                If MultiPallet.Use Then
                    Exit Sub
                End If
            End If
            ' This only runs on the pallet run tab; its caption is compared with the localized tab
            ' name.
            If RegisterKarten.SelectedTab.Text.Equals(Lng.Registerkarten.Item(17)) Then
                If DebugMode Then WriteLogFile($"PRC: {LogPrcName}; Pallet is started manualy", "StartPalletManual")
                ' MitTasterkombinationGestartet stays True for the whole start attempt and is
                ' reset right after, whether or not a run was started.
                MitTasterkombinationGestartet = True
                ' A selected program is required: a label text of 3 characters or fewer means no
                ' start, although the cleanup below still runs.
                If lbl_AusgewaehltesProgramm.Text.Length > 3 Then
                    ' The start follows a fixed order. With barcode start active, the run starts
                    ' at once. Otherwise, if manual starts need confirmation, an already shown
                    ' picture or a manually loaded program counts as the confirmation: its flag
                    ' goes back to False and the run starts. If neither applies, the picture
                    ' dialog decides. With confirmation switched off, the run starts directly.
                    Select Case APPSetting.StartMitBarCodeActiv
                        Case logTrue
                            PalettenprogrammStart()
                        Case Else
                            Select Case APPSetting.BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf
                                Case logTrue
                                    Select Case StartPictureShowed
                                        Case logTrue
                                            StartPictureShowed = False
                                            PalettenprogrammStart()
                                        Case Else
                                            Select Case MRManuelLoaded
                                                Case logTrue
                                                    MRManuelLoaded = False
                                                    PalettenprogrammStart()
                                                Case Else
                                                    intX = PPIn
                                                    ' Disposing the default instance makes the next
                                                    ' access create a new form, so the dialog opens
                                                    ' fresh. The run starts only when the dialog closes
                                                    ' with OK; any other result starts nothing.
                                                    FrmBildanzeige.Dispose()
                                                    FrmBildanzeige.ShowDialog()
                                                    Select Case FrmBildanzeige.DialogResult
                                                        Case Windows.Forms.DialogResult.OK
                                                            PalettenprogrammStart()
                                                    End Select
                                            End Select
                                    End Select
                                Case Else
                                    PalettenprogrammStart()
                            End Select
                    End Select
                End If
                ' The multi-selection is cleared after every start attempt on this tab, whether or
                ' not a run was started.
                With PressMultiselection
                    .CTRLPresed = False
                    .StartPos = -1
                    .EndPos = -1
                End With
                MitTasterkombinationGestartet = False
                ' PalletComplited is set back to False after each manual start attempt on the
                ' pallet tab.
                PalletComplited = False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Diverse Anpassung der Labels - Strings, Visible und Enabled"

    Private Sub RemotePanelButtonsDefaultValues()
        Try
            ' Both branches do the same work, so a change in one must be copied to the other. Exit
            ' Sub keeps the work from running a second time after Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(
                    New DlgStringValue(
                    Sub()
                        LblPcdMsg.Text = Nothing
                        ' With both references cleared, Continue, Stop and Cancel act on the
                        ' execution window again.
                        PCD_MessageBox = Nothing

                        Pcd_InputDialog = Nothing

                        tbxMeinKommentar.Text = Nothing
                        tbxMeinKommentar.Visible = False
                        butEraseHit.Visible = True
                        butContinue.Visible = True
                        ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(40)) 'Play
                        LblContinue.Text = Lng.Registerkarten(40) 'Play
                        EnableEraseAndContinueBtn()
                        butStop.Visible = True
                        butStop.Enabled = True
                        butStop.BackgroundImage = My.Resources._Stop
                        ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41)) 'Stop
                        LblStop.Text = Lng.Registerkarten(41) 'Stop
                        butCancel.Visible = True
                        butCancel.Enabled = True
                        butCancel.BackgroundImage = My.Resources.Cancel
                    End Sub))

                Exit Sub
            End If

            LblPcdMsg.Text = Nothing
            PCD_MessageBox = Nothing

            Pcd_InputDialog = Nothing

            tbxMeinKommentar.Text = Nothing
            tbxMeinKommentar.Visible = False
            butEraseHit.Visible = True
            butContinue.Visible = True
            ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(40)) 'Play
            LblContinue.Text = Lng.Registerkarten(40) 'Play
            EnableEraseAndContinueBtn()
            butStop.Visible = True
            butStop.Enabled = True
            butStop.BackgroundImage = My.Resources._Stop
            ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41)) 'Stop
            LblStop.Text = Lng.Registerkarten(41) 'Stop
            butCancel.Visible = True
            butCancel.Enabled = True
            butCancel.BackgroundImage = My.Resources.Cancel
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' Start für die Abfrage per PCDMIS Userbutton
    '-------------------------------------------------------------------------------
    Private Function Start_PCDMIS_MsgBox_RemotepanelButtons() As Boolean
        Try
            Dim logTrue = True
            '----------------------------------------------------------------------
            butEraseHit.Visible = False
            ' All four panel buttons and their labels are hidden first, so only the buttons the
            ' prompt offers become visible again. The labels get new text below, but their Visible
            ' stays False within this method.
            butContinue.Visible = False
            butStop.Visible = False
            butCancel.Visible = False
            LblEraseHit.Visible = False
            LblContinue.Visible = False
            LblStop.Visible = False
            LblCancel.Visible = False

            ' Select Case True picks the first matching Case. A message prompt takes precedence
            ' over an input dialog, and with neither set, all buttons stay hidden.
            Select Case logTrue
                Case Not IsNothing(PCD_MessageBox) 'Abfrage - PCDMIS - Nachricht
                    ' OK and YES both map onto the continue button. When a prompt has both, the
                    ' later YES check leaves the label and tooltip at index 45 instead of 47.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_OK) Then
                        'Taste weiter
                        butContinue.BackgroundImage = My.Resources.YES_SET
                        butContinue.Visible = True
                        butContinue.Enabled = True
                        butContinue.Focus()

                        LblContinue.Text = Lng.Registerkarten(47)
                        ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(47))
                    End If
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_YES) Then
                        'Taste weiter
                        butContinue.BackgroundImage = My.Resources.YES_SET
                        butContinue.Visible = True
                        butContinue.Enabled = True
                        butContinue.Focus()

                        LblContinue.Text = Lng.Registerkarten(45)
                        ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(45))
                    End If
                    ' NO and ABORT both map onto the stop button. NO shows NOT_SET with text 46,
                    ' ABORT shows _Stop with text 41, and ABORT wins when both are present because
                    ' it is checked later.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_NO) Then
                        'Taste stop
                        butStop.BackgroundImage = My.Resources.NOT_SET
                        butStop.Visible = True
                        butStop.Enabled = True


                        LblStop.Text = Lng.Registerkarten(46)
                        ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(46))
                    End If
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_ABORT) Then
                        'Taste stop
                        butStop.BackgroundImage = My.Resources._Stop
                        butStop.Visible = True
                        butStop.Enabled = True


                        LblStop.Text = Lng.Registerkarten(41)
                        ToolTipFirst.SetToolTip(butStop, Lng.Registerkarten(41))
                    End If
                    ' CANCEL maps onto the cancel button with text 39; this tooltip is attached to
                    ' LblCancel, not to butCancel.
                    If PCD_MessageBox.HasButton(PCDLRN.ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL) Then
                        'Taste cancel
                        butCancel.BackgroundImage = My.Resources.CANCEL_SET
                        butCancel.Visible = True
                        butCancel.Enabled = True


                        LblCancel.Text = Lng.Registerkarten(39)
                        ToolTipFirst.SetToolTip(LblCancel, Lng.Registerkarten(39))
                    End If
                ' An input dialog offers continue and cancel. Only the continue label and tooltip
                ' are changed here; the cancel texts stay as they were.
                Case Not IsNothing(Pcd_InputDialog) 'Eingabe Fenster
                    'Taste weiter
                    butContinue.BackgroundImage = My.Resources.YES_SET
                    butCancel.BackgroundImage = My.Resources.CANCEL_SET
                    butContinue.Visible = True
                    butContinue.Enabled = True
                    butContinue.Focus()
                    butCancel.Visible = True
                    butCancel.Enabled = True


                    LblContinue.Text = Lng.Registerkarten(47)
                    ToolTipFirst.SetToolTip(butContinue, Lng.Registerkarten(47))
                Case Else

            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' True is returned in every case, including after a logged exception, so the result tells
        ' the caller nothing about which buttons were set.
        Return True
    End Function

#End Region

#End Region


    Private Sub EnableEraseAndContinueBtn()
        Const lastState As Boolean = True

        Try

            ' In DCC mode erase-hit and continue are greyed out and disabled; otherwise both are
            ' enabled. Both branches must stay identical.
            Select Case Me.InvokeRequired
                Case lastState
                    Me.Invoke(
                        New DlgStringValue(
                        Sub()

                            Select Case PCD.ModeDCC
                                Case lastState
                                    butEraseHit.Enabled = False
                                    butEraseHit.BackgroundImage = My.Resources.StepBackGrey

                                    butContinue.Enabled = False
                                    butContinue.BackgroundImage = My.Resources.PlayGray
                                Case Else
                                    butEraseHit.Enabled = True
                                    butEraseHit.BackgroundImage = My.Resources.StepBack

                                    butContinue.Enabled = True
                                    butContinue.BackgroundImage = My.Resources.Play
                            End Select

                        End Sub))

                Case Else
                    Select Case PCD.ModeDCC
                        Case lastState
                            butEraseHit.Enabled = False
                            butEraseHit.BackgroundImage = My.Resources.StepBackGrey

                            butContinue.Enabled = False
                            butContinue.BackgroundImage = My.Resources.PlayGray
                        Case Else
                            butEraseHit.Enabled = True
                            butEraseHit.BackgroundImage = My.Resources.StepBack

                            butContinue.Enabled = True
                            butContinue.BackgroundImage = My.Resources.Play
                    End Select

            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Class
