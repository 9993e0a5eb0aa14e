Imports System.Windows

''' <summary>
''' Lets the operator enter a code for one row of a job grid, previews the result, and writes it
''' into that row unless another row already holds it. Load picks the grid from GestartetAus, reads
''' the cell at column col and row mye, sizes the dialog, places it near the cursor, and detaches
''' the grid's mouse-enter handler until FormClosing attaches it again. Every text change runs
''' GetStartCode, which cuts the text by separator or by fixed positions from BarcodeSplitParameter
''' and joins the parts into LbStartCode, unless the toggle is on or splitting is switched off.
''' Enter or the button runs OkClicked, which checks the preview with ItemContains before storing
''' it.
''' </summary>
Partial Public NotInheritable Class FrmBarCodeEinrichten
    ''' <summary>
    ''' Grid chosen in Load from GestartetAus; OkClicked, ItemContains and FormClosing all rely on
    ''' it being set there.
    ''' </summary>
    Dim dgv As DataGridView
    ''' <summary>
    ''' Column index where the code is read on opening, written on OK and searched for duplicates.
    ''' </summary>
    Dim col As Integer = 5
    Dim toolTipStartCode As ToolTip


    ''' <summary>
    ''' ShowAlways lets the tooltips appear even while the dialog is not the active window.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        toolTipStartCode = New ToolTip With {
            .AutoPopDelay = 5000,
            .InitialDelay = 300,
            .ReshowDelay = 100,
            .ShowAlways = True
        }
    End Sub

#Region "Funktionen"
    Private Sub FrmBarCodeEinrichten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            With TbStartCodeInput
                Select Case GestartetAus 'geändert
                    ' If GestartetAus matches none of these cases, dgv stays Nothing and the first
                    ' grid access below throws into the Catch.
                    Case "Barcode_Einzell" : dgv = FrmHaupt.dgvMessauftragEinzell
                    Case "Barcode_Liste" : dgv = FrmHaupt.dgvMessauftragListen
                    Case "Barcode_PalettenlaufListe" : dgv = FrmHaupt.dgvMessauftragListenPalettenlauf
                End Select

                ' Creates the shared StartCode with an empty Parts list so later code never meets
                ' a Nothing list.
                If StartCode Is Nothing Then StartCode = New ClsStartCode With {
                    .Parts = New List(Of Part)
                }

                ' Worked out again on every opening, so a change to BarcodeNichtSplitten takes
                ' effect the next time the dialog opens.
                StartCode.CanCalculate = Not APPSetting.BarcodeNichtSplitten

                TogStartCode.Checked = StartCode.UseInput
                TogStartCode.Visible = StartCode.CanCalculate
                LbStartCode.Visible = StartCode.CanCalculate
                ' 122 leaves room for the second layout row with the preview label; 85 shows only
                ' the input row when splitting is off.
                Height = If(StartCode.CanCalculate, 122, 85)
                MinimumSize = New System.Drawing.Size(300, Height)
                MaximumSize = New System.Drawing.Size(1000, Height)
                MeLocation(dgv)

                ' Detached while the dialog is open; FormClosing attaches it once again, so the
                ' removes and adds stay balanced.
                RemoveHandler dgv.CellMouseEnter, AddressOf MdlDGV.DgvJob_CellMouseEnter

                CloseForm(FrmContext)

                Text = Lng.BarCode(1)

                toolTipStartCode.SetToolTip(TogStartCode, TogToolTip())
                toolTipStartCode.SetToolTip(BtOk, "OK")

                'zeigt entweder den abgescannten Barcode oder den aus dem Splitting resultierenden Startcode an
                .Text = dgv(col, mye).Value
                ' The preview starts as the stored cell text, not as a split result.
                LbStartCode.Text = .Text

                'Button > an die richtige Stelle
                If Not StartCode.CanCalculate Then
                    ' With the toggle and preview hidden, the button moves up beside the input so
                    ' the dialog can be one row high.
                    TlpStartCode.SetCellPosition(BtOk, New TableLayoutPanelCellPosition(1, 0))
                    TlpStartCode.SetCellPosition(TogStartCode, New TableLayoutPanelCellPosition(1, 1))
                End If

                ' Attached only after the initial text is set, so loading the cell does not start
                ' a split.
                AddHandler TbStartCodeInput.TextChanged, AddressOf StartCode_TextChanged

                .SelectAll()
                .Focus()
                .Select()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub MeLocation(ByVal dgv As DataGridView)
        Try
            ' The Double from Height / 2.8 is rounded to an Integer when it is assigned to Top.
            Me.Top = FrmHaupt.Top + dgv.Top + curMausPosY + (Me.Height / 2.8) + 10
            ' Subtracting BtOk.Left lines the OK button up roughly with the cursor's horizontal
            ' position over the grid.
            Me.Left = FrmHaupt.Left + dgv.Left + curMausPosX - BtOk.Left
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub TogStartCode_CheckedChanged(sender As Object, e As EventArgs) Handles TogStartCode.CheckedChanged
        Dim tog As CustControl.CustomToggleButton = sender
        Dim tb = TbStartCodeInput

        StartCode.UseInput = tog.Checked
        ' Toggle on shows the raw input; toggle off shows the split result.
        LbStartCode.Text = If(StartCode.UseInput, tb.Text, GetStartCode(tb))
        toolTipStartCode.SetToolTip(tog, TogToolTip())

        TbStartCodeInput.SelectAll()
        TbStartCodeInput.Focus()
    End Sub

    Private Function TogToolTip() As String
        Try
            If Not StartCode Is Nothing Then
                Return If(StartCode.UseInput, Lng.BarCode(3), Lng.BarCode(2))
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached when StartCode is Nothing or the lookup failed, which leaves the tooltip empty.
        Return Nothing
    End Function

    Private Sub StartCode_TextChanged(sender As Object, e As EventArgs)
        LbStartCode.Text = GetStartCode(TbStartCodeInput)
    End Sub

    Private Function GetStartCode(tb As TextBox) As String
        Dim t = tb.Text
        ' Splitting runs only while the toggle is off.
        Dim checked = Not TogStartCode.Checked
        Try
            ' If StartCode is Nothing, the ?. result is Nothing, which If treats as False, so the
            ' raw text is returned.
            If (StartCode?.CanCalculate And checked) And Not String.IsNullOrEmpty(t) Then
                ' Rebuilt on every call so parts from earlier keystrokes do not pile up.
                StartCode.Parts = New List(Of Part)

                Select Case BarcodeSplitParameter.MusterType
                    Case MusterTypes.NachTrennzeichen 'Trennzeichen
                        If BarcodeSplitParameter.TrennString IsNot Nothing Then
                            ' Counts the characters equal to TrennString.
                            Dim maxTrennzeichen As Integer = t.Count(Function(x) CStr(x) = BarcodeSplitParameter.TrennString)

                            ' The text needs at least one separator fewer than there are variable
                            ' numbers; for example, "12;AB;7" has 2 separators, which is enough
                            ' for 3 numbers.
                            If maxTrennzeichen >= BarcodeSplitParameter.VariablenNummern?.Length - 1 Then
                                Dim ich = t.Split(BarcodeSplitParameter.TrennString).Length - 1

                                ' Pieces beyond the configured numbers are skipped, and so are
                                ' pieces whose number is not an integer.
                                For j As Integer = 0 To ich
                                    If j <= BarcodeSplitParameter.VariablenNummern.Length - 1 Then
                                        Dim x = BarcodeSplitParameter.VariablenNummern(j)
                                        Dim y As Integer = 0
                                        If Integer.TryParse(x, y) Then
                                            Dim sub_1 = t.Split(BarcodeSplitParameter.TrennString)(j)
                                            ' With numbers {"2","1","3"}, the pieces "12","AB","7"
                                            ' get Index 2,1,3, and the join below gives "AB127".
                                            StartCode.Parts.Add(New Part With {
                                                                            .Name = BarcodeSplitParameter.VariablenIDs(j),
                                                                            .Value = sub_1,
                                                                            .Index = Integer.Parse(BarcodeSplitParameter.VariablenNummern(j))
                                                                        })
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Case MusterTypes.NachLaenge 'Feste Länge
                        ' No part is cut until the text is as long as AbschnittsLaenge.Max.
                        If tb.TextLength >= CDbl(BarcodeSplitParameter.AbschnittsLaenge.Max) Then

                            For j As Integer = 0 To BarcodeSplitParameter.VariablenAnzahl - 1
                                If j <= BarcodeSplitParameter.VariablenNummern.Length - 1 Then
                                    Dim x = BarcodeSplitParameter.VariablenNummern(j)
                                    Dim y As Integer = 0

                                    If Integer.TryParse(x, y) Then
                                        ' AbschnittStart is 1-based. For example, start 5 and
                                        ' length 4 need at least 8 characters and give
                                        ' Substring(4, 4), so "ABCD1234" yields "1234"; a section
                                        ' that does not fit is skipped.
                                        If tb.TextLength >= CDbl(BarcodeSplitParameter.AbschnittStart(j)) - 1 + CDbl(BarcodeSplitParameter.AbschnittsLaenge(j)) Then
                                            Dim sub_1 = t.Substring(CDbl(BarcodeSplitParameter.AbschnittStart(j)) - 1, BarcodeSplitParameter.AbschnittsLaenge(j))
                                            StartCode.Parts.Add(New Part With {
                                                                                .Name = BarcodeSplitParameter.VariablenIDs(j),
                                                                                .Value = sub_1,
                                                                                .Index = Integer.Parse(BarcodeSplitParameter.VariablenNummern(j))
                                                                            })
                                        End If
                                    End If
                                End If
                            Next
                        End If
                End Select
                ' When no part was produced, t keeps the raw input, so the preview shows the text
                ' unchanged.
                If StartCode.Parts.Count > 0 Then
                    StartCode.Parts.OrderBy(Function(x) x.Index)
                    ' Parts are joined without a separator, in ascending Index order.
                    t = String.Join("", StartCode.Parts.OrderBy(Function(x) x.Index).Distinct.ToList.Select(Function(x) x.Value))
                End If
            End If
            Return t
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached only after an exception, so the preview then gets Nothing.
        Return Nothing
    End Function

    Private Sub But_OK_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        OkClicked()
    End Sub

    Private Sub FrmBarCodeEinrichten_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is set on the form, so Enter reaches this handler even while the input box
        ' has focus.
        If e.KeyData = Keys.Enter Then OkClicked()
    End Sub

    Private Sub OkClicked()
        Try
            With LbStartCode
                Dim t = .Text
                Dim c = StringComparison.InvariantCultureIgnoreCase
                ' A code held by another row is not written, but the dialog still closes.
                If Not ItemContains(dgv, t, col) Then
                    dgv.SuspendLayout()
                    ' A value equal to the current cell, ignoring case, is not rewritten, so
                    ' ResetLoadedList only runs on a real change.
                    If Not dgv(col, mye).FormattedValue.ToString.Equals(t, c) Then
                        ' The grid is opened only for this one write and then locked again.
                        dgv.ReadOnly = False
                        dgv(col, mye).Value = t
                        dgv.ReadOnly = True
                        ResetLoadedList(dgv)
                    End If
                End If
                Me.Close()
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            dgv.ResumeLayout()
        End Try
    End Sub

    Private Function ItemContains(ByVal dgv As DataGridView, search As String, col As Integer) As Boolean
        Try
            ' An empty search always counts as free, so several rows can end up with an empty
            ' code.
            If Not String.IsNullOrEmpty(search) Then
                Dim c = StringComparison.InvariantCultureIgnoreCase
                Dim row = dgv.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(col).FormattedValue.ToString.Equals(search, c)).FirstOrDefault
                ' Only the first matching row counts; if that row is the edited row mye, the code
                ' is treated as free. When nothing matches, row is Nothing, the comparison yields
                ' Nothing, and AndAlso treats it as False.
                If row?.Index > -1 AndAlso Not row?.Index = mye Then
                    CodeSchonVorhanden(row.Index)
                    Return True
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Function StartCodeExists(ByVal code As String) As Boolean
        Try
            Dim istVorhanden As Boolean = False
            Dim y As Integer = 0

            Select Case GestartetAus 'geändert
                ' The loop stops one row before the last row of the grid.
                Case "Barcode_Einzell" : y = FrmHaupt.dgvMessauftragEinzell.RowCount - 2
                Case "Barcode_Liste" : y = FrmHaupt.dgvMessauftragListen.RowCount - 2
                Case "Barcode_PalettenlaufListe" : y = FrmHaupt.dgvMessauftragListenPalettenlauf.RowCount - 2
            End Select

            For i As Integer = 0 To y
                Select Case GestartetAus 'geändert
                    Case "Barcode_Einzell"
                        ' An empty code never counts as a match, and the edited row mye is
                        ' skipped.
                        If FrmHaupt.dgvMessauftragEinzell.Rows.Item(i).Cells("Barcode_Einzell").Value = code And code <> "" And i <> mye Then
                            istVorhanden = True 'Für ValidatingFunktion
                            CodeSchonVorhanden(i)
                            Exit For
                        End If
                    Case "Barcode_Liste"
                        If FrmHaupt.dgvMessauftragListen.Rows.Item(i).Cells("Barcode_Liste").Value = code And code <> "" And i <> mye Then
                            istVorhanden = True 'Für ValidatingFunktion
                            CodeSchonVorhanden(i)
                            Exit For
                        End If
                    Case "Barcode_PalettenlaufListe"
                        ' This grid is searched in its "Barcode_Liste" column.
                        If FrmHaupt.dgvMessauftragListenPalettenlauf.Rows.Item(i).Cells("Barcode_Liste").Value = code And code <> "" And i <> mye Then
                            istVorhanden = True 'Für ValidatingFunktion
                            CodeSchonVorhanden(i)
                            Exit For
                        End If
                End Select
            Next
            Return istVorhanden
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Private Sub Frm_BarCodeEinrichten_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cleared so the next opening needs a fresh GestartetAus from its caller.
        GestartetAus = ""
        FrmHaupt.Show()
        ' Gives back the mouse-enter handler removed in Load.
        AddHandler dgv.CellMouseEnter, AddressOf MdlDGV.DgvJob_CellMouseEnter
    End Sub

    Private Sub FrmBarCodeEinrichten_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        toolTipStartCode?.Dispose()
    End Sub
#End Region
End Class
