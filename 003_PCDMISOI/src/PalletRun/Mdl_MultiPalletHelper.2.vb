' Prepares, copies and cleans up the files and layout data of a multi-pallet run. ResetMultipallet
' builds the shared MultiPallet state, and PalletTempPath resolves the folder whose path the copy
' functions read from MultiPallet.TempPath. CreateValCopy and CopyMultiPalletFiles copy a pallet's
' routine and companion files there with "(n)" added to the name, where n is the pallet number.
' Each copy is recorded in the pallet's TempData list, which RemovePalletTemp later walks to
' delete or move the files back. CalculatedPlaces numbers the pallet's places over the grid shown
' in a DataGridView. Most methods log exceptions through WriteError and return Nothing, False or
' an empty list instead of throwing.
Imports System.ComponentModel
Imports System.IO
Imports PCDMIS_OI.MultiPlace
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.Utils

Namespace PalletRun
Public Module Mdl_MultiPalletHelper


#Region "MultiPallet"

    ''' <summary>
    ''' Every collection and nested object is created non-null, so callers can add pallets, places
    ''' and temp entries without null checks. The empty Content array makes CreateValCopy copy the
    ''' .val file from disk rather than write content from memory.
    ''' </summary>
    Public Function ResetMultipallet() As Multi
        ResetMultipallet = New Multi With {
            .Pallets = New BindingList(Of Multi.ClsPallets),
            .CurPallet = New Multi.ClsPallets With {
                .StartOffset = New Multi.ClsStartOffset,
                .Columns = New Multi.ClsGrid,
                .Rows = New Multi.ClsGrid,
                .Place = New BindingList(Of Multi.ClsPlace),
                .TempValFile = New Multi.ClsFile With {.Content = New String() {}},
                .TempData = New List(Of String)
            },
            .DefinedOffset = New BindingList(Of Cls_StartOffset),
            .Use = APPSetting.MultiplePallet.UseAtStart,
            .UseDefinedOffset = APPSetting.MultiplePallet.UseDefinedStartOffset,
            .PresetDefinedOffset = APPSetting.MultiplePallet.PresetDefinedStartOffset
        }
    End Function

    ''' <summary>
    ''' With the local-copy setting on, the program default path is used directly. Otherwise a
    ''' "TempPallet" folder is placed beside the all-users settings folder, using the directory part
    ''' of that setting.
    ''' </summary>
    Function PalletTempPath() As String
        Try
            Dim sPath As String
            If APPSetting.MessungMitLokalerProgrammKopie Then
                sPath = APPSetting.ProgrammDefaultPath
            Else
                sPath = IO.Path.Combine(IO.Path.GetDirectoryName(APPSetting.FolderAlleUserEinstellungen), "TempPallet")
            End If
            ' The path is returned only if the folder exists after the create attempt. When
            ' creation fails, the error is logged and Nothing is returned, which
            ' CopyMultiPalletFiles treats as "no copy possible".
            If Directory.Exists(sPath) = False Then Directory.CreateDirectory(sPath)
            If Directory.Exists(sPath) Then Return sPath
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' .val content already held in memory is written to TempValFile.Name. Otherwise the routine's
    ''' .val file is copied to the temp folder with the pallet index. In both cases the resulting
    ''' name is registered in TempData so cleanup removes it.
    ''' </summary>
    Public Function CreateValCopy(pallet As Multi.ClsPallets) As Boolean
        Try
            ' Example: C:\r\Part.PRG gives C:\r\Part.val.
            Dim strValFile As String = IO.Path.ChangeExtension(pallet.Routine, ".val")
            ' A Nothing Content makes the comparison Nothing, which If treats as False, so the
            ' disk-copy branch is taken.
            If pallet.TempValFile.Content?.Length > 0 Then
                If Not CreateCopyWithIndex(pallet.TempValFile.Name, pallet.TempValFile.Content) Then Return False
            Else
                Dim newFile As String = FileCopyWithIndex(strValFile, MultiPallet.TempPath, pallet.PalletNumber, True)
                ' When the copy fails, Name keeps its previous value. AddPalletTempData ignores a
                ' blank name, so nothing is registered.
                If newFile IsNot Nothing Then pallet.TempValFile.Name = newFile
            End If
            AddPalletTempData(pallet, pallet.TempValFile.Name)
            Return True
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Builds "&lt;name&gt;(&lt;cnt&gt;)&lt;ext&gt;" inside copyPath. Example: source
    ''' C:\r\Part.val, copyPath D:\T, cnt 3 gives D:\T\Part(3).val. With copy False only the path is
    ''' returned and the disk is untouched. With copy True the target is overwritten, and the path
    ''' is returned only if the file then exists. A missing source or empty copyPath gives Nothing.
    ''' </summary>
    Public Function FileCopyWithIndex(source As String, copyPath As String, cnt As Integer, Optional copy As Boolean = False) As String
        Try
            If File.Exists(source) AndAlso Not String.IsNullOrEmpty(copyPath) Then
                Dim ext As String = IO.Path.GetExtension(source)
                Dim filename As String = IO.Path.GetFileNameWithoutExtension(source)
                Dim newFile As String = IO.Path.Combine(copyPath, String.Format("{0}({1}){2}", filename, cnt, ext))
                If copy Then
                    File.Copy(source, newFile, True)
                    If File.Exists(newFile) Then Return newFile
                Else
                    Return newFile
                End If
            End If
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the lines to sFile in the system default encoding, passing the current method name to
    ''' WriteFileContent. Null or empty content writes nothing and returns False.
    ''' </summary>
    Private Function CreateCopyWithIndex(sFile As String, content As String()) As Boolean
        Dim sMethode As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try
            If content?.Length > 0 Then
                WriteFileContent(sMethode, sFile, content.ToList, System.Text.Encoding.Default)
                Return True
            End If
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sizes the panel to show at most four grid rows. Example: header row style 30 gives iHead 31,
    ''' ColumnHeadersHeight 20 gives iFoot 23, and six rows with template height 22 give 24 each.
    ''' The row count is clamped to 4, so the height is 96 + 31 + 23 - 1 = 149. With no rows, only
    ''' iHead + iFoot = 54 remains.
    ''' </summary>
    Sub TlpMultiPalletHeight(tlp As TableLayoutPanel, dgv As DataGridView)
        Try
            Dim iHead As Integer = tlp.RowStyles(0).Height + 1
            Dim iFoot As Integer = dgv.ColumnHeadersHeight + 3
            Dim iSpace As Integer = dgv.RowCount
            Dim iEachLine As Integer = If(iSpace > 0, dgv.RowTemplate.Height + 2, 2)
            If iSpace > 4 Then iSpace = 4
            If iSpace > 1 Then
                tlp.Height = (iSpace * iEachLine) + iHead + iFoot - 1
            Else
                tlp.Height = (iSpace * iEachLine) + iHead + iFoot
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Every picture box in the panel except pbLoad is enabled only while at least one pallet
    ''' exists. pbLoad is left as it is.
    ''' </summary>
    Sub PbEnabledState(tlp As TableLayoutPanel, pbLoad As PictureBox)
        Try
            For Each pb As PictureBox In tlp.Controls.Cast(Of Object)().Where(Function(t) TypeOf t Is PictureBox).Select(Function(t) t)
                If pb IsNot pbLoad Then
                    pb.Enabled = MultiPallet.Pallets.Count > 0
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Numbers places in serpentine order starting at the bottom-left cell. The Place list is
    ''' rebuilt only when its count differs from columns × rows, so existing place objects are
    ''' reused while the grid size is unchanged.
    ''' </summary>
    Public Function CalculatedPlaces(dgv As DataGridView, index As Integer) As BindingList(Of Multi.ClsPlace)
        Try
            ' An index equal to the pallet count gives an empty list. A Nothing Pallets list fails
            ' both checks and also ends with an empty list. An index beyond the count throws, and
            ' the exception is logged.
            If MultiPallet.Pallets?.Count = index Then Return New BindingList(Of Multi.ClsPlace)
            If MultiPallet.Pallets?.Count > 0 Then
                Dim pallet As Multi.ClsPallets = MultiPallet.Pallets(index)
                ' The direction of each row is chosen by its parity relative to the row count. The
                ' bottom row (rows - 1) always has the opposite parity to rows, so it runs left to
                ' right, and rows above alternate.
                Dim iStartRowOrder As Integer = dgv.Rows.Count Mod 2
                Dim iColCount As Integer = dgv.Columns.Count
                Dim iRowsCount As Integer = dgv.Rows.Count
                Dim iSum As Integer = iColCount * iRowsCount
                If pallet.Place.Count <> iSum Then
                    pallet.Place = New BindingList(Of Multi.ClsPlace)
                    For i = 0 To iSum - 1
                        pallet.Place.Add(New Multi.ClsPlace)
                    Next
                End If
                Dim iRowCount As Integer = iRowsCount - 1
                Dim cnt As Integer = 0
                For iRow = iRowsCount - 1 To 0 Step -1
                    ' Trace for 2 columns × 3 rows: row 2 gives (0,2)=1 and (1,2)=2. Row 1 runs
                    ' right to left, giving (1,1)=3 and (0,1)=4. Row 0 gives (0,0)=5 and (1,0)=6.
                    If iRow = iRowCount Or iRow Mod 2 <> iStartRowOrder Mod 2 Then
                        For iCol = 0 To iColCount - 1
                            Dim cell As DataGridViewImageCell = dgv(iCol, iRow)
                            ' A place is marked usable exactly when PalletPlaceBlocked returns
                            ' False for it and its cell.
                            Dim blockByNext As Boolean = PalletPlaceBlocked(pallet.Place(cnt), cell)
                            pallet.Place(cnt).PlaceNumber = cnt + 1
                            pallet.Place(cnt).Col = iCol
                            pallet.Place(cnt).Row = iRow
                            pallet.Place(cnt).Use = If(blockByNext, False, True)
                            cnt += 1
                        Next
                    Else
                        For iCol = iColCount - 1 To 0 Step -1
                            Dim cell As DataGridViewImageCell = dgv(iCol, iRow)
                            Dim blockByNext As Boolean = PalletPlaceBlocked(pallet.Place(cnt), cell)
                            pallet.Place(cnt).PlaceNumber = cnt + 1
                            pallet.Place(cnt).Col = iCol
                            pallet.Place(cnt).Row = iRow
                            pallet.Place(cnt).Use = If(blockByNext, False, True)
                            cnt += 1
                        Next
                    End If
                Next
                Return pallet.Place
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New BindingList(Of Multi.ClsPlace)
    End Function

    ''' <summary>
    ''' Reads DefinedStartOffsets.json from the all-users settings folder, the same file
    ''' DefinedOffsetsToFile writes. A missing file returns an empty list. If the parsed root has no
    ''' Defined object, the resulting exception is logged and an empty list is returned.
    ''' </summary>
    Public Function DefinedOffsetsFromFile() As BindingList(Of Cls_StartOffset)
        Try
            Dim jsonFile As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "DefinedStartOffsets.json")
            If File.Exists(jsonFile) Then
                Dim root As OffsetRoot = Mdl_JsonHandling.ReadJsonFile(Of OffsetRoot)(jsonFile)
                Return root.Defined.StartOffsets
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New BindingList(Of Cls_StartOffset)
    End Function

    Public Sub DefinedOffsetsToFile()
        Try
            If Not MultiPallet Is Nothing Then
                Dim jsonFile As String = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "DefinedStartOffsets.json")
                ' The whole DefinedOffset list is serialised and the file is overwritten, because
                ' append is False.
                Dim offset As New OffsetRoot With {.Defined = New Cls_Defined With {.StartOffsets = MultiPallet.DefinedOffset}}
                Mdl_JsonHandling.WriteJsonFile(Of OffsetRoot)(jsonFile, offset, False)
            End If
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the routine and its same-named companion files (CAD, P2X, cfg, ce_cfg, QdasData.xml,
    ''' MiniRoutines.xml) into the temp folder. Example: C:\r\Part.PRG for pallet 2 gives
    ''' D:\T\Part(2).PRG and D:\T\Part(2).CAD. A Nothing or missing routine, or a Nothing temp path,
    ''' returns False.
    ''' </summary>
    Public Function CopyMultiPalletFiles(pallet As Multi.ClsPallets) As Boolean
        Dim tracer As Boolean = True
        Try
            If Not pallet.Routine Is Nothing AndAlso File.Exists(pallet.Routine) Then
                Dim routineBase As String = IO.Path.Combine(IO.Path.GetDirectoryName(pallet.Routine), IO.Path.GetFileNameWithoutExtension(pallet.Routine))
                Dim PalletPath As String = MultiPallet.TempPath
                If Not PalletPath Is Nothing Then
                    Dim MyNewFiles As String() = {pallet.Routine, String.Format("{0}.CAD", routineBase), String.Format("{0}.P2X", routineBase),
                                                  String.Format("{0}.cfg", routineBase), String.Format("{0}.ce_cfg", routineBase),
                                                  String.Format("{0}.QdasData.xml", routineBase),
                                                  String.Format("{0}.MiniRoutines.xml", routineBase)}
                    Dim sIdent As String = $"({pallet.PalletNumber})"
                    Dim sFileBase As String = String.Format("{0}{1}", IO.Path.GetFileNameWithoutExtension(pallet.Routine), sIdent)
                    For Each srcFile In MyNewFiles
                        If File.Exists(srcFile) Then
                            Dim sCleanFile As String = IO.Path.GetFileNameWithoutExtension(srcFile)
                            Dim sExt As String = IO.Path.GetExtension(srcFile)
                            Dim sNewFile As String = Nothing
                            ' For double extensions, GetFileNameWithoutExtension leaves
                            ' "Part.MiniRoutines", so the generic rule would give
                            ' Part.MiniRoutines(2).xml. These two names are therefore built from
                            ' sFileBase to give Part(2).MiniRoutines.xml.
                            If srcFile.EndsWith(".MiniRoutines.xml") Then
                                sNewFile = IO.Path.Combine(PalletPath, String.Format("{0}.MiniRoutines.xml", sFileBase))
                            ElseIf srcFile.EndsWith(".QdasData.xml") Then
                                sNewFile = IO.Path.Combine(PalletPath, String.Format("{0}.QdasData.xml", sFileBase))
                            Else
                                sNewFile = IO.Path.Combine(PalletPath, String.Format("{0}{1}{2}", sCleanFile, sIdent, sExt))
                            End If
                            File.Copy(srcFile, sNewFile, True)
                            System.Threading.Thread.Sleep(10)

                            ' Stelle den Programmnamen für das Plugin richtig
                            If sNewFile.EndsWith(".QdasData.xml") Then
                                System.Threading.Thread.Sleep(10)
                                ' K1802 under PartData is set to the copied routine's path, e.g.
                                ' D:\T\Part(2).PRG.
                                XmlChangeValue(sNewFile, "PartData", "K1802", IO.Path.Combine(PalletPath, String.Format("{0}{1}", sFileBase, IO.Path.GetExtension(pallet.Routine))))
                            End If
                            ' A copy that did not appear aborts with False. Files copied before it
                            ' stay registered in TempData so cleanup can still remove them.
                            If Not File.Exists(sNewFile) Then Return False
                            If Not pallet.TempData.Contains(sNewFile) Then pallet.TempData.Add(sNewFile)
                        End If
                    Next
                    ' Extra files are copied only when they were collected for this pallet's
                    ' routine. They keep their original names without the index, so each pallet's
                    ' copy lands on the same target path and overwrites the previous one.
                    If ExtraFiles?.ForRoutine?.Equals(pallet.Routine) Then
                        For Each item In ExtraFiles.Items
                            Dim IsDir As Boolean = IsDirectory(item.Path)
                            ' tracer is always True here, so this branch handles directories,
                            ' which are copied recursively with overwrite.
                            If IsDir = tracer Then
                                If Directory.Exists(item.Path) Then
                                    Dim sDirectory As String = IO.Path.Combine(PalletPath, IO.Path.GetFileName(item.Path))
                                    My.Computer.FileSystem.CopyDirectory(item.Path, sDirectory, True)
                                    AddPalletTempData(pallet, sDirectory)
                                End If
                            Else
                                If File.Exists(item.Path) Then
                                    Dim sFile As String = IO.Path.Combine(PalletPath, IO.Path.GetFileName(item.Path))
                                    File.Copy(item.Path, sFile, True)
                                    AddPalletTempData(pallet, sFile)
                                End If
                            End If
                        Next
                    End If
                    ' The copied program path always uses the .PRG extension, and it is stored in
                    ' both PPcopie and ProgrammVerzeichnis.
                    PPcopie = IO.Path.Combine(PalletPath, String.Format("{0}.PRG", sFileBase))
                    ProgrammVerzeichnis = PPcopie
                    Return True
                End If
            End If
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Blank entries are ignored, the list is created when missing, and duplicates are not added.
    ''' </summary>
    Private Sub AddPalletTempData(pallet As Multi.ClsPallets, sData As String)
        If Not String.IsNullOrWhiteSpace(sData) Then
            If pallet.TempData Is Nothing Then pallet.TempData = New List(Of String)
            If Not pallet.TempData.Contains(sData) Then pallet.TempData.Add(sData)
        End If
    End Sub

    ''' <summary>
    ''' With clearAll set, the pallet argument is ignored and every pallet in MultiPallet.Pallets is
    ''' cleaned.
    ''' </summary>
    Public Sub RemovePalletTempData(pallet As Multi.ClsPallets, clearAll As Boolean)
        Try
            If clearAll Then
                For Each p In MultiPallet.Pallets
                    RemovePalletTemp(p)
                Next
            Else
                RemovePalletTemp(pallet)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Directories in TempData are deleted recursively and files are deleted. A copied
    ''' MiniRoutines.xml is first moved back over the original next to the routine, so changes made
    ''' to it during the run are kept; after the move the file no longer exists and is not deleted.
    ''' </summary>
    Private Sub RemovePalletTemp(pallet As Multi.ClsPallets)
        Dim sFileMiniXml As String
        Try
            If pallet.TempData IsNot Nothing Then
                Dim ppFile As String = Nothing
                For Each item In pallet.TempData
                    If IsDirectory(item) AndAlso Directory.Exists(item) Then
                        Directory.Delete(item, True)
                    Else
                        ' The comparison with ".PRG" is case-sensitive. The remembered path is
                        ' used to remove its ".PRG^" and ".PRG~" side files after the loop.
                        If IO.Path.GetExtension(item).Equals(".PRG") Then ppFile = item
                        If item.EndsWith(".MiniRoutines.xml") Then
                            Dim sDir As String = Path.GetDirectoryName(pallet.Routine)
                            Dim filename As String = Path.GetFileNameWithoutExtension(pallet.Routine)
                            Dim mgm As String = Path.Combine(sDir, String.Format("{0}.MiniRoutines.xml", filename))
                            If Not item.Equals(mgm) Then My.Computer.FileSystem.MoveFile(item, mgm, True)
                        End If
                        If File.Exists(item) Then File.Delete(item)
                    End If
                Next
                If ppFile IsNot Nothing Then
                    Dim lFilesPP As String() = {IO.Path.ChangeExtension(ppFile, ".PRG^"), IO.Path.ChangeExtension(ppFile, ".PRG~")}
                    For Each lockFile In lFilesPP
                        If File.Exists(lockFile) Then
                            ' Attributes are reset first because File.Delete throws on a read-only
                            ' file.
                            File.SetAttributes(lockFile, FileAttributes.Normal)
                            File.Delete(lockFile)
                        End If
                    Next
                End If
            End If
            ' Example: D:\T\Part(2).val gives D:\T\Part(2).MiniRoutines.xml. This step runs even
            ' when TempData is Nothing.
            sFileMiniXml = IO.Path.ChangeExtension(pallet.TempValFile.Name, ".MiniRoutines.xml")
            If File.Exists(sFileMiniXml) Then File.Delete(sFileMiniXml)
            ' The list is replaced only when no exception occurred, so a failed cleanup keeps its
            ' entries for a later attempt.
            pallet.TempData = New List(Of String)
        Catch ex2 As UnauthorizedAccessException
            WriteError(ex2.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps a found entry in a Nullable KeyValuePair. An empty dictionary or a missing key returns
    ''' Nothing, with HasValue False. A Nothing dictionary throws, and the exception is logged
    ''' before Nothing is returned.
    ''' </summary>
    Function TryGetKeyValue(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), key As TKey) As KeyValuePair(Of TKey, TValue)?
        Try
            If dict.Count > 0 Then
                Dim value As TValue
                If dict.TryGetValue(key, value) Then Return New KeyValuePair(Of TKey, TValue)(key, value)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

#End Region

End Module
End Namespace
