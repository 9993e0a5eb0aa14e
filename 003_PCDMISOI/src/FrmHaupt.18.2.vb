Imports System.ComponentModel
Imports Newtonsoft.Json
Imports PCDMIS_OI.PalletRun.Multi
Imports PCDMIS_OI.Utils
Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form

#Region "Multi pallet"

    '    Parameter           Beschreibung
    '    routine             Maschinenroutine (optional)
    '    startCode           Startcode des Teils (optional)

    ''' <summary>
    ''' Dient zur Anlage eines Mehrfachpalettenwechsels
    ''' </summary>
    ''' <param name="routine">Das abzuarbeitende PRG Programm. Kann optional für Abfrage mit Nothing übergeben werden</param>
    ''' <param name="startCode">Der Startcode der zu spannenden Palette, kann auch leer/Nothing sein</param>
    ''' <returns>
    ''' True: Abfrage und Prüfung erfolgreich, 
    ''' False: Problem bei der muliplen Palettenanlage
    ''' </returns>
    ''' <remarks></remarks>
    Private Function RoutineForMultiPallet(routine As String, Optional startCode As String = Nothing) As Boolean
        ' The method name is passed to GetFileContent for its logging.
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            If routine Is Nothing Then
                With New OpenFileDialog
                    .Filter = $"{Lng.SpeichernLadenMenu(3)}  (*.PRG)|*.PRG|{Lng.SpeichernLadenMenu(9)}|*.*"
                    .FileName = ""
                    .InitialDirectory = PfadPalettenlaufStarten
                    .Multiselect = False      ' Mehrfachauswahl von Dateien ist nicht erlaubt
                    If .ShowDialog = DialogResult.OK Then
                        routine = .FileName
                        PfadPalettenlaufStarten = IO.Path.GetDirectoryName(.FileName) & "\" 'Pfad für Palettenlauf aktualisieren
                    End If
                End With
            End If

            ' If the dialog is cancelled, no pallet is added and the UI stays unchanged.
            If routine Is Nothing Then Return False

            lbl_AusgewaehltesProgramm.Text = routine
            'Prepare values for the new pallet
            If MultiPallet.Pallets.Count > 0 Then
                ' Must run before the textboxes are overwritten below, otherwise the edits made
                ' for the previously shown pallet are lost. It is skipped for the first pallet
                ' because there is no current pallet yet.
                Call SavePreviewValues()
            End If
            Dim releaseFileTemp = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, $"ForTestReleasedList.ini")
            ' This is the file OverridePalletReleaseIni writes. It is removed before the new
            ' pallet is loaded.
            If IO.File.Exists(releaseFileTemp) Then IO.File.Delete(releaseFileTemp)
            ' Read before the Add below, so this is the zero-based index of the new pallet while
            ' PalletNumber is one-based. Example: with 2 pallets listed, palletNumber is 2, the
            ' new pallet gets PalletNumber 3, and 2 is the index passed to CalculatedPlaces and
            ' SetMultiPalletDgvSource.
            Dim palletNumber = MultiPallet.Pallets.Count
            'Write the values from the new added clsPallet object in the UI
            Call RemovePalletHandlers()
            Dim valPathOrigin = IO.Path.ChangeExtension(routine, ".val")
            ' The val file and the last settings must be loaded before APPSetting is read below,
            ' since every textbox value and the new pallet's grid come from APPSetting.
            ValDateiLesen(valPathOrigin, False)
            Call LetzteEingabenPalettenlaufEinstellungenLaden(valPathOrigin)
            Me.tbx_StartOffsetX.Text = APPSetting.StartOffsetX
            Me.tbx_StartOffsetY.Text = APPSetting.StartOffsetY
            Me.tbx_StartOffsetZ.Text = APPSetting.StartOffsetZ
            Me.Lbl_SpannplatzRichtung.Text = APPSetting.SpannplatzRichtung
            Me.Lbl_ReihenRichtung.Text = APPSetting.ReihenRichtung
            Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text = APPSetting.SpannplatzRichtungAnzahlDerVersaetze
            Me.tbx_ReihenRichtungAnzahlDerVersaetze.Text = APPSetting.ReihenRichtungAnzahlDerVersaetze
            Me.tbx_SpannplatzRichtungOffset.Text = APPSetting.SpannplatzRichtungOffset
            Me.tbx_ReihenRichtungOffset.Text = APPSetting.ReihenRichtungOffset
            Me.tbx_AktuellerLauf.Text = APPSetting.AktuellerLaufPalette
            ' Part count is columns times rows. Example: 4 places across and 3 rows give 12.
            Me.tbx_AnzahlDerTeile.Text = APPSetting.SpannplatzRichtungAnzahlDerVersaetze * APPSetting.ReihenRichtungAnzahlDerVersaetze
            Call CreateFictureAssignmentDGV(-1, -1)
            Call AddPalletHandlers()
            ' The cfg file may not exist. SetAllMultiPalletVariables checks for it before using
            ' it.
            Dim configFilePath = IO.Path.ChangeExtension(routine, ".cfg")
            'Add pallet object to the .MultiPallet root object
            MultiPallet.Pallets.Add(New ClsPallets() With {
                    .PalletNumber = palletNumber + 1,
                    .PalletName = IO.Path.GetFileNameWithoutExtension(routine),
                    .StartCode = startCode,
                    .StartOffset = New ClsStartOffset() With {
                        .ID = Nothing,
                        .X = APPSetting.StartOffsetX,
                        .Y = APPSetting.StartOffsetY,
                        .Z = APPSetting.StartOffsetZ},
                        .Routine = routine,
                        .Alignment = WKSFuerPalettenVersatz,
                        .Image = Nothing,
                        .Columns = New ClsGrid() With {
                            .Axis = APPSetting.SpannplatzRichtung,
                            .Count = APPSetting.SpannplatzRichtungAnzahlDerVersaetze,
                            .Offset = APPSetting.SpannplatzRichtungOffset
                        },
                        .Rows = New ClsGrid() With {
                            .Axis = APPSetting.ReihenRichtung,
                            .Count = APPSetting.ReihenRichtungAnzahlDerVersaetze,
                            .Offset = APPSetting.ReihenRichtungOffset
                        },
                        .Place = New BindingList(Of ClsPlace),
                        .TempValFile = New ClsFile() With {
                            .Content = GetFileContent(method, valPathOrigin, Nothing)
                        },
                        .CfgFile = configFilePath,
                        .TempData = New List(Of String)
                    })

            'Reload places into current Pallet object
            MultiPallet.Pallets.Last.Place = PalletRun.Mdl_MultiPalletHelper.CalculatedPlaces(Me.dgvFictureAssignment, palletNumber)

            Call SetMultiPalletDgvSource(MultiPallet.Pallets, palletNumber)
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Remove the ValueChanged Handler from the textboxes
    ''' </summary>
    Private Sub RemovePalletHandlers()
        ' Removing a handler that is not attached does nothing, so calling this twice is harmless.
        RemoveHandler tbx_StartOffsetX.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_StartOffsetY.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_StartOffsetZ.TextChanged, AddressOf TbStartOffset_TextChanged
        RemoveHandler tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
        RemoveHandler tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged
        RemoveHandler tbx_SpannplatzRichtungOffset.TextChanged, AddressOf Tbx_SpannplatzRichtungOffset_TextChanged
        RemoveHandler tbx_ReihenRichtungOffset.TextChanged, AddressOf Tbx_ReihenRichtungOffset_TextChanged
        RemoveHandler tbx_AktuellerLauf.TextChanged, AddressOf Tbx_AktuellerLauf_TextChanged
        RemoveHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged
    End Sub

    ''' <summary>
    ''' Restore the ValueChanged Handler on the textboxes
    ''' </summary>
    Private Sub AddPalletHandlers()
        ' Each call attaches one more copy of each handler, so call it only after
        ' RemovePalletHandlers.
        AddHandler tbx_StartOffsetX.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_StartOffsetY.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_StartOffsetZ.TextChanged, AddressOf TbStartOffset_TextChanged
        AddHandler tbx_SpannplatzRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_SpannplatzRichtungAnzahlDerVersaetze_TextChanged
        AddHandler tbx_ReihenRichtungAnzahlDerVersaetze.TextChanged, AddressOf Tbx_ReihenRichtungAnzahlDerVersaetze_TextChanged
        AddHandler tbx_SpannplatzRichtungOffset.TextChanged, AddressOf Tbx_SpannplatzRichtungOffset_TextChanged
        AddHandler tbx_ReihenRichtungOffset.TextChanged, AddressOf Tbx_ReihenRichtungOffset_TextChanged
        AddHandler tbx_AktuellerLauf.TextChanged, AddressOf Tbx_AktuellerLauf_TextChanged
        AddHandler tbx_AnzahlDerTeile.TextChanged, AddressOf Tbx_AnzahlDerTeile_TextChanged
    End Sub

    Private Sub PbSaveMultiPallet_MouseDown(sender As Object, e As MouseEventArgs) Handles PbSaveMultiPallet.MouseDown
        Try
            ' Only the left button saves.
            If e.Button <> MouseButtons.Left Then Exit Sub
            If MultiPallet Is Nothing Then Exit Sub

            If String.IsNullOrWhiteSpace(TbMultiPalletName.Text) Then TbMultiPalletName.Text = "MultiPallet1"

            ' set current values to pallet object
            Call SavePreviewValues()

            With New SaveFileDialog
                .Filter = "MultiPallet file (*.json)|*.json"
                .DefaultExt = ".json"
                .InitialDirectory = APPSetting.MultiplePallet.InitDir
                ' If no file path has been set yet, the dialog opens with an empty file name.
                .FileName = IO.Path.GetFileName(MultiPallet.FilePath)
                .AddExtension = True

                ' Cancelling leaves InitDir and FilePath unchanged and writes nothing.
                If .ShowDialog = DialogResult.OK Then
                Else
                    Exit Sub
                End If
                'save last save directory
                APPSetting.MultiplePallet.InitDir = IO.Path.GetDirectoryName(.FileName)
                MultiPallet.FilePath = .FileName


                ' select the pallet name cell of the current row
                With Me.DgvMultiPallet
                    Dim pallets = MultiPallet.Pallets
                    Dim i As Integer = pallets.IndexOf(MultiPallet.CurPallet)
                    Dim currentPallet As ClsPallets = pallets(i)
                    Dim colIndex = .Columns("PalletName").Index
                    .Item(colIndex, .CurrentCell.RowIndex).Selected = True
                End With

                'when saving, check if StartCode and ScanCode have same Code
                For Each palObj As ClsPallets In MultiPallet.Pallets
                    ' Codes are normalized on every save, so the JSON holds the derived StartCode
                    ' beside the raw ScanCode.
                    Call RecalculateStartAndScanCodes(palObj)
                    'reset the result of the places that are not used
                    For i = 0 To palObj.Place.Count - 1
                        ' Places that are not in use are saved with an undefined result.
                        If palObj.Place(i).Use = False Then
                            palObj.Place(i).Result = ClsPlace.EResult.Undefined
                        End If
                    Next
                Next

                'creating and writing the necessary data in .json file
                Dim mulPalJson As New PalletRun.Root With {.MultiPallet = MultiPallet}
                WriteJsonFile(.FileName, mulPalJson, False)
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the StartCode and ScanCode values to avoid potential stops 
    ''' when the pallets are processed in multi-pallet runs.
    ''' </summary>
    ''' <param name="pallet">The pallet object whose StartCode and ScanCode values will be adjusted</param>
    Private Sub RecalculateStartAndScanCodes(pallet As ClsPallets)
        Try
            If pallet Is Nothing Then Exit Sub

            ' An empty StartCode clears both codes, so a pallet never keeps a ScanCode without a
            ' StartCode. After this step a Nothing ScanCode takes the StartCode value.
            If String.IsNullOrEmpty(pallet.StartCode) Then
                pallet.ScanCode = Nothing
                pallet.StartCode = Nothing
            End If

            If pallet.ScanCode Is Nothing Then
                pallet.ScanCode = pallet.StartCode
            End If

            If Not String.IsNullOrEmpty(pallet.ScanCode) AndAlso
               Not String.IsNullOrEmpty(pallet.StartCode) Then

                ' if both startCode and scanCode are set, keep the original code
                ' as scanCode and derive the startCode from it
                Dim scanCode = pallet.StartCode
                ' When both codes are set, the current StartCode is kept as the raw ScanCode and
                ' StartCode is replaced by its derived form. Any earlier ScanCode value is
                ' overwritten here. On a later save StartCode already holds the derived code, so
                ' the raw ScanCode survives only while StartstringErmitteln returns an already
                ' derived code unchanged (see the early exit).
                Dim startCode = StartstringErmitteln(pallet.StartCode)

                ' Check if the derived startCode equals the original code
                If startCode.Equals(pallet.StartCode) Then
                    Exit Sub 'both codes are the same - nothing to change
                End If

                pallet.StartCode = StartstringErmitteln(pallet.StartCode)
                pallet.ScanCode = scanCode

            ElseIf pallet.ScanCode IsNot Nothing Then
                ' otherwise derive the startCode from the scanCode
                pallet.StartCode = StartstringErmitteln(pallet.ScanCode)
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the val files of all pallets in the temporary folder and shows a dialog
    ''' to get the variables of the pallets that have used places.
    ''' </summary>
    ''' <returns>True if the routine was successful and user selected OK. False in case of error or cancellation of the routine</returns>
    Private Function SetAllMultiPalletVariables() As Boolean
        'keep the window state of the main form
        Dim winState = Me.WindowState
        Dim method As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            'set UI DataGridView
            Dim dgv As DataGridView = DgvMultiPallet

            ' No temp folder means no copies can be made, so the method returns before the form is
            ' minimized.
            MultiPallet.TempPath = PalletRun.Mdl_MultiPalletHelper.PalletTempPath()
            If MultiPallet.TempPath Is Nothing Then
                Return False
            End If

            ' The bounds are captured before minimizing, because a minimized form reports its
            ' minimized position and size instead of the normal bounds.
            Dim frmRect As New clsRectangle With {
             .Left = Me.Left,
             .Top = Me.Top,
             .Width = Me.Width,
             .Height = Me.Height
             }

            'minimize the main form
            Me.WindowState = FormWindowState.Minimized

            'set val file path with correct temp path
            For Each clsPallet As ClsPallets In MultiPallet.Pallets

                Dim fileExtension As String = IO.Path.GetExtension(clsPallet.Routine)
                Dim fileNameNoExt = IO.Path.GetFileNameWithoutExtension(clsPallet.Routine)
                ' The pallet number in the file name keeps two pallets with the same routine apart
                ' in the temp folder. Example: Part.PRG on pallet 2 becomes Part(2).PRG, with
                ' Part(2).val beside it.
                Dim newPrgFilePath = IO.Path.Combine(MultiPallet.TempPath, $"{fileNameNoExt}({clsPallet.PalletNumber}){fileExtension}")
                Dim newValFilePath = IO.Path.Combine(MultiPallet.TempPath, $"{fileNameNoExt}({clsPallet.PalletNumber}).val")

                If clsPallet.TempValFile Is Nothing Then clsPallet.TempValFile = New ClsFile() With {.Content = {}}

                ' The temp name must be set before CreateValCopy runs. The Nothing check above
                ' keeps this from failing for pallets loaded without a TempValFile.
                clsPallet.TempValFile.Name = newValFilePath
                ' Only the failing pallet is passed for removal. Copies made for earlier pallets
                ' in this loop are not removed here.
                If Not PalletRun.Mdl_MultiPalletHelper.CreateValCopy(clsPallet) Then
                    'remove partially copied val files
                    PalletRun.Mdl_MultiPalletHelper.RemovePalletTempData(clsPallet, True)
                    Return False
                End If
                If clsPallet.TempValFile.Content Is Nothing Then clsPallet.TempValFile.Content = GetFileContent(method, clsPallet.TempValFile.Name, Nothing)
                ' Always rebuilt from the routine path, so a CfgFile value stored in a loaded file
                ' is replaced.
                clsPallet.CfgFile = IO.Path.ChangeExtension(clsPallet.Routine, ".cfg")
            Next

            'collect the pallets with used places and an existing cfg file
            If APPSetting.UebergebenImPalettenlauf Then
                Dim starterList As New BindingList(Of ClsPallets)
                For Each clsPallet As ClsPallets In MultiPallet.Pallets
                    For Each place As ClsPlace In clsPallet.Place
                        ' A pallet joins the list once, at its first used place, and only if its
                        ' cfg file exists. Exit For prevents duplicate entries for pallets with
                        ' several used places.
                        If place.Use AndAlso IO.File.Exists(clsPallet.CfgFile) Then
                            starterList.Add(clsPallet)
                            Exit For
                        End If
                    Next
                Next
                'show FrmVariablesMultiPallet form
                If starterList.Count > 0 Then
                    Using formVariablesMultiPal As New FrmVariablesMultiPallet(MultiPallet, starterList, frmRect)
                        formVariablesMultiPal.ShowDialog()
                        Return formVariablesMultiPal.DialogResult = DialogResult.OK
                    End Using
                End If
            End If
            ' No variable dialog is needed here. The run can go ahead only if at least one pallet
            ' exists.
            Return MultiPallet.Pallets.Count > 0
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        Finally
            ' Runs on every exit, including the early Return False paths and errors, so the main
            ' form is never left minimized.
            Me.WindowState = winState
        End Try

        Return False
    End Function

    Private Sub OverridePalletReleaseIni(pallet As PalletRun.Multi.ClsPallets)
        Try
            ' The StreamWriter truncates the file, so each call replaces the release list of the
            ' previous pallet completely.
            Using fileStream As New IO.StreamWriter(IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, $"ForTestReleasedList.ini"))
                fileStream.WriteLine("[Settings]")
                fileStream.WriteLine($"ColumnCount={pallet.Columns.Count}")
                fileStream.WriteLine($"RowCount={pallet.Rows.Count}")
                fileStream.WriteLine("[ReleaseStatus]")
                For i = 0 To pallet.Place.Count - 1
                    ' Keys are one-based: place index 0 is written as "1=True" or "1=False".
                    fileStream.WriteLine($"{i + 1}={pallet.Place(i).Use}")
                Next
                fileStream.WriteLine("[Position]")
                For i = 0 To pallet.Place.Count - 1
                    ' Each place gets a Row_n and a Col_n key. Example: two places give Row_1,
                    ' Col_1, Row_2 and Col_2.
                    fileStream.WriteLine($"Row_{i + 1}={pallet.Place(i).Row}")
                    fileStream.WriteLine($"Col_{i + 1}={pallet.Place(i).Col}")
                Next
            End Using

            ' Runs after the Using block, so the file is already closed while the thread waits.
            Call System.Threading.Thread.Sleep(100)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Create ContextMenuStrip on the picture box to add/clear image for a pallet.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub PbImage_MouseDown(sender As Object, e As MouseEventArgs) Handles PbImage.MouseDown
        Try
            If MultiPallet Is Nothing Then Exit Sub

            Dim s As PictureBox = CType(sender, PictureBox)

            ' Build the ContextMenuStrip
            Dim pbContext As New ContextMenuStrip With {
                .Padding = New Padding,
                .Margin = New Padding,
                .ShowCheckMargin = False,
                .AutoSize = True
            }
            'create items 
            If PbImage.Image IsNot Nothing Then
                ' Clear is offered only while a picture is shown.
                pbContext.Items.AddRange({
                    New ToolStripMenuItem(Lng.Context(Enums.MenuElements.ImageAdd)),
                    New ToolStripMenuItem(Lng.Context(Enums.MenuElements.ImageClear))
                })
            Else
                pbContext.Items.Add(New ToolStripMenuItem(Lng.Context(Enums.MenuElements.ImageAdd)))
            End If

            ' The loop casts every item to ToolStripMenuItem, so only menu items may be added
            ' above.
            For Each menuItem As ToolStripMenuItem In pbContext.Items
                menuItem.ForeColor = Color.White
                menuItem.BackColor = Color.FromArgb(19, 46, 53)
                menuItem.Font = New Font("Open Sans", 9.75, FontStyle.Regular)
                ' The menu and its items are built anew on each mouse down, so these handlers are
                ' never attached twice.
                AddHandler menuItem.Click, AddressOf ImgPalletMenuChoice
                AddHandler menuItem.MouseEnter, AddressOf Menu_MouseEnter
                AddHandler menuItem.MouseLeave, AddressOf Menu_MouseLeave
            Next

            ' Release the menu after it has closed and the item click has been handled
            AddHandler pbContext.Closed, Sub(o, ev) Me.BeginInvoke(New MethodInvoker(Sub() pbContext.Dispose()))

            ' Show the ContextMenuStrip 
            Dim location As Point = s.ClientRectangle.Location
            ' ClientRectangle starts at 0,0, so the menu opens 10 px right and 25 px below the
            ' picture box corner.
            pbContext.Location = New Point(location.X + 10, location.Y + 25)
            pbContext.Show(s, pbContext.Location)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Context menu lhs or rhs on image item select: check choice and get from user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub ImgPalletMenuChoice(sender As Object, e As EventArgs)
        Try
            Dim img As Image = Nothing
            Dim mnu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

            ' The choice is recognized by its display text, so the two Lng.Context texts must
            ' differ.
            If mnu.Text.Equals(Lng.Context(Enums.MenuElements.ImageAdd)) Then
                'load image for pallet
                Dim drgResult = LoadImageByOFD()
                If drgResult.Result = DialogResult.OK Then
                    ' The pallet stores the file path of the image, not the picture. This path is
                    ' what the saved JSON contains.
                    MultiPallet.CurPallet.Image = drgResult.File
                    PbImage.Image = GetImageFromFile(MultiPallet.CurPallet.Image)
                End If
            ElseIf mnu.Text.Equals(Lng.Context(Enums.MenuElements.ImageClear)) Then
                'clear the image of the pallet
                MultiPallet.CurPallet.Image = Nothing
                PbImage.Image = Nothing
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the dtg row
    ''' </summary>
    ''' <param name="dgv">Datagridview to select the row</param>
    ''' <param name="colName">Unique cell name that occurs in the row (in this case primary starting code)</param>
    ''' <returns>DataGridViewRow</returns>
    ''' <remarks></remarks>
    Private Function DgvRow(dgv As DataGridView, colName As String) As DataGridViewRow
        Try
            ' Compares the first column's cell value with colName. Returns the first matching row,
            ' or Nothing when no row matches or an error occurs.
            Return dgv.Rows.
                    Cast(Of DataGridViewRow).
                    Where(Function(row) row.Cells(0).Value = colName).
                    FirstOrDefault
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Open context menu in multi pallet mode on a cell to select
    ''' information for the user depending on the chosen mode.
    ''' Options:
    ''' 1. Change pallet in multi pallet
    ''' </summary>
    Private Sub DgvMultiPallet_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DgvMultiPallet.CellMouseDown
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Try
            If e.RowIndex <= -1 OrElse dgv.RowCount <= 0 Then Exit Sub

            ' If pallet is already the current selected than no change
            If e.RowIndex = (MultiPallet.CurPallet.PalletNumber - 1) Then Exit Sub

            'Save current pallet values
            Call SavePreviewValues()
            ' The row index doubles as the index into Pallets. This holds only while the grid rows
            ' follow the list order and PalletNumber equals index + 1. SavePreviewValues must come
            ' first so the edits go to the old pallet before CurPallet changes.
            Call ChangePallet(dgv, e.RowIndex)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Enable tooltips only if the routine and startcode column contains data
    ''' </summary>
    Private Sub DgvMultiPallet_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DgvMultiPallet.CellMouseEnter
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Try
            If e.RowIndex <= -1 OrElse dgv.RowCount <= 0 Then Exit Sub
            If MultiPallet.Pallets Is Nothing OrElse MultiPallet.Pallets.Count <= 0 Then Exit Sub
            ' Check if data is available
            Dim pallet = MultiPallet.Pallets.Item(0)
            If pallet Is Nothing Then Exit Sub

            Dim routineColIndex = dgv.Columns("PalletName").Index
            Dim scanCodeColIndex = dgv.Columns("StartCode").Index
            ' Tooltips are turned on only over the pallet name and start code columns. If either
            ' column name is missing, Index throws and the error is logged.
            dgv.ShowCellToolTips = If(e.ColumnIndex = routineColIndex Or e.ColumnIndex = scanCodeColIndex, True, False)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Provides tooltip values
    ''' </summary>
    Private Sub DgvMultiPallet_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs) Handles DgvMultiPallet.CellToolTipTextNeeded
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Try
            If e.RowIndex <= -1 OrElse dgv.RowCount <= 0 Then Exit Sub
            If MultiPallet.Pallets Is Nothing OrElse MultiPallet.Pallets.Count <= 0 Then Exit Sub
            ' Check if data is available
            Dim pallet = MultiPallet.Pallets.Item(0)
            If pallet Is Nothing Then Exit Sub

            Dim routineColIndex = dgv.Columns("PalletName").Index
            Dim scanCodeColIndex = dgv.Columns("StartCode").Index

            ' The row index is used as the Pallets index, which needs the grid rows to stay in
            ' list order.
            Dim palletNumber = e.RowIndex

            If e.ColumnIndex = routineColIndex Then
                e.ToolTipText = MultiPallet.Pallets.Item(palletNumber).Routine

            ElseIf e.ColumnIndex = scanCodeColIndex Then
                ' The StartCode column shows the ScanCode as its tooltip, which after
                ' RecalculateStartAndScanCodes is the raw code rather than the derived one.
                e.ToolTipText = MultiPallet.Pallets.Item(palletNumber).ScanCode

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try
    End Sub

    ''' <summary>
    ''' Defines Place informations to the assigned Pallet and set the default values
    ''' </summary>
    ''' <param name="dgv"></param>
    ''' <param name="index"></param>
    Private Sub ChangePallet(dgv As DataGridView, index As Integer)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(Sub() dgv.Enabled = False)
            End If
            ' An index outside the list throws and is logged by the Catch. The Nothing check only
            ' covers empty entries.
            MultiPallet.CurPallet = MultiPallet.Pallets.Item(index)
            If MultiPallet.CurPallet Is Nothing Then Exit Sub
            'Save values in clsPallets object in case of pallet change
            Dim colIndex = dgv.Columns("StartOffset").Index
            Dim nameIndex = dgv.Columns("PalletName").Index
            Dim tempCell = dgv(nameIndex, index)
            Call SetPalletValues(index)
            'Reset selection if the click is not on the StartOffset column
            If dgv.CurrentCell.ColumnIndex <> colIndex Then
                dgv.SuspendLayout()
                dgv.ClearSelection()
                tempCell.Selected = True
                dgv.ResumeLayout()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Save the variables of the form to the current pallet object
    ''' </summary>
    Private Sub SavePreviewValues()
        Try
            'Saving the variables of the form to the pallet object
            Dim pallet As PalletRun.Multi.ClsPallets = MultiPallet.CurPallet
            ' Nothing is saved while no pallet is selected, for example before the first pallet is
            ' added.
            If pallet Is Nothing Then Exit Sub
            'START OFFSET
            pallet.StartOffset.X = If(Double.TryParse(Me.tbx_StartOffsetX.Text, 0), Double.Parse(Me.tbx_StartOffsetX.Text), 0)
            pallet.StartOffset.Y = If(Double.TryParse(Me.tbx_StartOffsetY.Text, 0), Double.Parse(Me.tbx_StartOffsetY.Text), 0)
            pallet.StartOffset.Z = If(Double.TryParse(Me.tbx_StartOffsetZ.Text, 0), Double.Parse(Me.tbx_StartOffsetZ.Text), 0)
            'ROWS AnD COLUMNS
            pallet.Columns.Axis = Lbl_SpannplatzRichtung.Text
            pallet.Rows.Axis = Lbl_ReihenRichtung.Text
            ' A count that is not a whole number, such as "2.5", becomes 0.
            pallet.Columns.Count = If(Integer.TryParse(Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text, 0), Integer.Parse(Me.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text), 0)
            pallet.Rows.Count = If(Integer.TryParse(Me.tbx_ReihenRichtungAnzahlDerVersaetze.Text, 0), Integer.Parse(Me.tbx_ReihenRichtungAnzahlDerVersaetze.Text), 0)

            pallet.Columns.Offset = If(Double.TryParse(Me.tbx_SpannplatzRichtungOffset.Text, 0), Double.Parse(Me.tbx_SpannplatzRichtungOffset.Text), 0)
            pallet.Rows.Offset = If(Double.TryParse(Me.tbx_ReihenRichtungOffset.Text, 0), Double.Parse(Me.tbx_ReihenRichtungOffset.Text), 0)

            ' Replaces the place list with a new one built from the grid, using the zero-based
            ' index PalletNumber - 1.
            pallet.Place = PalletRun.Mdl_MultiPalletHelper.CalculatedPlaces(Me.dgvFictureAssignment, MultiPallet.CurPallet.PalletNumber - 1)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
