Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports PCDMIS_OI.Utils

Namespace PalletRun
''' <summary>
''' Shared helpers for pallet runs that work on the module-level MultiPallet state: they prepare and
''' remove each pallet's indexed temporary copies, number its places, and load and save the defined
''' start offsets.
''' </summary>
Module Mdl_MultiPalletHelper


    ''' <summary>
    ''' Builds an empty Multi whose nested objects and lists all exist, so callers can reach
    ''' CurPallet members without null checks; the three flags come from APPSetting.MultiplePallet.
    ''' </summary>
    Public Function ResetMultipallet() As Multi
        Dim multi As New Multi With {
            .Pallets = New BindingList(Of Multi.ClsPallets),
            .CurPallet = New Multi.ClsPallets With {
                .StartOffset = New Multi.ClsStartOffset,
                .Columns = New Multi.ClsGrid,
                .Rows = New Multi.ClsGrid,
                .Place = New BindingList(Of Multi.ClsPlace),
                .TempValFile = New Multi.ClsFile With {
                    .Content = New String() {}
                },
                .TempData = New List(Of String)
            },
            .DefinedOffset = New BindingList(Of Cls_StartOffset),
            .Use = APPSetting.MultiplePallet.UseAtStart,
            .UseDefinedOffset = APPSetting.MultiplePallet.UseDefinedStartOffset,
            .PresetDefinedOffset = APPSetting.MultiplePallet.PresetDefinedStartOffset
        }
        Return multi
    End Function


    Public Function PalletTempPath() As String
        Try
            ' With a local program copy the program default path is used directly; otherwise a
            ' "TempPallet" folder is placed in the directory part of FolderAlleUserEinstellungen.
            Dim sTempPath As String = If(APPSetting.MessungMitLokalerProgrammKopie, APPSetting.ProgrammDefaultPath, Path.Combine(Path.GetDirectoryName(APPSetting.FolderAlleUserEinstellungen), "TempPallet"))
            If (Not Directory.Exists(sTempPath)) Then
                Directory.CreateDirectory(sTempPath)
            End If
            ' Checked again after creation, so the caller only ever receives a folder that exists;
            ' any failure is logged and Nothing is returned.
            If Directory.Exists(sTempPath) Then
                Return sTempPath
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The val file is found by swapping the routine's extension, for example "part.PRG" becomes
    ''' "part.val". It returns False only when writing stored content fails or an exception occurs.
    ''' </summary>
    Public Function CreateValCopy(pallet As Multi.ClsPallets) As Boolean
        Try
            Dim sValSource As String = System.IO.Path.ChangeExtension(pallet.Routine, ".val")
            'erstellt die Kopie mit Inhalt, falls schon eine Messung mit dem Pallet durchgeführt wurde
            If pallet.TempValFile.Content IsNot Nothing AndAlso pallet.TempValFile.Content.Length > 0 Then
                ' Rewrites the lines kept from an earlier measurement into the file name already
                ' stored for this pallet, instead of copying the source again.
                If Not CreateCopyWithIndex(pallet.TempValFile.Name, pallet.TempValFile.Content) Then
                    Return False
                End If
            Else
                'ansonsten wird die Kopie erstellt und der Name ermittelt
                'Name der Val-Kopie mit Paleteindex <ValdateiName>(<PaletteIndex>).val
                Dim sNewValName = FileCopyWithIndex(sValSource, MultiPallet.TempPath, pallet.PalletNumber, True)
                ' If the copy fails, the old name stays; when that name is empty,
                ' AddPalletTempData below records nothing.
                If sNewValName IsNot Nothing Then
                    pallet.TempValFile.Name = sNewValName
                End If
            End If
            AddPalletTempData(pallet, pallet.TempValFile.Name) ' Speichere Infos für das Löschen am Ende
            Return True
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds "&lt;name&gt;(&lt;cnt&gt;)&lt;ext&gt;" inside copyPath, for example source
    ''' "D:\r\part.val", copyPath "T" and cnt 3 give "T\part(3).val".
    ''' </summary>
    Public Function FileCopyWithIndex(source As String, copyPath As String, cnt As Integer, Optional copy As Boolean = False) As String
        Dim fileName As String
        Dim fileExtension As String
        Dim newName As String
        Try
            ' A missing source or an empty target folder falls through to Nothing, as does any
            ' exception.
            If File.Exists(source) AndAlso Not String.IsNullOrEmpty(copyPath) Then
                fileExtension = Path.GetExtension(source)
                fileName = Path.GetFileNameWithoutExtension(source)
                newName = Path.Combine(copyPath, $"{fileName}({cnt}){fileExtension}")
                If copy Then
                    ' Overwrites an existing copy, so repeated runs for the same pallet number
                    ' reuse one file.
                    IO.File.Copy(source, newName, True)
                    If File.Exists(newName) Then
                        Return newName
                    End If
                Else
                    ' With copy False only the indexed name is computed and no file is touched.
                    Return newName
                End If
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    '''  Temporäre Pallet spezifische Datein (WerteDatei+ "PRG-Datei")erstellen
    ''' </summary>
    ''' <param name="sFile"></param>
    ''' <param name="content"></param>
    ''' <returns></returns>
    Private Function CreateCopyWithIndex(sFile As String, content() As String) As Boolean
        ' Frame 0 is the current method, so the name handed to WriteFileContent is this function's
        ' own name.
        Dim callerName As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' Null or empty content writes nothing and yields False.
            If content?.Length > 0 Then
                ' Encoding.Default is the system's ANSI code page, not UTF-8.
                WriteFileContent(callerName, sFile, content.ToList, Encoding.Default)
                Return True
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The panel is sized to show the label row, the column header and at most four grid rows. For
    ''' example, label height 20, header 23, row template 22 and six rows give 4*24 + 21 + 26 - 1 =
    ''' 142.
    ''' </summary>
    Public Sub TlpMultiPalletHeight(tlp As TableLayoutPanel, dgv As DataGridView)
        Try
            Dim tlpLableHeight As Integer = CInt(tlp.RowStyles(0).Height + 1)
            Dim dgvColumnHeaderHeight As Integer = dgv.ColumnHeadersHeight + 3
            Dim iRowCount As Integer = dgv.RowCount
            ' With no rows the row count is 0, so the height is just label plus header, for
            ' example 21 + 26 = 47.
            Dim iRowHeight As Integer = If(iRowCount > 0, dgv.RowTemplate.Height + 2, 2)

            If iRowCount > 4 Then iRowCount = 4
            ' Only with two or more rows is one pixel taken off the total.
            If iRowCount > 1 Then
                tlp.Height = iRowCount * iRowHeight + tlpLableHeight + dgvColumnHeaderHeight - 1
            Else
                tlp.Height = iRowCount * iRowHeight + tlpLableHeight + dgvColumnHeaderHeight
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Only direct child PictureBoxes of the panel are affected; all except pbLoad are enabled
    ''' exactly when at least one pallet exists.
    ''' </summary>
    Public Sub PbEnabledState(tlp As TableLayoutPanel, pbLoad As PictureBox)
        Try
            Dim pb = tlp.Controls.Cast(Of Object)().Where(Function(t) TypeOf t Is PictureBox).Select(Function(t) t)
            For Each item As PictureBox In pb
                If item IsNot pbLoad Then ' Pallet laden immer aktiv lassen nach dem Laden
                    item.Enabled = MultiPallet.Pallets.Count > 0
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Numbers the grid's cells as pallet places in a snake order and stores row, column and
    ''' usability on the pallet at index. It returns an empty list when there are no pallets or
    ''' anything throws.
    ''' </summary>
    Public Function CalculatedPlaces(dgv As DataGridView, index As Integer) As BindingList(Of Multi.ClsPlace)
        Try
            If MultiPallet.Pallets?.Count = index Then
                Return New BindingList(Of Multi.ClsPlace)
            End If
            'Rechnet die Anzahl der Paletten-Platzte und Belegungsstatus aus
            If MultiPallet.Pallets?.Count > 0 Then
                Dim curPallet As Multi.ClsPallets = MultiPallet.Pallets(index)
                ' Row parity decides which rows run right to left, so that the bottom row always
                ' runs left to right whatever the row count.
                Dim iOfss As Integer = dgv.Rows.Count Mod 2
                Dim iColumns As Integer = dgv.Columns.Count
                Dim iRows As Integer = dgv.Rows.Count
                Dim iPlaceCount As Integer = iColumns * iRows
                'Platz ermitteln
                If curPallet.Place.Count <> iPlaceCount Then
                    curPallet.Place = New BindingList(Of Multi.ClsPlace)
                    For p As Integer = 0 To iPlaceCount - 1
                        curPallet.Place.Add(New Multi.ClsPlace)
                    Next
                End If

                'Sortiert das Spaltenfeld auf die richtige Startseite, in der Datagrid größe vom entsprechend installiertem ZW2 Typ
                Dim iTempMinus As Integer = iRows - 1
                Dim iTempPlace As Integer = 0
                For i As Integer = iRows - 1 To 0 Step -1
                    ' Example with 3 rows and 2 columns: row 2 gives places 1 and 2 at columns 0
                    ' and 1, row 1 gives places 3 and 4 at columns 1 and 0, and row 0 gives places
                    ' 5 and 6 at columns 0 and 1.
                    If i = iTempMinus Or (Not (i Mod 2 = (iOfss Mod 2))) Then
                        For c As Integer = 0 To iColumns - 1
                            ' Every cell of the grid is expected to be an image cell; any other
                            ' cell type throws and ends in the empty result.
                            Dim objCell As DataGridViewImageCell = CType(dgv(c, i), DataGridViewImageCell)
                            Dim p = mdlPalettenLauf.PalletPlaceBlocked(curPallet.Place(iTempPlace), objCell)
                            curPallet.Place(iTempPlace).PlaceNumber = iTempPlace + 1
                            curPallet.Place(iTempPlace).Col = c
                            curPallet.Place(iTempPlace).Row = i
                            ' A place is usable exactly when PalletPlaceBlocked reports it as not
                            ' blocked for its cell.
                            curPallet.Place(iTempPlace).Use = Not p
                            iTempPlace = iTempPlace + 1
                        Next
                    Else
                        For c As Integer = iColumns - 1 To 0 Step -1
                            Dim objCell As DataGridViewImageCell = CType(dgv(c, i), DataGridViewImageCell)
                            Dim p = mdlPalettenLauf.PalletPlaceBlocked(curPallet.Place(iTempPlace), objCell)
                            curPallet.Place(iTempPlace).PlaceNumber = iTempPlace + 1
                            curPallet.Place(iTempPlace).Col = c
                            curPallet.Place(iTempPlace).Row = i
                            curPallet.Place(iTempPlace).Use = Not p
                            iTempPlace = iTempPlace + 1
                        Next
                    End If
                Next
                Return curPallet.Place
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return New BindingList(Of Multi.ClsPlace)
    End Function

    ''' <summary>
    ''' A missing file, a root without Defined, or any exception all give an empty list, so callers
    ''' always receive a list.
    ''' </summary>
    Public Function DefinedOffsetsFromFile() As BindingList(Of Cls_StartOffset)
        Try
            Dim sFileName As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "DefinedStartOffsets.json")
            If File.Exists(sFileName) Then
                Dim jsonRoot = Mdl_JsonHandling.ReadJsonFile(Of OffsetRoot)(sFileName)
                If jsonRoot.Defined IsNot Nothing Then
                    Return jsonRoot.Defined.StartOffsets
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return New BindingList(Of Cls_StartOffset)
    End Function

    ''' <summary>
    ''' Saves MultiPallet.DefinedOffset under the same file name and root structure that
    ''' DefinedOffsetsFromFile reads.
    ''' </summary>
    Public Sub DefinedOffsetsToFile()
        Try
            If MultiPallet IsNot Nothing Then
                Dim sFileName As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, "DefinedStartOffsets.json")
                'Construct Json Data
                Dim rootData As New OffsetRoot With {.Defined = New Cls_Defined With {.StartOffsets = MultiPallet.DefinedOffset}}
                ' Write JSON file
                Mdl_JsonHandling.WriteJsonFile(sFileName, rootData, False)
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the routine and its companion files into the temp folder with the pallet number in
    ''' their names and records each copy for removal. On success the indexed program path is made
    ''' the active program.
    ''' </summary>
    Public Function CopyMultiPalletFiles(pallet As Multi.ClsPallets) As Boolean
        Try
            If pallet.Routine IsNot Nothing AndAlso File.Exists(pallet.Routine) Then
                Dim sRoutineBase As String = IO.Path.Combine(IO.Path.GetDirectoryName(pallet.Routine), IO.Path.GetFileNameWithoutExtension(pallet.Routine))
                Dim sDestinationDir As String = MultiPallet.TempPath
                If sDestinationDir IsNot Nothing Then
                    ' Only the companion files that exist are copied; absent ones are skipped
                    ' without failing the run.
                    Dim lstCopyFiles As String() = {pallet.Routine, $"{sRoutineBase}.CAD", $"{sRoutineBase}.P2X", $"{sRoutineBase}.cfg", $"{sRoutineBase}.ce_cfg", $"{sRoutineBase}.QdasData.xml", $"{sRoutineBase}.MiniRoutines.xml"}
                    Dim sFileIndex As String = $"({pallet.PalletNumber})"
                    Dim sPpIndexed As String = $"{Path.GetFileNameWithoutExtension(pallet.Routine)}{sFileIndex}"
                    For Each sFileSource As String In lstCopyFiles
                        If File.Exists(sFileSource) Then
                            Dim sFileName As String = Path.GetFileNameWithoutExtension(sFileSource)
                            Dim sFileExtension As String = Path.GetExtension(sFileSource)
                            Dim sFileDestination As String = Nothing
                            ' GetFileNameWithoutExtension keeps ".QdasData" and ".MiniRoutines" in
                            ' the name, so these two are named by hand. For pallet 2,
                            ' "part.QdasData.xml" becomes "part(2).QdasData.xml", while "part.CAD"
                            ' becomes "part(2).CAD".
                            If sFileSource.EndsWith(".MiniRoutines.xml") Then
                                sFileDestination = Path.Combine(sDestinationDir, $"{sPpIndexed}.MiniRoutines.xml")
                            ElseIf sFileSource.EndsWith(".QdasData.xml") Then
                                sFileDestination = Path.Combine(sDestinationDir, $"{sPpIndexed}.QdasData.xml")
                            Else
                                sFileDestination = Path.Combine(sDestinationDir, $"{sFileName}{sFileIndex}{sFileExtension}")
                            End If
                            File.Copy(sFileSource, sFileDestination, True)
                            Threading.Thread.Sleep(10)
                            If sFileDestination.EndsWith(".QdasData.xml") Then
                                Threading.Thread.Sleep(10)
                                ' After the copy, the K1802 entry under PartData in the copied
                                ' Q-DAS file is set to the copied routine.
                                XmlChangeValue(sFileDestination, "PartData", "K1802", Path.Combine(sDestinationDir, $"{sPpIndexed}{Path.GetExtension(pallet.Routine)}"))
                            End If
                            ' A copy that is still missing stops the whole run with False; files
                            ' copied before it remain listed in TempData.
                            If Not File.Exists(sFileDestination) Then
                                Return False
                            End If
                            If Not pallet.TempData.Contains(sFileDestination) Then
                                pallet.TempData.Add(sFileDestination)
                            End If
                        End If
                    Next
                    ' Extra files are added only when they were chosen for this same routine.
                    If ExtraFiles?.ForRoutine?.Equals(pallet.Routine) Then
                        For Each item In ExtraFiles.Items
                            If IsDirectory(item.Path) Then
                                If Directory.Exists(item.Path) Then
                                    ' Extra items keep their plain names without the pallet index,
                                    ' so every pallet copies them to the same destination.
                                    Dim sDestnation As String = Path.Combine(sDestinationDir, Path.GetFileName(item.Path))
                                    My.Computer.FileSystem.CopyDirectory(item.Path, sDestnation, True)
                                    AddPalletTempData(pallet, sDestnation)
                                End If
                            ElseIf File.Exists(item.Path) Then
                                Dim sFileDestination As String = Path.Combine(sDestinationDir, Path.GetFileName(item.Path))
                                File.Copy(item.Path, sFileDestination, True)
                                AddPalletTempData(pallet, sFileDestination)
                            End If
                        Next
                    End If
                    ' PPcopie and ProgrammVerzeichnis both point to the indexed program, for
                    ' example "T\part(2).PRG".
                    PPcopie = Path.Combine(sDestinationDir, $"{sPpIndexed}.PRG")
                    ProgrammVerzeichnis = PPcopie
                    Return True
                End If
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Blank entries and duplicates are ignored, so each path is listed once and the later delete
    ''' pass runs once per path.
    ''' </summary>
    Private Sub AddPalletTempData(pallet As Multi.ClsPallets, sData As String)
        If Not String.IsNullOrWhiteSpace(sData) Then
            If pallet.TempData Is Nothing Then
                pallet.TempData = New List(Of String)
            End If
            If Not pallet.TempData.Contains(sData) Then
                pallet.TempData.Add(sData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With clearAll the pallet argument is ignored and the copies of every pallet in
    ''' MultiPallet.Pallets are removed.
    ''' </summary>
    Public Sub RemovePalletTempData(pallet As Multi.ClsPallets, clearAll As Boolean)
        Try
            If clearAll Then
                For Each item In MultiPallet.Pallets
                    RemovePalletTemp(item)
                Next
            Else
                RemovePalletTemp(pallet)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes every recorded path, directories recursively. The list is only reset when no
    ''' exception occurred, so a failed pass keeps its entries for a later call.
    ''' </summary>
    Private Sub RemovePalletTemp(pallet As Multi.ClsPallets)
        Try
            Dim sPrg As String
            If pallet.TempData IsNot Nothing Then
                sPrg = Nothing
                For Each sPath As String In pallet.TempData
                    If IsDirectory(sPath) AndAlso Directory.Exists(sPath) Then
                        Directory.Delete(sPath, True)
                    Else
                        ' The comparison is case-sensitive, so only a path ending exactly in
                        ' ".PRG" is remembered; with several such paths the last one wins.
                        If Path.GetExtension(sPath).Equals(".PRG") Then
                            sPrg = sPath
                        End If
                        If File.Exists(sPath) Then
                            File.Delete(sPath)
                        End If
                    End If
                Next
                If sPrg IsNot Nothing Then
                    ' Sidecar files next to the program copy, with extensions ".PRG^" and ".PRG~",
                    ' are set to normal attributes first so that read-only flags do not block the
                    ' delete.
                    For Each item As String In {Path.ChangeExtension(sPrg, ".PRG^"), Path.ChangeExtension(sPrg, ".PRG~")}
                        If File.Exists(item) Then
                            File.SetAttributes(item, FileAttributes.Normal)
                            File.Delete(item)
                        End If
                    Next
                End If
            End If
            ' Derived from the val copy's name, for example "T\part(2).val" gives
            ' "T\part(2).MiniRoutines.xml", which matches the name CopyMultiPalletFiles gives that
            ' file.
            Dim MiniRoutinesPath As String = Path.ChangeExtension(pallet.TempValFile.Name, ".MiniRoutines.xml")
            If File.Exists(MiniRoutinesPath) Then
                File.Delete(MiniRoutinesPath)
            End If
            pallet.TempData = New List(Of String)
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message)
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the found pair, or a null Nullable when the dictionary is empty or lacks the key; an
    ''' exception, such as a null dictionary, is logged and also gives null.
    ''' </summary>
    Public Function TryGetKeyValue(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue), ByVal key As TKey) As KeyValuePair(Of TKey, TValue)?
        Dim value As TValue

        Try
            ' The Count check skips the lookup for an empty dictionary.
            If dict.Count > 0 AndAlso dict.TryGetValue(key, value) Then ' Try to get the value from the dictionary
                Return New KeyValuePair(Of TKey, TValue)(key, value) ' Value was found, return the key-value pair
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace)
        End Try
        Return Nothing ' Key not found, return Nothing
    End Function

End Module
End Namespace
