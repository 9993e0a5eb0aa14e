Module mdlPfadErmitteln

    ''' <summary>
    ''' Ermittelt den Verwendungszweck der Programm-Pfad Bestandteile
    ''' Die Verwendungszwecke werden gegeneinander abgestimmt, um zu vermeiden, 
    ''' dass ein Verzeichnis für mehrere Zwecke verwendet wird
    ''' </summary>
    Public Sub ProgrammPfadBestandsteileErmitteln()

        Dim SName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim TempArray(4) As String

            TempArray(0) = Lng.Einstellungen(24) 'RTF-Ordner
            TempArray(1) = Lng.Einstellungen(25) 'Sprach-Ordner
            TempArray(2) = Lng.Einstellungen(26) 'Maßprogramm-Ordner
            TempArray(3) = Lng.Einstellungen(27) 'Prüfplanbezeichnungs-Ordner
            ' Fifth slot: an empty path part that can be chosen at any level.
            TempArray(4) = ""

            ' Name_1 to Name_4 index the list left after earlier picks, not the original order.
            ' Example: Name_1=1 takes the language folder, so index 1 then means the
            ' measuring-program folder.
            APPSetting.PfadTeil_1 = TempArray(APPSetting.Name_1)

            Dim Z1 As Integer = 0
            ' Drop the chosen entry by shifting the others left, so it cannot be picked twice. An
            ' empty pick removes nothing.
            For i% = 0 To TempArray.Length - 1

                'Prüfen, ob gleiche Bezeichnungen in der Liste sind
                If APPSetting.PfadTeil_1 <> TempArray(i%) Or APPSetting.PfadTeil_1 = "" Then

                    'In eigenem Array definieren
                    TempArray(Z1) = TempArray(i%)
                    Z1 += 1
                End If
            Next


            APPSetting.PfadTeil_2 = TempArray(APPSetting.Name_2)
            Z1 = 0
            For i% = 0 To TempArray.Length - 1

                'Prüfen, ob gleiche Bezeichnungen in der Liste sind
                If APPSetting.PfadTeil_2 <> TempArray(i%) Or APPSetting.PfadTeil_2 = "" Then

                    'In eigenem Array definieren
                    TempArray(Z1) = TempArray(i%)
                    Z1 += 1
                End If
            Next


            APPSetting.PfadTeil_3 = TempArray(APPSetting.Name_3)
            Z1 = 0
            For i% = 0 To TempArray.Length - 1

                'Prüfen, ob gleiche Bezeichnungen in der Liste sind
                If APPSetting.PfadTeil_3 <> TempArray(i%) Or APPSetting.PfadTeil_3 = "" Then

                    'In eigenem Array definieren
                    TempArray(Z1) = TempArray(i%)
                    Z1 += 1
                End If
            Next


            APPSetting.PfadTeil_4 = TempArray(APPSetting.Name_4)
        Catch ex As Exception

            ' Any index outside 0 to 4 ends up here. All zeros is a valid order: reports,
            ' languages, programs, names.
            APPSetting.Name_1 = 0
            APPSetting.Name_2 = 0
            APPSetting.Name_3 = 0
            APPSetting.Name_4 = 0

            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "Name_1", CStr(APPSetting.Name_1))
            SaveSetting(MainKey, SubKey, "Name_2", CStr(APPSetting.Name_2))
            SaveSetting(MainKey, SubKey, "Name_3", CStr(APPSetting.Name_3))
            SaveSetting(MainKey, SubKey, "Name_4", CStr(APPSetting.Name_4))

            If DebugMode Then WriteLogFile($"PRC: {SName}; Detection = ERROR", "ProgrammPfadBestandsteileErmitteln")
            WriteError(ex.StackTrace, True, False)
            Application.Exit()
        End Try

    End Sub

End Module
