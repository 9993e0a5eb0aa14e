' Part of the main form that fills the pallet-run grids for declared ranges and variables, shows
' the part image, and lets the user cycle the clamping and row axes, saving each change.
' ProgrammKopieBereitstellen and CopyFile copy a routine and its companion files from their source
' folder into APPSetting.ProgrammDefaultPath. The run type in APPSetting.Lauftyp decides which
' companions go along. The checkbox handlers write straight into APPSetting and then call
' SetBarcodeFocusIfNeeded. Most methods catch every exception and pass its stack trace to
' WriteError, so callers never see the failure.
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class FrmHaupt
    Inherits Form

#Region "Klassenvariablen Definieren"

#End Region

    ''' <summary>
    ''' Sets the variables grid to two named columns and a single blank row. Each column gets half
    ''' the grid width minus 2. For example, a group box 420 wide gives a grid of 400 and two
    ''' columns of 198. EintraegeDarstellen relies on the column names "Variablen" and
    ''' "VariablenWerte" set here, so this must run before it.
    ''' </summary>
    Private Sub GridPalettenlaufChkVariablenFormatieren()
        Try
            With dgvMessauftragPalettenlaufVariablenShow
                .RowCount = 1
                .ColumnCount = 2
                .Columns(0).Name = "Variablen"
                .Columns(1).Name = "VariablenWerte"
                .Columns("Variablen").HeaderText = Lng.Menu(Menü.LngVariablenNamen)          'Variablen"
                .Columns("VariablenWerte").HeaderText = Lng.Menu(Menü.LngVariablenWerte)     'Werte"

                .Rows(0).Cells("Variablen").Value = ""
                .Rows(0).Cells("VariablenWerte").Value = ""

                .Width = grb_VariablenTabelle.Width - 20
                .Columns("Variablen").Width = .Width * 0.5 - 2
                .Columns("VariablenWerte").Width = .Width * 0.5 - 2

                .ScrollBars = DirectCast(Windows.Forms.ScrollBars.Both, System.Windows.Forms.ScrollBars)

            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Anzeige der Variablen für die Palettensteuerung und öffnung des Teilebildes
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EintraegeDarstellen()
        ' Every step runs inside one Try, so a failure part way through leaves the grids and the
        ' image half updated, and the only trace is the logged stack trace.
        Try

            '--------------------------------
            '--- Anzeige der Palettenfelder bereiche
            Dim AnzahlEintraege = PalettenDeklarierteBereiche.Length

            '--- Anzeige der Tabellen einstellen
            With grb_BereicheTabelle
                ' The ranges table is shown only when at least one range is declared and
                ' multi-pallet mode is off. A MultiPallet of Nothing makes the If operator yield
                ' False, which counts as "not in use".
                .Visible = CBool(AnzahlEintraege > 0 AndAlso Not If(MultiPallet?.Use, False))
            End With

            ' The grid must already have columns named "Bereiche" and "BereicheWahl". A missing
            ' name throws, and the Catch below logs it.
            With dgvMessauftragPalettenlaufBereiche

                ' With zero ranges the grid keeps its old rows untouched; it is only hidden by the
                ' visibility rule above.
                If AnzahlEintraege <> 0 Then

                    .RowCount = AnzahlEintraege

                    For i = 0 To AnzahlEintraege - 1

                        .Rows(i).Cells("Bereiche").Value = PalettenDeklarierteBereiche(i).Name
                        ' Every range starts out selected, so by default the whole pallet is
                        ' offered.
                        .Rows(i).Cells("BereicheWahl").Value = True
                    Next i

                    If PalettenDeklarierteBereiche.Length <> 0 Then
                        .Height = grb_BereicheTabelle.Height - 30
                    End If
                End If
            End With
            '--- Ende Anzeige der Tabellen


            AnzahlEintraege = PalettenDeklarierteVariablen.Length

            With grb_VariablenTabelle

                ' Uses the same visibility rule as the ranges table, applied to the number of
                ' declared variables.
                .Visible = CBool(AnzahlEintraege > 0 AndAlso Not If(MultiPallet?.Use, False))
                ' The variables box moves to the od start position while the ranges box is
                ' visible. Otherwise it takes the Variablen start position, so it does not leave a
                ' gap where the hidden ranges table would be.
                If grb_BereicheTabelle.Visible Then
                    .Left = AnzeigeStartPosition.od.Left
                Else
                    .Left = AnzeigeStartPosition.Variablen.Left
                End If
            End With


            If AnzahlEintraege <> 0 Then

                With dgvMessauftragPalettenlaufVariablenShow
                    ' One row per declared variable. The value cell is blanked so that values from
                    ' an earlier routine are not shown next to new names.
                    .RowCount = AnzahlEintraege

                    For i = 0 To AnzahlEintraege - 1

                        .Rows(i).Cells("Variablen").Value = PalettenDeklarierteVariablen(i).Name
                        .Rows(i).Cells("VariablenWerte").Value = ""

                    Next i

                    If PalettenDeklarierteVariablen.Length <> 0 Then
                        .Height = grb_VariablenTabelle.Height - 30
                    End If
                End With
            End If


            '--------------------------------
            '--- Anzeige des Teilbildes
            If File.Exists(PP_Bild) Then

                ' GetImageFromFile may yield Nothing. The picture box is then cleared, and zooming
                ' is skipped because BildZoomen needs an image.
                Dim img = GetImageFromFile(PP_Bild)
                pic_Teil.Image = img

                If img IsNot Nothing Then
                    BildZoomen()
                End If
            Else
                pic_Teil.Image = Nothing
            End If

            ' Repaints the pallet-run tab so the visibility and position changes above appear at
            ' once.
            PalettenLaufRegister.Refresh()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Grt_MessauftragPalettenlaufVariablenShow_DoubleClick(sender As Object, e As EventArgs) _
        Handles dgvMessauftragPalettenlaufVariablenShow.DoubleClick
        ' The double-click handler returns at once, so double-clicking the variables grid has no
        ' effect.
        Exit Sub

    End Sub

    ''' <summary>
    ''' Ändern der Spnnplatzrichtung
    ''' </summary>
    Private Sub Lbl_SpannplatzRichtung_Click(sender As Object, e As EventArgs) Handles Lbl_SpannplatzRichtung.Click
        ' Clicking cycles the clamping axis X→Y→Z→X. The row axis is set to the axis that follows
        ' it in that cycle, so the two labels never show the same axis. For example, X becomes Y
        ' and the row axis becomes Z. Any other label text matches no Case, and the current texts
        ' are simply saved again.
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

            ' Both directions are written to APPSetting before RichtungenPalettenlaufSpeichern and
            ' SaveCurrentPaletValues run, so the save code reads the new values.
            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text

            RichtungenPalettenlaufSpeichern()

            SaveCurrentPaletValues()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Ändern der Reihenrichtung
    ''' </summary>
    Private Sub Lbl_ReihenRichtung_Click(sender As Object, e As EventArgs) Handles Lbl_ReihenRichtung.Click
        ' The row axis toggles between the two axes not used by the clamping axis. For example,
        ' with clamping on Y, a row axis of X becomes Z and Z becomes X. If the row label equals
        ' the clamping axis or holds any other text, nothing changes but the values are still
        ' saved.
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

            APPSetting.SpannplatzRichtung = Lbl_SpannplatzRichtung.Text
            APPSetting.ReihenRichtung = Lbl_ReihenRichtung.Text

            RichtungenPalettenlaufSpeichern()

            SaveCurrentPaletValues()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Wenn die PCDMISEngine geschlossen wird soll die Rtx geschlossen werden
    ''' </summary>
    Private Sub Cbx_ProgrammAmEndeSchliessen_CheckedChanged(sender As Object, e As EventArgs) Handles cbx_ProgrammAmEndeSchliessen.CheckedChanged
        ' The sender is cast to CheckBox; the handler is wired only to that checkbox, so the cast
        ' holds.
        Dim cbx_ProgrammAmEndeSchliessen As CheckBox = CType(sender, CheckBox)

        ' The setting changes as soon as the box is ticked or cleared. Focus then goes back
        ' through SetBarcodeFocusIfNeeded so that barcode input can continue.
        APPSetting.ProgrammAmEndeSchliessen = cbx_ProgrammAmEndeSchliessen.Checked

        SetBarcodeFocusIfNeeded()
    End Sub


    Private Sub Cbx_VariableCurRunImPPAktuallisieren_CheckedChanged(sender As Object, e As EventArgs) Handles cbx_VariableCurRunImPPAktuallisieren.CheckedChanged
        Dim cbx_VariableCurRunImPPAktuallisieren As CheckBox = CType(sender, CheckBox)

        ' Like the checkbox above, the new state is stored in APPSetting at once and focus is
        ' handed back for barcode input.
        APPSetting.VariableCurRunImPPAktuallisieren = cbx_VariableCurRunImPPAktuallisieren.Checked
        SetBarcodeFocusIfNeeded()
    End Sub

    Private Sub Cbx_KommentarVariableAktuallisieren_CheckedChanged(sender As Object, e As EventArgs) Handles cbx_KommentarVariableAktuallisieren.CheckedChanged
        Dim cbx_KommentarVariableAktuallisieren As CheckBox = CType(sender, CheckBox)

        ' Same pattern: the setting is stored immediately and focus is returned for barcode input.
        APPSetting.KommentarVariableAktuallisieren = cbx_KommentarVariableAktuallisieren.Checked
        SetBarcodeFocusIfNeeded()
    End Sub

    Private Sub StartargumentlisteEinrichtenMenu_Click(sender As Object, e As EventArgs) Handles StartargumentlisteEinrichtenMenu.Click
        Try
            ' The main form is hidden while the start-argument form is shown. The second form's
            ' default instance is used, so repeated clicks reach the same instance.
            Me.Hide()
            FrmStartargumentEinrichten.Show()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


    ''' <summary>
    ''' Builds the target as default path + base name + "." + Extention. For example,
    ''' "D:\Progs\Teil1.PRG", "C:\Default\" and "val" give "C:\Default\Teil1.val", so the default
    ''' path must end with a backslash. Returns False only when UserPermission refuses or an
    ''' exception occurs; an unknown Lauftyp copies nothing and returns True.
    ''' </summary>
    Private Function CopyFile(ByVal PartProgramName As String, ByVal PartProgramDefaultPath As String,
                              ByVal Extention As String, ByVal Lauftyp As String) As Boolean


        Try


            Dim sourceFileName As String

            sourceFileName = PartProgramDefaultPath & Path.GetFileNameWithoutExtension(PartProgramName) & "." & Extention
            ' The comparison ignores case through ToUpper; when source and target are the same
            ' file, nothing is copied and True is returned.
            If PartProgramName.ToUpper <> sourceFileName.ToUpper Then
                ' The permission check on the target comes before the run-type dispatch. A refusal
                ' therefore returns False even for run types that would copy nothing.
                If UserPermission(sourceFileName, "FileCopy", 5000) Then
                    Select Case Lauftyp
                        ' In a single run the part program file itself is copied to the target
                        ' name, and only when handover is enabled; any existing target is deleted
                        ' first.
                        Case "Einfachlauf"
                            If APPSetting.UebergebenImEinzelllauf Then
                                If File.Exists(sourceFileName) Then File.Delete(sourceFileName)
                                FileCopy(PartProgramName, sourceFileName)
                            End If
                        ' Multiple runs always overwrite the target, with no setting checked.
                        Case "Mehrfachlauf"
                            ' Kill and File.Delete both remove the old target, so FileCopy writes
                            ' a fresh copy rather than failing on an existing file.
                            If File.Exists(sourceFileName) Then Kill(sourceFileName)
                            FileCopy(PartProgramName, sourceFileName)
                        Case "Palettenlauf"
                            If APPSetting.UebergebenImPalettenlauf Then
                                Dim varFn As String = ""
                                ' The pallet target gets an underscore before the extension, e.g.
                                ' "C:\Default\Teil1_.val". The source is the same-named companion
                                ' beside the part program, e.g. "D:\Progs\Teil1.val".
                                varFn = PartProgramDefaultPath & Path.GetFileNameWithoutExtension(sourceFileName) & "_." & Extention
                                Dim PPSourceFileName As String = Path.GetDirectoryName(PartProgramName)
                                ' GetDirectoryName returns no trailing backslash except for a
                                ' drive root such as "C:\"; this check avoids a doubled separator.
                                If Strings.Right(PPSourceFileName, 1) <> "\" Then PPSourceFileName = PPSourceFileName & "\"
                                PPSourceFileName = PPSourceFileName & Path.GetFileNameWithoutExtension(PartProgramName) & "." & Extention
                                ' The old underscore file is removed even when no companion source
                                ' exists to replace it.
                                If File.Exists(varFn) Then
                                    Kill(varFn)
                                End If
                                If File.Exists(PPSourceFileName) Then FileCopy(PPSourceFileName, varFn)

                            End If
                    End Select
                Else
                    Return False
                End If
            End If

            ' Reached when the names match, when the run type is unknown, or when the copy
            ' finished.
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Kopiert die im PP eigerichteten Dateien in das Bereitstellungsverzeichnis
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ProgrammKopieBereitstellen(sourceRoutine As String)
        ' Compared with the result of IsDirectory further down, so that branch runs when
        ' IsDirectory returns True.
        Dim indicateException = True
        ' The name of this method, used only as the caption of the access-denied message box.
        Dim curMethodName = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            CloseForm(FrmContext)

            ' Cleared first and set again only at the very end. After any exception
            ' ProgrammUhrsprung stays empty and ProgrammVerzeichnis keeps its old value, which
            ' tells callers the copy did not finish.
            ProgrammUhrsprung = ""

            '--- Die Variable "RoutineSourcePath" wird zur Ermittlung der MiniRoutinen-XML benötigt.
            '--- Auf diese wird in der Klasse "Arbeitsausführung.vb" zugegriffen.
            '--- Vorab wird auch noch das entsprechende CFG einer geladenen Routine eingelesen,
            '--- in dem sich auch die "QdasData.xml" Angaben befinden.

            Dim defaultFolder = APPSetting.ProgrammDefaultPath
            Dim routineName = Path.GetFileNameWithoutExtension(sourceRoutine)
            ' For example, default folder "C:\Default\" and source "D:\Progs\Teil1.prg" give
            ' "C:\Default\Teil1.PRG". Plain string joining is used here, so the default path must
            ' end with a backslash.
            Dim ProgrammVerzeichnisV As String = $"{defaultFolder}{routineName}.PRG"
            Dim showCfg = CfgDateiLesen(Path.ChangeExtension(sourceRoutine, ".cfg"))

            Dim miniSourceFile As String, miniTargetFile As String

            ' Stored for the class that later reads the MiniRoutines XML beside the original
            ' routine.
            RoutineSourcePath = Path.GetDirectoryName(sourceRoutine)

            ' When the routine already lives at its target path, the PRG and its MiniRoutines and
            ' QdasData files are not copied, since source and target would be the same file. The
            ' comparison ignores case.
            If Not sourceRoutine.Equals(ProgrammVerzeichnisV, StringComparison.InvariantCultureIgnoreCase) Then

                File.Copy(sourceRoutine, ProgrammVerzeichnisV, True)
                '--- "MiniRoutines.XML"
                miniSourceFile = $"{Path.Combine(RoutineSourcePath, routineName)}.MiniRoutines.xml"
                ' ChangeExtension swaps only ".PRG". For example, "C:\Default\Teil1.PRG" becomes
                ' "C:\Default\Teil1.MiniRoutines.xml", which matches the source naming.
                miniTargetFile = Path.ChangeExtension(ProgrammVerzeichnisV, ".MiniRoutines.xml")

                If File.Exists(miniSourceFile) Then File.Copy(miniSourceFile, miniTargetFile, True)

                '--- "QdasData.XML"
                miniSourceFile = $"{Path.Combine(RoutineSourcePath, routineName)}.QdasData.xml"
                miniTargetFile = Path.ChangeExtension(ProgrammVerzeichnisV, ".QdasData.xml")

                If File.Exists(miniSourceFile) Then
                    File.Copy(miniSourceFile, miniTargetFile, True)
                    ' The copied QdasData file gets the PartData/K1802 entry set to the target PRG
                    ' path, so it points at the copy and not at the source.
                    XmlChangeValue(miniTargetFile, "PartData", "K1802", ProgrammVerzeichnisV)

                End If

            End If

            Dim SourceDateiCad = Path.ChangeExtension(sourceRoutine, ".CAD")
            Dim TargetDateiCAD = Path.ChangeExtension(ProgrammVerzeichnisV, ".CAD")

            ' The CAD file is copied whatever the run type, and also when the PRG itself was not
            ' copied. Only an identical source and target path prevents the copy.
            If File.Exists(SourceDateiCad) AndAlso Not TargetDateiCAD.Equals(SourceDateiCad, StringComparison.InvariantCultureIgnoreCase) Then File.Copy(SourceDateiCad, TargetDateiCAD, True)

            '--- "CE_CFG" kopieren
            Select Case APPSetting.Lauftyp '"{"Einfachlauf", "Mehrfachlauf", "Palettenlauf"}
                Case "Einfachlauf"

                    ' In a single run the cfg, val and ce_cfg companions go along only when
                    ' handover is enabled. Each file is copied only when it exists and has a path
                    ' different from its target.
                    If APPSetting.UebergebenImEinzelllauf Then   '--- Einzellaufkompatiblilität
                        For Each dateiEndung As String In {".cfg", ".val", ".ce_cfg"}
                            SourceDateiCad = Path.ChangeExtension(sourceRoutine, dateiEndung)
                            TargetDateiCAD = Path.ChangeExtension(ProgrammVerzeichnisV, dateiEndung)

                            If File.Exists(SourceDateiCad) AndAlso Not TargetDateiCAD.Equals(SourceDateiCad, StringComparison.InvariantCultureIgnoreCase) Then File.Copy(SourceDateiCad, TargetDateiCAD, True)

                        Next

                    End If

                ' Multiple runs always copy ce_cfg, with no setting checked. The val file is
                ' copied per run with the run number in the name, for example
                ' "C:\Default\Teil1_3.val" for AktuellerLauf 3.
                Case "Mehrfachlauf"
                    SourceDateiCad = Path.ChangeExtension(sourceRoutine, ".ce_cfg")
                    TargetDateiCAD = Path.ChangeExtension(ProgrammVerzeichnisV, ".ce_cfg")

                    If File.Exists(SourceDateiCad) AndAlso Not TargetDateiCAD.Equals(SourceDateiCad, StringComparison.InvariantCultureIgnoreCase) Then File.Copy(SourceDateiCad, TargetDateiCAD, True)

                    SourceDateiCad = Path.ChangeExtension(sourceRoutine, ".val")
                    TargetDateiCAD = $"{Path.Combine(defaultFolder, routineName)}_{AktuellerLauf}.val"
                    ' Because of the run suffix, the target never equals the source name, so no
                    ' equality check is made here.
                    If File.Exists(SourceDateiCad) Then File.Copy(SourceDateiCad, TargetDateiCAD, True)

                Case "Palettenlauf"
                    ' Same rule as the single run, controlled by the pallet-run handover setting.
                    If APPSetting.UebergebenImPalettenlauf Then    '--- Einzellaufkompatiblilität
                        For Each dateiEndung As String In {".cfg", ".val", ".ce_cfg"}
                            SourceDateiCad = Path.ChangeExtension(sourceRoutine, dateiEndung)
                            TargetDateiCAD = Path.ChangeExtension(ProgrammVerzeichnisV, dateiEndung)
                            If File.Exists(SourceDateiCad) AndAlso Not TargetDateiCAD.Equals(SourceDateiCad, StringComparison.InvariantCultureIgnoreCase) Then File.Copy(SourceDateiCad, TargetDateiCAD, True)

                        Next

                    End If
            End Select

            ' Extra items are copied only when they were collected for this exact routine. Equals
            ' here is ordinal and case-sensitive. A ForRoutine of Nothing makes the ?. expression
            ' Nothing, which AndAlso treats as False.
            If ExtraFiles IsNot Nothing AndAlso ExtraFiles.ForRoutine?.Equals(sourceRoutine) Then

                For Each whatIsThere In ExtraFiles.Items

                    If IsDirectory(whatIsThere.Path) = indicateException Then

                        If Directory.Exists(whatIsThere.Path) Then

                            ' Only the last name of the folder is kept. For example,
                            ' "D:\Data\Fixtures" is copied to "C:\Default\Fixtures", and existing
                            ' files are overwritten.
                            Dim targetDir = Path.Combine(defaultFolder, Path.GetFileName(whatIsThere.Path))
                            My.Computer.FileSystem.CopyDirectory(whatIsThere.Path, targetDir, True)

                        End If

                    Else

                        If File.Exists(whatIsThere.Path) Then

                            ' Single files also land directly in the default folder under their
                            ' own name. Items that no longer exist are skipped without an error.
                            Dim targetFile = Path.Combine(defaultFolder, Path.GetFileName(whatIsThere.Path))
                            File.Copy(whatIsThere.Path, targetFile, True)

                        End If

                    End If

                Next

            End If

            ' Both values are set only after every copy succeeded, so later steps run the copied
            ' routine and still know where it came from.
            ProgrammUhrsprung = sourceRoutine
            ProgrammVerzeichnis = ProgrammVerzeichnisV

        Catch ex As UnauthorizedAccessException
            ' A missing access right is shown directly to the user in a topmost message box. All
            ' other errors are only logged.
            MessageBox.Show(New Form() With {.TopMost = True}, ex.Message, curMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Schreiben von einträgen im Log (PP.log)
    ''' </summary>
    ''' <param name="curInfo">Info was geschrieben werden soll</param>
    ''' <remarks></remarks>
    Private Sub LogProgrammSchreiben(curInfo As String)
        Try
            '--- Daten für eine Log-Datei
            If APPSetting.LogDateiSchreiben Then

                ' The user name is padded to 20 characters, so the text after it starts in the
                ' same column for each user.
                Dim userName = BenutzerName.PadRight(20)
                ' The extra spaces in the Cases below bring the text after StartArt to column 18
                ' for the first four start types. For example, "Manual-Filestart" is 16 characters
                ' plus 2 spaces, and "Barcode Reader" is 14 characters plus 4. An unknown StartArt
                ' writes only date, time and StartArt.
                Dim EintragLog As String = Today & "  " & TimeOfDay & "  " & StartArt

                Select Case StartArt
                    Case "Manual-Filestart"
                        EintragLog &= "  " & userName & curInfo & " (" & PcDmisVersion & ")"
                    Case "Barcode Reader"
                        EintragLog &= "    " & userName & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Singles"
                        EintragLog &= "    " & userName & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Multiple"
                        EintragLog &= "   " & userName & curInfo & " (" & PcDmisVersion & ")"
                    Case "Manual-Pallet"
                        EintragLog &= "   " & userName & curInfo & " (" & PcDmisVersion & ")"
                End Select

                ' FileOpen in Append mode creates PP.log when it does not exist yet. FreeFile
                ' supplies an unused file number, and FileClose releases it so the next entry can
                ' open the file again.
                Dim datei As Integer = FreeFile()
                FileOpen(datei, APPSetting.FolderAlleUserEinstellungen & "PP.log", OpenMode.Append)
                PrintLine(datei, EintragLog)
                FileClose(datei)

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


End Class
