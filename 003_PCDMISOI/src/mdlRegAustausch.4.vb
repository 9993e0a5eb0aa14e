' Persists application settings through the Visual Basic SaveSetting registry API, with every
' value written under the section held in the shared SubKey variable and the application name in
' MainKey. One routine stores only the two pallet-run direction values. The other stores the full
' set of paths, picture sizes, window geometry, run options and abort options, and optionally the
' barcode split parameters. Both routines assign SubKey before writing, because it is module-wide
' state that other routines may have pointed at a different section. Failures are reported through
' WriteError rather than rethrown.
Imports Microsoft.Win32
Imports System.Reflection

Partial Module mdlRegAustausch


    ''' <summary>
    ''' Writes only the two direction values, under the same keys the full save uses, so they can be
    ''' stored without rewriting every other setting.
    ''' </summary>
    Public Sub RichtungenPalettenlaufSpeichern()
        Try
            ' SubKey is shared state, so it is reset here; otherwise the values would land in
            ' whichever section was set last.
            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "SpannplatzRichtung", APPSetting.SpannplatzRichtung)
            SaveSetting(MainKey, SubKey, "Reihenrichtung", APPSetting.ReihenRichtung)
        Catch ex As Exception
            ' Any failure is reported with its stack trace and swallowed, so a caller cannot tell
            ' whether either value was written.
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub


    ''' <summary>
    ''' Writes every local setting one key at a time under the Settings section. The writes are not
    ''' atomic: if a call throws partway through, the keys written before it keep their new values
    ''' and the rest keep their old ones.
    ''' </summary>
    Sub LokaleVariableSpeichern()
        ' Frame 0 of a fresh stack trace is the running method, so fncName holds this routine's
        ' name for the debug log entry in the general handler.
        Dim fncName As String = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod().Name
        Try
            ' SubKey must be set before the first SaveSetting call, because every write below
            ' takes its section from it.
            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "PfadPPStarten", PfadPPStarten)
            SaveSetting(MainKey, SubKey, "PfadImportGUIEinzelllauf", PfadImportGUIEinzelllauf)
            SaveSetting(MainKey, SubKey, "PfadImportGUIMehrlauf", PfadImportGUIMehrlauf)
            SaveSetting(MainKey, SubKey, "PfadPalettenlaufStarten", PfadPalettenlaufStarten)
            SaveSetting(MainKey, SubKey, "PfadBildEinzelllauf", PfadBildEinzelllauf)

            ' The picture sizes are stored as separate width and height keys for each run type,
            ' with the dotted key names mirroring the field paths.
            SaveSetting(MainKey, SubKey, "Mehrfachlauf.Breite", PictureSize.Mehrfachlauf.Breite)
            SaveSetting(MainKey, SubKey, "Mehrfachlauf.Hoehe", PictureSize.Mehrfachlauf.Hoehe)
            SaveSetting(MainKey, SubKey, "Einzellauf.Breite", PictureSize.Einzellauf.Breite)
            SaveSetting(MainKey, SubKey, "Einzellauf.Hoehe", PictureSize.Einzellauf.Hoehe)
            SaveSetting(MainKey, SubKey, "Palettenlauf.Breite", PictureSize.Palettenlauf.Breite)
            SaveSetting(MainKey, SubKey, "Palettenlauf.Hoehe", PictureSize.Palettenlauf.Hoehe)

            ' The same two direction keys as in RichtungenPalettenlaufSpeichern are written again
            ' here, so a full save also overwrites them.
            SaveSetting(MainKey, SubKey, "SpannplatzRichtung", APPSetting.SpannplatzRichtung)
            SaveSetting(MainKey, SubKey, "ProgrammeFilternNach", APPSetting.ProgrammeFilternNach)
            SaveSetting(MainKey, SubKey, "Reihenrichtung", APPSetting.ReihenRichtung)
            SaveSetting(MainKey, SubKey, "SpannplatzRichtungAnzahlDerVersaetze", APPSetting.SpannplatzRichtungAnzahlDerVersaetze)
            SaveSetting(MainKey, SubKey, "ReihenrichtungAnzahlDerVersaetze", APPSetting.ReihenRichtungAnzahlDerVersaetze)
            SaveSetting(MainKey, SubKey, "SpannplatzRichtungOffset", APPSetting.SpannplatzRichtungOffset)
            SaveSetting(MainKey, SubKey, "ReihenrichtungOffset", APPSetting.ReihenRichtungOffset)
            SaveSetting(MainKey, SubKey, "AktuellerLaufPalette", APPSetting.AktuellerLaufPalette)
            SaveSetting(MainKey, SubKey, "StartOffsetX", APPSetting.StartOffsetX)
            SaveSetting(MainKey, SubKey, "StartOffsetY", APPSetting.StartOffsetY)
            SaveSetting(MainKey, SubKey, "StartOffsetZ", APPSetting.StartOffsetZ)
            SaveSetting(MainKey, SubKey, "StartPlatz", APPSetting.StartPlatz)

            SaveSetting(MainKey, SubKey, "SaveCloseProgramOptionEverytime", APPSetting.SaveCloseProgramOptionEverytime)
            SaveSetting(MainKey, SubKey, "ProgrammAmEndeSchliessen", APPSetting.ProgrammAmEndeSchliessen)
            SaveSetting(MainKey, SubKey, "VariableCurRunImPPAktuallisieren", APPSetting.VariableCurRunImPPAktuallisieren)
            SaveSetting(MainKey, SubKey, "KommentarVariableAktuallisieren", APPSetting.KommentarVariableAktuallisieren)

            SaveSetting(MainKey, SubKey, "APP_Width", APPSetting.APP_Width)
            SaveSetting(MainKey, SubKey, "APP_Height", APPSetting.APP_Height)
            ' The stored key name contains spaces and differs from the field name. Only this
            ' string decides where the value is kept, so changing it stores under a new key and
            ' leaves the old value behind.
            SaveSetting(MainKey, SubKey, "Palettenlauf Offsetwert fuer Hochzaechlen", APPSetting.OffsetWertZumHochzaehlen)
            SaveSetting(MainKey, SubKey, "TabRichtungVariablenPalettenlauf", APPSetting.TabRichtungVariablenPalettenlauf)
            SaveSetting(MainKey, SubKey, "APP_WindowState", APPSetting.APP_WindowState)


            ' When the stored window state is 2, left and top are saved as 0 instead of the
            ' current coordinates. In every other state the live APP_Left and APP_Top values are
            ' kept.
            Select Case APPSetting.APP_WindowState
                Case 2
                    SaveSetting(MainKey, SubKey, "APP_Left", 0)
                    SaveSetting(MainKey, SubKey, "APP_Top", 0)
                Case Else
                    SaveSetting(MainKey, SubKey, "APP_Left", APPSetting.APP_Left)
                    SaveSetting(MainKey, SubKey, "APP_Top", APPSetting.APP_Top)
            End Select

            SaveSetting(MainKey, SubKey, "Lauftyp", APPSetting.Lauftyp)
            SaveSetting(MainKey, SubKey, "curSprache", Lng.CurLanguage)
            SaveSetting(MainKey, SubKey, "Listenpfad", Listenpfad)
            ' The key spelling differs from the field name StartMitBarCodeActiv.
            SaveSetting(MainKey, SubKey, "StartMitBareCode", APPSetting.StartMitBarCodeActiv)

            SaveSetting(MainKey, SubKey, "APPEinstellungenPfadWaehlbar", APPSetting.APPEinstellungenPfadWaehlbar)
            SaveSetting(MainKey, SubKey, "MessungMitLokalerProgrammKopie", APPSetting.MessungMitLokalerProgrammKopie)
            ' The value of WarnGrenze is stored under the key WarningLimit.
            SaveSetting(MainKey, SubKey, "WarningLimit", APPSetting.WarnGrenze)
            SaveSetting(MainKey, SubKey, "ShutDownCounter", APPSetting.ShutDownCounter)
            SaveSetting(MainKey, SubKey, "WaitTimeOnStartPCDMIS", APPSetting.WaitTimeOnStartPCDMIS)
            SaveSetting(MainKey, SubKey, "CancelTraceName", APPSetting.CancelTraceName)
            SaveSetting(MainKey, SubKey, "ProgrammDefaultPath", APPSetting.ProgrammDefaultPath)
            SaveSetting(MainKey, SubKey, "RunExternalApplication.AplicationFullName", APPSetting.RunExternalApplication.AplicationFullName)
            SaveSetting(MainKey, SubKey, "RunExternalApplication.Run", APPSetting.RunExternalApplication.Run)
            SaveSetting(MainKey, SubKey, "UebergebenImEinzelllauf", APPSetting.UebergebenImEinzelllauf)
            SaveSetting(MainKey, SubKey, "UebergebenImMehrfachlauf", APPSetting.UebergebenImMehrfachlauf)
            SaveSetting(MainKey, SubKey, "UebergebenImPalettenlauf", APPSetting.UebergebenImPalettenlauf)

            SaveSetting(MainKey, SubKey, "LoadDefaultValuesPallet", APPSetting.LoadDefaultValuesPallet)
            SaveSetting(MainKey, SubKey, "KurzberichtAnzeigen", APPSetting.KurzberichtAnzeigen)
            SaveSetting(MainKey, SubKey, "ProgrammMitDoppelklickStarten", APPSetting.ProgrammMitDoppelklickStarten)
            SaveSetting(MainKey, SubKey, "BarcodeNichtSplitten", APPSetting.BarcodeNichtSplitten)

            SaveSetting(MainKey, SubKey, "StartProgrammNameEinfachlauf", APPSetting.StartProgrammNameEinfachlauf)
            SaveSetting(MainKey, SubKey, "NachEinscannenImmerEinProgrammStartenEinfachlauf", APPSetting.NachEinscannenImmerEinProgrammStartenEinfachlauf)
            SaveSetting(MainKey, SubKey, "StartProgrammNamePalettenlauf", APPSetting.StartProgrammNamePalettenlauf)
            SaveSetting(MainKey, SubKey, "NachEinscannenImmerEinProgrammStartenPalettenlauf", APPSetting.NachEinscannenImmerEinProgrammStartenPalettenlauf)

            SaveSetting(MainKey, SubKey, "ParameterEingabemoeglichkeitBeiPalettenlaufSperren", APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren)
            SaveSetting(MainKey, SubKey, "ShowClampingNumber", APPSetting.ShowClampingNumber)
            SaveSetting(MainKey, SubKey, "ClampingNumSize", APPSetting.ClampingNumSize)
            SaveSetting(MainKey, SubKey, "OriginAfterAbortMulti", APPSetting.OriginAfterAbortMulti)
            SaveSetting(MainKey, SubKey, "OriginAfterAbortPallet", APPSetting.OriginAfterAbortPallet)

            ' Each abort option is stored as its own key, once for multi runs and once for pallet
            ' runs.
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.Restart", APPSetting.AbortOptionsMulti.Restart)
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.NextMR", APPSetting.AbortOptionsMulti.NextMR)
            SaveSetting(MainKey, SubKey, "AbortOptionsMulti.Abort", APPSetting.AbortOptionsMulti.Abort)

            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.Restart", APPSetting.AbortOptionsPallet.Restart)
            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.NextMR", APPSetting.AbortOptionsPallet.NextMR)
            SaveSetting(MainKey, SubKey, "AbortOptionsPallet.Abort", APPSetting.AbortOptionsPallet.Abort)

            SaveSetting(MainKey, SubKey, "IgnoreMsgMoveWristMulti", APPSetting.IgnorePcdMsg.MoveWristMulti)
            SaveSetting(MainKey, SubKey, "IgnoreMsgMoveWristPallet", APPSetting.IgnorePcdMsg.MoveWristPallet)


            ' The barcode split parameters are written only while APPEinstellungenPfadWaehlbar is
            ' False. Otherwise none of their keys are touched, and earlier values stay as they
            ' were.
            If APPSetting.APPEinstellungenPfadWaehlbar = False Then
                With BarcodeSplitParameter
                    ' Each scalar is written only when it is not Nothing, so a missing value
                    ' leaves the earlier registry entry in place instead of clearing it.
                    If Not IsNothing(.MusterType) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.MusterType", .MusterType)
                    If Not IsNothing(.TrennString) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.TrennString", .TrennString)
                    If Not IsNothing(.VariablenAnzahl) Then SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenAnzahl", .VariablenAnzahl)

                    ' One key is written per index, with the index appended to the name. With
                    ' VariablenAnzahl = 3 this gives VariablenIDs_0 to VariablenIDs_2. A count of
                    ' 0 writes nothing, and keys above a smaller new count are not removed. Each
                    ' array needs at least VariablenAnzahl elements, or the index error ends the
                    ' save in the general handler.
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        If Not IsNothing(.VariablenIDs(i)) Then
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenIDs_" & i, .VariablenIDs(i))
                        Else
                            ' An empty string is written for a missing entry, so a value saved
                            ' earlier under the same index is overwritten rather than kept.
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenIDs_" & i, "")
                        End If
                    Next

                    ' The number, length and start arrays below follow the same per-index key
                    ' pattern and empty-string rule as the IDs.
                    For i As Integer = 0 To .VariablenAnzahl - 1
                        If Not IsNothing(.VariablenNummern(i)) Then
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenNummern_" & i, .VariablenNummern(i))
                        Else
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.VariablenNummern_" & i, "")
                        End If
                    Next

                    For i As Integer = 0 To .VariablenAnzahl - 1
                        If Not IsNothing(.AbschnittsLaenge(i)) Then
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittsLaenge_" & i, .AbschnittsLaenge(i))
                        Else
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittsLaenge_" & i, "")
                        End If
                    Next

                    For i As Integer = 0 To .VariablenAnzahl - 1
                        If Not IsNothing(.AbschnittStart(i)) Then
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittStart_" & i, .AbschnittStart(i))
                        Else
                            SaveSetting(MainKey, SubKey, "BarcodeSplitParameter.AbschnittStart_" & i, "")
                        End If
                    Next
                End With
            End If
        Catch ex2 As System.UnauthorizedAccessException
            ' Missing registry write permission is reported with its message only, not the stack
            ' trace, and the debug log entry is skipped.
            WriteError(ex2.Message, True, True)
        Catch ex As Exception
            ' In debug mode, the routine name captured at entry is logged before the error is
            ' reported.
            If DebugMode Then WriteLogFile($"PRC: {fncName}; SaveSetting = fails", NameOf(LokaleVariableSpeichern))
            WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

End Module
