''' <summary>
''' Lets the user edit the start code (barcode) of one row in one of the main form's three job grids
''' and writes it back into column 5 of that row. On load it picks the grid from GestartetAus, sizes
''' the form by whether splitting is allowed, places itself near the stored mouse position and
''' detaches the grid's CellMouseEnter handler, which FormClosing attaches again. While the user
''' types, GetStartCode splits the input by the configured pattern into parts, joins them again and
''' shows the result in the label. The toggle switches the label between the raw input and this
''' rebuilt code. OK or Enter writes the label's text into the row unless another row already holds
''' that code, then closes the form.
''' </summary>
Public NotInheritable Class FrmBarCodeEinrichten
    Private dgv As DataGridView
    ''' <summary>
    ''' Column index of the start code cell, used when reading the initial value, checking for
    ''' duplicates and writing the result back.
    ''' </summary>
    Private col As Integer = 5
    Private toolTip As ToolTip

    ''' <summary>
    ''' The tooltip is created once here and disposed in the Disposed handler.
    ''' </summary>
    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        toolTip = New ToolTip() With {
            .AutoPopDelay = 5000,
            .InitialDelay = 300,
            .ReshowDelay = 100,
            .ShowAlways = True
        }

    End Sub

    Private Sub FrmBarCodeEinrichten_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            With TbStartCodeInput
                ' GestartetAus selects which of the main form's grids this dialog works on; the
                ' same grid reference is later used for writing and for restoring its mouse
                ' handler.
                Select Case GestartetAus
                    Case "Barcode_Einzell"
                        dgv = FrmHaupt.dgvMessauftragEinzell
                    Case "Barcode_Liste"
                        dgv = FrmHaupt.dgvMessauftragListen
                    Case "Barcode_PalettenlaufListe"
                        dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                End Select

                'nur wenn auch das Startcodeformat bekannt ist können neue startcodes auch gesplittet werden.
                If Equals(StartCode, Nothing) Then
                    ' An empty start code with an empty part list is created so the flags below
                    ' can be set on it.
                    StartCode = New ClsStartCode With {
                        .Parts = New List(Of Part)
                    }
                End If

                ' Splitting is allowed only when the setting BarcodeNichtSplitten is off;
                ' CanCalculate then drives toggle and label visibility, form height and layout.
                StartCode.CanCalculate = Not APPSetting.BarcodeNichtSplitten
                TogStartCode.Checked = StartCode.UseInput
                TogStartCode.Visible = StartCode.CanCalculate
                LbStartCode.Visible = StartCode.CanCalculate

                ' The height is 122 when the label and toggle are shown and 85 otherwise; equal
                ' minimum and maximum heights mean only the width can change, between 300 and
                ' 1000.
                Height = If(StartCode.CanCalculate, 2 * 60 + 2, 85)
                MinimumSize = New Size(300, Height)
                MaximumSize = New Size(1000, Height)

                MeLocation(dgv)
                ' The grid's mouse-enter handler stays detached while this dialog is open.
                RemoveHandler dgv.CellMouseEnter, AddressOf MdlDGV.DgvJob_CellMouseEnter
                CloseForm(FrmContext)
                Text = Lng.BarCode(1)

                toolTip.SetToolTip(TogStartCode, TogToolTip())
                toolTip.SetToolTip(BtOk, "OK")
                ' The textbox receives the current value of row mye in column col, and the label
                ' starts with the same text so both agree before any typing.
                .Text = dgv.Item(col, mye).Value
                LbStartCode.Text = .Text

                'baue Oberfläche um, wenn splitten nicht möglich ist.
                If Not StartCode.CanCalculate Then
                    ' Without splitting, the OK button and the toggle move into column 1, rows 0
                    ' and 1.
                    TlpStartCode.SetCellPosition(BtOk, New TableLayoutPanelCellPosition(1, 0))
                    TlpStartCode.SetCellPosition(TogStartCode, New TableLayoutPanelCellPosition(1, 1))
                End If

                ' The handler is attached only after the initial text is set, so loading the value
                ' does not trigger a rebuild.
                AddHandler .TextChanged, AddressOf StartCode_TextChanged

                .SelectAll()
                .Focus()
                .Select()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub
    Private Sub MeLocation(dgv As DataGridView)
        Try

            ' Example: with Height 122 the form sits 122 / 2.8 ≈ 43.6 plus 10 pixels below the
            ' mouse position relative to the grid; subtracting BtOk.Left lines the OK button's
            ' left edge up with the mouse X.
            Top = FrmHaupt.Top + dgv.Top + curMausPosY + (Height / 2.8) + 10
            Left = FrmHaupt.Left + dgv.Left + curMausPosX - BtOk.Left
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Sub
    Private Sub TogStartCode_CheckedChanged(sender As Object, e As EventArgs) Handles TogStartCode.CheckedChanged
        Dim tog As CustControl.CustomToggleButton = sender
        Dim tb As CustControl.CustomTextBox = TbStartCodeInput
        'Text ist immer der Originale Startcode aus dem DGV, der Startcode welcher aus den eingetragenen Werten zusammengestellt wird kommt in diese Label.

        StartCode.UseInput = tog.Checked
        ' When checked the label shows the input unchanged; otherwise it is rebuilt, and
        ' GetStartCode reads the toggle's new state.
        LbStartCode.Text = If(StartCode.UseInput, tb.Text, GetStartCode(tb))

        toolTip.SetToolTip(tog, TogToolTip)

        TbStartCodeInput.SelectAll()
        TbStartCodeInput.Focus()
    End Sub
    Private Function TogToolTip() As String
        Try
            If Not Equals(StartCode, Nothing) Then

                ' Tooltip text index 3 when the input is used as is, index 2 when it is rebuilt;
                ' Nothing is returned when no start code exists.
                Return If(StartCode.UseInput, Lng.BarCode(3), Lng.BarCode(2))
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
        Return Nothing
    End Function
    Private Sub StartCode_TextChanged(sender As Object, e As EventArgs)

        ' The label is recalculated on every text change.
        LbStartCode.Text = GetStartCode(TbStartCodeInput)
    End Sub
    Private Function GetStartCode(tb As TextBox) As String

        Dim tbText = tb.Text
        Dim cond = Not TogStartCode.Checked
        'falls die Bedingungen zutreffen wird der Barcode aus dem Eingabefeld genommen
        'und es wird mit den Variablen neu zusammengebaut.
        Try
            ' A rebuild happens only when splitting is allowed, the toggle is off and the text is
            ' not empty; in every other case the text is returned unchanged.
            If StartCode?.CanCalculate And cond AndAlso Not String.IsNullOrEmpty(tbText) Then

                ' Parts are reset on each call so they reflect only the current text.
                StartCode.Parts = New List(Of Part)
                Dim mt = BarcodeSplitParameter
                Select Case mt.MusterType
                    Case MusterTypes.NachTrennzeichen
                        'neucodierung nur möglich, wenn genau so viele Trennzeichen vorhanden sind wie ursprünglich im startcode mit den Daten hinterlegt wurde.
                        'die anzahl der trennzeichen im Barcode ist immer plus 1 als die anzahl Trennzeichen die eingetragen wurden!
                        If mt.TrennString IsNot Nothing Then
                            Dim trennCount = tbText.Count(Function(x) x = mt.TrennString)
                            ' Example: three variable numbers need at least two delimiters, which
                            ' split the text into three pieces.
                            If trennCount >= mt.VariablenNummern?.Length - 1 Then
                                Dim value = tbText.Split(mt.TrennString)
                                For i = 0 To value.Length - 1
                                    ' Pieces beyond the configured variables are ignored; piece i
                                    ' gets the name VariablenIDs(i) and the sort index from
                                    ' VariablenNummern(i), and entries whose number is not an
                                    ' integer are skipped.
                                    If i <= mt.VariablenNummern.Length - 1 Then
                                        Dim vn = mt.VariablenNummern(i)
                                        Dim num As Integer = 0
                                        If Integer.TryParse(vn, num) Then
                                            Dim v = tbText.Split(mt.TrennString)(i)
                                            StartCode.Parts.Add(New Part With {
                                                .Name = mt.VariablenIDs(i),
                                                .Value = v,
                                                .Index = Integer.Parse(mt.VariablenNummern(i))
                                                })
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Case MusterTypes.NachLaenge
                        'die Neucodierung kann auch funktionieren, wenn die Startcodelänge länger ist als die eingetragenen Längen der Abschnitte für die Variablen.
                        If tb.TextLength >= CDbl(mt.AbschnittsLaenge.Max) Then
                            For i = 0 To mt.VariablenAnzahl - 1
                                If i <= mt.VariablenNummern.Length - 1 Then
                                    Dim vn = mt.VariablenNummern(i)
                                    Dim num As Integer = 0
                                    If Integer.TryParse(vn, num) Then
                                        ' Section starts are 1-based. Example: start 3 and length
                                        ' 4 need at least 6 characters, and Substring(2, 4) yields
                                        ' characters 3 to 6.
                                        If tb.TextLength >= CDbl(mt.AbschnittStart(i)) - 1 + CDbl(mt.AbschnittsLaenge(i)) Then
                                            Dim v = tbText.Substring(CDbl(mt.AbschnittStart(i)) - 1, mt.AbschnittsLaenge(i))

                                            StartCode.Parts.Add(New Part With {
                                                .Name = mt.VariablenIDs(i),
                                                .Value = v,
                                                .Index = Integer.Parse(mt.VariablenNummern(i))
                                                })
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select

                If StartCode.Parts.Count > 0 Then
                    ' Parts are joined without separators in ascending Index order, so a part with
                    ' Index 2 "B" and one with Index 1 "A" give "AB".
                    Return String.Join("", StartCode.Parts.OrderBy(Function(x) x.Index).Distinct().OrderBy(Function(x) x.Index).ToList().Select(Function(x) x.Value))
                End If
                ' If no part could be extracted, the input is returned unchanged.
                Return tbText
            End If
            Return tbText
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
        ' Reached only after an exception has been logged.
        Return Nothing

    End Function

    Private Sub But_OK_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        OkClicked()
    End Sub
    Private Sub FrmBarCodeEinrichten_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter on the form acts like the OK button.
        If e.KeyData = Keys.Enter Then OkClicked()
    End Sub
    Private Sub OkClicked()
        Try

            With dgv
                ' The label's text is written, not the textbox's, so the rebuilt code is what
                ' lands in the grid.
                Dim t = LbStartCode.Text
                'has the code somewhere else but in the same position
                If Not ItemContains(dgv, t, col) Then


                    .SuspendLayout()
                    'prevent Adding an Barcode to the Line, which already marked cell B.C. EINZELL

                    If Not .Item(col, mye).FormattedValue.ToString().Equals(t, StringComparison.InvariantCultureIgnoreCase) Then
                        ' The grid is made writable only for this assignment; ResetLoadedList runs
                        ' only when the stored value actually changes, compared without regard to
                        ' case.
                        .ReadOnly = False
                        .Item(col, mye).Value = t
                        .ReadOnly = True
                        ResetLoadedList(dgv)
                    End If
                End If

                ' The form closes even when a duplicate was found, after CodeSchonVorhanden has
                ' reported that row.
                Close()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        Finally
            ' Pairs with SuspendLayout above, so layout resumes whether or not an exception
            ' occurred.
            dgv.ResumeLayout()
        End Try

    End Sub

    Private Function ItemContains(dgv As DataGridView, search As String, col As Integer) As Boolean
        Try

            If Not String.IsNullOrEmpty(search) Then
                ' Formatted cell values are compared without regard to case, and the first
                ' matching row is taken.
                Dim row = dgv.Rows.Cast(Of DataGridViewRow)().Where(Function(r) (r.Cells(col).FormattedValue.ToString().Equals(search, StringComparison.InvariantCultureIgnoreCase))).FirstOrDefault()
                ' A match in the row being edited is not a duplicate; an empty search text always
                ' gives False.
                If row?.Index > -1 AndAlso row?.Index <> mye Then
                    CodeSchonVorhanden(row.Index)
                    Return True
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Scans rows 0 to RowCount − 2 of the selected grid and reports the first other row whose cell
    ''' equals the non-empty code; the pallet-run grid is compared on its "Barcode_Liste" column.
    ''' </summary>
    Private Function StartCodeExists(ByVal code As String) As Boolean
        Try
            Dim tmpBool As Boolean = False
            Dim count As Integer = 0
            Select Case GestartetAus
                Case "Barcode_Einzell"
                    count = FrmHaupt.dgvMessauftragEinzell.RowCount - 2
                Case "Barcode_Liste"
                    count = FrmHaupt.dgvMessauftragListen.RowCount - 2
                Case "Barcode_PalettenlaufListe"
                    count = FrmHaupt.dgvMessauftragListenPalettenlauf.RowCount - 2
            End Select
            For i As Integer = 0 To count
                Select Case GestartetAus
                    Case "Barcode_Einzell"
                        If FrmHaupt.dgvMessauftragEinzell.Rows(i).Cells("Barcode_Einzell").Value = code And code <> "" And i <> mye Then
                            tmpBool = True
                            CodeSchonVorhanden(i)
                            Exit For
                        End If
                    Case "Barcode_Liste"
                        If FrmHaupt.dgvMessauftragListen.Rows(i).Cells("Barcode_Liste").Value = code And code <> "" And i <> mye Then
                            tmpBool = True
                            CodeSchonVorhanden(i)
                            Exit For
                        End If

                    Case "Barcode_PalettenlaufListe"
                        If FrmHaupt.dgvMessauftragListenPalettenlauf.Rows(i).Cells("Barcode_Liste").Value = code And code <> "" And i <> mye Then
                            tmpBool = True
                            CodeSchonVorhanden(i)
                            Exit For
                        End If
                End Select
            Next
            Return tmpBool

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
        Return False
    End Function
    Private Sub Frm_BarCodeEinrichten_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the launch mode, shows the main form again and reattaches the grid's mouse-enter
        ' handler removed on load.
        GestartetAus = ""
        FrmHaupt.Show()
        AddHandler dgv.CellMouseEnter, AddressOf MdlDGV.DgvJob_CellMouseEnter
    End Sub

    Private Sub FrmBarCodeEinrichten_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        toolTip?.Dispose()
    End Sub

End Class
