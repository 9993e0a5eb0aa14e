Imports System.Drawing.Imaging
Imports System.IO
Imports Newtonsoft.Json

Partial Public Class FrmHaupt
    Inherits System.Windows.Forms.Form


#Region "Datagrid Erzeugung und Eingabe "

    ''' <summary>
    ''' Fills the area grid, then the variable grid, then the part picture, in that order. An
    ''' exception in any step is logged with its stack trace and the remaining steps are skipped.
    ''' </summary>
    Public Sub EintraegeDarstellen()
        Try

            ' Datagridview Bereichstabelle darstellen
            Dim lenBereiche As Integer
            Dim row As Integer
            lenBereiche = PalettenDeklarierteBereiche.Length
            ' The area table is shown only when at least one area is declared and the multi-pallet
            ' Use flag is False.
            grb_BereicheTabelle.Visible = (lenBereiche > 0) AndAlso
                                          (MultiPallet?.Use = False)
            With dgvMessauftragPalettenlaufBereiche
                ' With no declared areas the grid itself is left alone; only its group box is
                ' hidden.
                If lenBereiche <> 0 Then
                    ' RowCount is set before the loop so that rows 0 to len-1 exist before they
                    ' are indexed. For example, 3 areas give rows 0, 1 and 2, each with the area
                    ' name and its BereicheWahl checkbox ticked.
                    .RowCount = lenBereiche
                    For row = 0 To lenBereiche - 1
                        .Rows(row).Cells("Bereiche").Value = PalettenDeklarierteBereiche(row).Name
                        .Rows(row).Cells("BereicheWahl").Value = True
                    Next
                    ' The grid is sized 30 pixels shorter than its group box.
                    If PalettenDeklarierteBereiche.Length <> 0 Then _
                        .Height = grb_BereicheTabelle.Height - 30
                End If
            End With

            ' Datagridview Variablentabelle darstellen
            Dim lenVariablen As Integer
            lenVariablen = PalettenDeklarierteVariablen.Length
            grb_VariablenTabelle.Visible = (lenVariablen > 0) AndAlso
                                           (MultiPallet?.Use = False)
            ' The variable box takes one of two fixed positions, depending on whether the area box
            ' beside it is visible.
            With grb_VariablenTabelle
                If grb_BereicheTabelle.Visible Then
                    .Left = AnzeigeStartPosition.qc.Left
                Else
                    .Left = AnzeigeStartPosition.Variablen.Left
                End If
            End With
            If lenVariablen <> 0 Then
                With dgvMessauftragPalettenlaufVariablenShow
                    .RowCount = lenVariablen
                    For row = 0 To lenVariablen - 1
                        .Rows(row).Cells("Variablen").Value = PalettenDeklarierteVariablen(row).Name
                        ' The value column is blanked on every call, so no value typed during an
                        ' earlier run stays in a reused row.
                        .Rows(row).Cells("VariablenWerte").Value = ""
                    Next
                    If PalettenDeklarierteVariablen.Length <> 0 Then _
                     .Height = grb_VariablenTabelle.Height - 30
                End With
            End If

            ' The picture is loaded only when the PP_Bild file exists, and zooming runs only on a
            ' non-null image. Otherwise the box is cleared, so an earlier part's picture does not
            ' stay on screen.
            If File.Exists(PP_Bild) Then
                Dim myimage = GetImageFromFile(PP_Bild)
                pic_Teil.Image = myimage
                If myimage IsNot Nothing Then BildZoomen()
            Else
                pic_Teil.Image = Nothing
            End If

            ' Forces an immediate repaint of the pallet tab after the grids and picture change.
            PalettenLaufRegister.Refresh()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Event zum ändern der Variablen werte von den bereitgestellten Variablen im Palettnlauf
    ''' </summary>
    Private Sub Grt_MessauftragPalettenlaufVariablenShow_DoubleClick(sender As Object, e As EventArgs) Handles dgvMessauftragPalettenlaufVariablenShow.DoubleClick
        Try
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Each click rotates the slot axis X→Y→Z→X and sets the row axis to the next axis after it
    ''' (X→Y, Y→Z, Z→X), so the two axes always differ. Text outside X, Y and Z is left unchanged
    ''' but is still saved.
    ''' </summary>
    Private Sub Lbl_SpannplatzRichtung_Click(sender As Object, e As EventArgs) Handles Lbl_SpannplatzRichtung.Click
        Try

            Select Case Lbl_SpannplatzRichtung.Text
                Case "X"
                    Lbl_SpannplatzRichtung.Text = "Y"
                    Lbl_ReihenRichtung.Text = "Z"
                Case "Y"
                    Lbl_SpannplatzRichtung.Text = "Z"
                    Lbl_ReihenRichtung.Text = "X"
                Case "Z"
                    Lbl_SpannplatzRichtung.Text = "X"
                    Lbl_ReihenRichtung.Text = "Y"
            End Select
            ' APPSetting takes both axes before the two save calls run.
            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text

            RichtungenPalettenlaufSpeichern()
            SaveCurrentPaletValues()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the row axis between the two axes the slot axis does not use. For example, with slot
    ''' X and row Y, a click gives row Z. If the row text matches the slot axis or is unexpected,
    ''' nothing changes.
    ''' </summary>
    Private Sub Lbl_ReihenRichtung_Click(sender As Object, e As EventArgs) Handles Lbl_ReihenRichtung.Click
        Try

            Select Case Lbl_SpannplatzRichtung.Text
                Case "X"
                    Select Case Lbl_ReihenRichtung.Text
                        Case "Y"
                            Lbl_ReihenRichtung.Text = "Z"
                        Case "Z"
                            Lbl_ReihenRichtung.Text = "Y"
                    End Select
                Case "Y"
                    Select Case Lbl_ReihenRichtung.Text
                        Case "X"
                            Lbl_ReihenRichtung.Text = "Z"
                        Case "Z"
                            Lbl_ReihenRichtung.Text = "X"
                    End Select
                Case "Z"
                    Select Case Lbl_ReihenRichtung.Text
                        Case "X"
                            Lbl_ReihenRichtung.Text = "Y"
                        Case "Y"
                            Lbl_ReihenRichtung.Text = "X"
                    End Select
            End Select
            ' The current pair is stored and saved even when the click changed nothing.
            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text

            RichtungenPalettenlaufSpeichern()
            SaveCurrentPaletValues()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' The checkbox handlers copy Checked straight into APPSetting, then call
    ''' SetBarcodeFocusIfNeeded.
    ''' </summary>
    Private Sub Cbx_ProgrammAmEndeSchliessen_CheckedChanged(sender As Object, e As EventArgs) _
        Handles cbx_ProgrammAmEndeSchliessen.CheckedChanged
        Dim ckb = CType(sender, CheckBox)
        APPSetting.ProgrammAmEndeSchliessen = ckb.Checked
        SetBarcodeFocusIfNeeded()
    End Sub


    Private Sub Cbx_VariableCurRunImPPAktuallisieren_CheckedChanged(sender As Object, e As EventArgs) _
        Handles cbx_VariableCurRunImPPAktuallisieren.CheckedChanged
        Dim ckb = CType(sender, CheckBox)
        APPSetting.VariableCurRunImPPAktuallisieren = ckb.Checked
        SetBarcodeFocusIfNeeded()
    End Sub

    Private Sub Cbx_KommentarVariableAktuallisieren_CheckedChanged(sender As Object, e As EventArgs) _
        Handles cbx_KommentarVariableAktuallisieren.CheckedChanged
        Dim ckb = CType(sender, CheckBox)
        APPSetting.KommentarVariableAktuallisieren = ckb.Checked
        SetBarcodeFocusIfNeeded()
    End Sub

    Private Sub StartargumentlisteEinrichtenMenu_Click(sender As Object, e As EventArgs) _
        Handles StartargumentlisteEinrichtenMenu.Click
        Try
            ' The main form is only hidden, not closed, before the start-argument form is shown.
            Me.Hide()
            FrmStartargumentEinrichten.Show()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#Region "Funktionen im Programm, Variblen und Bereichen "

    ''' <summary>
    ''' Kopiert die im PP eigerichteten Dateien in das Bereitstellungsverzeichnis
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CopyFile(PartProgramName As String, PartProgramDefaultPath As String, Extention As String, Lauftyp As String) As Boolean
        Try
            ' The target is built by plain concatenation, so PartProgramDefaultPath must end with
            ' a separator. For example "C:\Prg\" and "D:\Src\Teil.PRG" with "CAD" gives
            ' "C:\Prg\Teil.CAD".
            Dim PartProgramNameDefaultPath = PartProgramDefaultPath & System.IO.Path.GetFileNameWithoutExtension(PartProgramName) & "." & Extention


            ' If the source already is the target (compared case-insensitively), nothing is copied
            ' and True is returned.
            If PartProgramName.ToUpper <> PartProgramNameDefaultPath.ToUpper Then

                Dim usercheck = New Engine.UserAccessRights(PartProgramNameDefaultPath)


                ' Without copy rights the method returns False before any file is touched. An
                ' unknown Lauftyp copies nothing but returns True.
                If (usercheck.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, PartProgramNameDefaultPath, "FileCopy", Nothing)) = True Then


                    Select Case Lauftyp
                        Case "Einfachlauf"

                            If APPSetting.UebergebenImEinzelllauf = True Then   '--- Palettenlauf kompatiblilität
                                If System.IO.File.Exists(PartProgramNameDefaultPath) = True Then System.IO.File.Delete(PartProgramNameDefaultPath)
                                FileCopy(PartProgramName, PartProgramNameDefaultPath)
                            End If

                        Case "Mehrfachlauf"
                            If System.IO.File.Exists(PartProgramNameDefaultPath) Then Kill(PartProgramNameDefaultPath)
                            FileCopy(PartProgramName, PartProgramNameDefaultPath)

                        Case "Palettenlauf"

                            '--- Prüfen auf PP für Palettenlauf
                            If APPSetting.UebergebenImPalettenlauf = True Then

                                Dim PartProgramNameDefaultPathPrgUnterstrich = ""
                                ' In a pallet run the target gets an underscore before the
                                ' extension. For example "C:\Prg\" with "D:\Src\Teil.PRG" and
                                ' "CAD" gives "C:\Prg\Teil_.CAD".
                                PartProgramNameDefaultPathPrgUnterstrich = PartProgramDefaultPath & System.IO.Path.GetFileNameWithoutExtension(PartProgramNameDefaultPath) & "_." & Extention

                                Dim PartProgramNameUnterstrich As String = System.IO.Path.GetDirectoryName(PartProgramName)
                                ' GetDirectoryName returns no trailing separator except for a
                                ' drive root, so one is added only when absent.
                                If Strings.Right(PartProgramNameUnterstrich, 1) <> "\" Then PartProgramNameUnterstrich &= "\"

                                PartProgramNameUnterstrich &= System.IO.Path.GetFileNameWithoutExtension(PartProgramName) & "." & Extention

                                If System.IO.File.Exists(PartProgramNameDefaultPathPrgUnterstrich) Then Kill(PartProgramNameDefaultPathPrgUnterstrich)
                                ' The source is the routine's own folder with the extension
                                ' swapped, e.g. "D:\Src\Teil.CAD". If it is missing, the old
                                ' underscore file is still deleted and True is returned.
                                If System.IO.File.Exists(PartProgramNameUnterstrich) Then FileCopy(PartProgramNameUnterstrich, PartProgramNameDefaultPathPrgUnterstrich)
                            End If

                    End Select

                Else
                    Return False
                End If

            End If

            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        ' This is reached only after an exception, which has already been logged.
        Return False
    End Function

    ''' <summary>
    ''' Copies a returned routine into APPSetting.ProgrammDefaultPath as a .PRG file along with its
    ''' companion files. Only after every copy succeeds does it record the source in
    ''' ProgrammUhrsprung and the copy in ProgrammVerzeichnis.
    ''' </summary>
    Public Sub ProgrammKopieBereitstellen(sourceRoutine As String)

        ' The method name becomes the caption of the access-denied message box.
        Dim CurrentMethod As String = New StackTrace().GetFrame(0).GetMethod().Name
        Try

            CloseForm(FrmContext)
            ' Cleared first and set again only at the very end, so any failure leaves it empty.
            ProgrammUhrsprung = ""

            'Kopiert das zurückgegebene Originalprogramm in das Programmdefault Verzeichnis
            Dim targetPath As String = APPSetting.ProgrammDefaultPath
            Dim sourceFileNameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(sourceRoutine)
            ' The default path is concatenated directly and must end with a separator:
            ' "C:\Default\" + "Teil1" + ".PRG".
            Dim targetRoutine As String = $"{targetPath}{sourceFileNameWithoutExt}.PRG"

            ' The .cfg file is read from the source folder before anything is copied.
            CfgDateiLesen(IO.Path.ChangeExtension(sourceRoutine, ".cfg"))

            ' Pfad für den zurückgekehrten Originalrotinearbeit
            RoutineSourcePath = IO.Path.GetDirectoryName(sourceRoutine)

            'Routine kopieren und Schreibschutz entfernen
            If Not sourceRoutine.Equals(targetRoutine,
                                        StringComparison.InvariantCultureIgnoreCase) Then
                ' The routine, its MiniRoutines file and its QdasData file are copied only when
                ' the source is not already the target path (case ignored).
                IO.File.Copy(sourceRoutine, targetRoutine, True)
                Dim attributes As FileAttributes = IO.File.GetAttributes(targetRoutine)

                If (attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    ' Only the ReadOnly bit is cleared; all other attributes of the copy are kept.
                    IO.File.SetAttributes(targetRoutine, attributes And Not FileAttributes.ReadOnly)
                End If

                Dim sourceFile As String
                Dim targetFile As String

                'Mini Routines kopieren
                sourceFile = $"{Path.Combine(RoutineSourcePath, sourceFileNameWithoutExt)}.MiniRoutines.xml"
                ' ChangeExtension replaces only ".PRG", so "Teil1.PRG" becomes
                ' "Teil1.MiniRoutines.xml".
                targetFile = IO.Path.ChangeExtension(targetRoutine, ".MiniRoutines.xml")
                If File.Exists(sourceFile) Then _
                    File.Copy(sourceFile, targetFile, True)

                'QdasData.xml
                sourceFile = $"{Path.Combine(RoutineSourcePath, sourceFileNameWithoutExt)}.QdasData.xml"
                targetFile = IO.Path.ChangeExtension(targetRoutine, ".QdasData.xml")
                If File.Exists(sourceFile) Then
                    File.Copy(sourceFile, targetFile, True)
                    ' XmlChangeValue is applied to the copied file, not the source, and is given
                    ' the target routine path.
                    XmlChangeValue(targetFile, "PartData", "K1802", targetRoutine)
                End If

            End If

            'CAD kopieren falls vorhanden und abweichend
            Dim sourceCadfile As String = IO.Path.ChangeExtension(sourceRoutine, ".CAD")
            Dim targetCadfile As String = IO.Path.ChangeExtension(targetRoutine, ".CAD")

            ' The CAD file is copied even when the routine itself was not, as long as the two CAD
            ' paths differ.
            If File.Exists(sourceCadfile) AndAlso Not targetCadfile.Equals(sourceCadfile,
                                         StringComparison.InvariantCultureIgnoreCase) Then
                File.Copy(sourceCadfile, targetCadfile, True)
            End If


            ' Run type chooses the companions. Single and pallet runs copy .cfg, .val and .ce_cfg,
            ' each only when its handover flag is set. Multiple runs always copy .ce_cfg and a
            ' renamed .val.
            Select Case APPSetting.Lauftyp

                Case "Einfachlauf"
                    If APPSetting.UebergebenImEinzelllauf Then

                        For Each extension As String In New String() {".cfg", ".val", ".ce_cfg"}
                            sourceCadfile = IO.Path.ChangeExtension(sourceRoutine, extension)
                            targetCadfile = IO.Path.ChangeExtension(targetRoutine, extension)

                            If File.Exists(sourceCadfile) AndAlso Not targetCadfile.Equals(sourceCadfile,
                                             StringComparison.InvariantCultureIgnoreCase) Then
                                File.Copy(sourceCadfile, targetCadfile, True)
                            End If
                        Next

                    End If

                Case "Mehrfachlauf"
                    sourceCadfile = IO.Path.ChangeExtension(sourceRoutine, ".ce_cfg")
                    targetCadfile = IO.Path.ChangeExtension(targetRoutine, ".ce_cfg")

                    If File.Exists(sourceCadfile) AndAlso Not targetCadfile.Equals(sourceCadfile,
                                     StringComparison.InvariantCultureIgnoreCase) Then
                        File.Copy(sourceCadfile, targetCadfile, True)
                    End If

                    sourceCadfile = IO.Path.ChangeExtension(sourceRoutine, ".val")
                    ' The .val copy carries the current run number, e.g. AktuellerLauf 2 gives
                    ' "Teil1_2.val". The name always differs from the source, so no equality check
                    ' is made.
                    targetCadfile = $"{Path.Combine(targetPath, sourceFileNameWithoutExt)}_{AktuellerLauf}.val"
                    If File.Exists(sourceCadfile) Then File.Copy(sourceCadfile, targetCadfile, True)

                Case "Palettenlauf"
                    If APPSetting.UebergebenImPalettenlauf Then

                        For Each extension As String In New String() {".cfg", ".val", ".ce_cfg"}
                            sourceCadfile = IO.Path.ChangeExtension(sourceRoutine, extension)
                            targetCadfile = IO.Path.ChangeExtension(targetRoutine, extension)

                            If File.Exists(sourceCadfile) AndAlso Not targetCadfile.Equals(sourceCadfile,
                                             StringComparison.InvariantCultureIgnoreCase) Then
                                File.Copy(sourceCadfile, targetCadfile, True)
                            End If
                        Next

                    End If

            End Select

            'Weitere Dateien ins Programmverzeichnis kopieren (ExtraFiles.xml)
            If ExtraFiles?.ForRoutine IsNot Nothing AndAlso
                    ExtraFiles.ForRoutine.Equals(sourceRoutine) Then
                For Each dataItem As Item In ExtraFiles.Items
                    ' A directory is copied whole under targetPath with its own name and overwrite
                    ' on; a single file goes flat into targetPath; missing entries are skipped.
                    If IsDirectory(dataItem.Path) Then
                        If Directory.Exists(dataItem.Path) Then
                            Dim newDirectoryName As String = Path _
                            .Combine(targetPath, Path.GetFileName(dataItem.Path))
                            My.Computer.FileSystem _
                            .CopyDirectory(dataItem.Path, newDirectoryName, True)
                        End If
                    Else
                        If File.Exists(dataItem.Path) Then
                            Dim targetFileName As String = Path.Combine(targetPath, Path.GetFileName(dataItem.Path))
                            File.Copy(dataItem.Path, targetFileName, True)
                        End If
                    End If
                Next
            End If

            ' Reached only when all copies succeeded. After an exception, ProgrammUhrsprung stays
            ' empty and ProgrammVerzeichnis keeps its earlier value.
            ProgrammUhrsprung = sourceRoutine
            ProgrammVerzeichnis = targetRoutine

        Catch ex As UnauthorizedAccessException
            ' Access errors are shown to the operator, owned by a new TopMost form so the box
            ' appears in front. All other exceptions are only logged.
            MessageBox.Show(New Form() With {.TopMost = True}, ex.Message, CurrentMethod,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one line to PP.log in FolderAlleUserEinstellungen, which is concatenated directly
    ''' and needs a trailing separator. The line holds date, time, StartArt, the user name, curInfo
    ''' and the version in parentheses. An unknown StartArt leaves only date, time and StartArt.
    ''' </summary>
    Private Sub LogProgrammSchreiben(curInfo As String)
        Try

            If APPSetting.LogDateiSchreiben Then
                ' PadRight pads to 20 characters but does not shorten longer names.
                Dim sUser As String = BenutzerName.PadRight((20))
                Dim sInfo As String = CStr(Today) & "  " & CStr(TimeOfDay) & "  " & StartArt
                Select Case StartArt
                    Case "Manual-Filestart"
                        ' The gap widths make StartArt plus gap 18 characters for the first four
                        ' start types, e.g. "Manual-Filestart" (16) + 2 and "Barcode Reader" (14)
                        ' + 4, so the user name starts at the same offset.
                        sInfo = sInfo & "  " & sUser & curInfo & " (" & PcDmisVersion & ")"
                    Case "Barcode Reader"
                        sInfo = sInfo & "    " & sUser & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Singles"
                        sInfo = sInfo & "    " & sUser & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Multiple"
                        sInfo = sInfo & "   " & sUser & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Pallet"
                        sInfo = sInfo & "   " & sUser & curInfo & " (" & PcDmisVersion & ")"
                End Select

                ' FreeFile supplies an unused file number; Append mode creates PP.log if it is
                ' missing, and FileClose releases it so the next start can reopen it.
                Dim fileNumber As Integer = FreeFile()
                FileOpen(fileNumber, APPSetting.FolderAlleUserEinstellungen & "PP.log", OpenMode.Append)
                PrintLine(fileNumber, sInfo)
                FileClose(fileNumber)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

End Class
