Partial Module mdlPfadErmitteln

    Sub ProgrammPfadBestandsteileErmitteln()
        ' Frame 0 is this method, so Error_PRC holds its own name for the debug log in the
        ' handler.
        Dim Error_PRC As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            'Code Start
            Dim Temp_PfadTeil(4) As String
            ' Slots 0 to 3 hold the four configured name parts; slot 4 stays empty, so a Name
            ' value of 4 selects an empty part.
            Temp_PfadTeil(0) = Lng.Einstellungen(24)
            Temp_PfadTeil(1) = Lng.Einstellungen(25)
            Temp_PfadTeil(2) = Lng.Einstellungen(26)
            Temp_PfadTeil(3) = Lng.Einstellungen(27)
            Temp_PfadTeil(4) = ""
            ' Name_1 indexes the full list. Each later Name value indexes only the parts still
            ' left after earlier picks are removed. An index outside 0 to 4 throws and reaches the
            ' handler.
            APPSetting.PfadTeil_1 = Temp_PfadTeil(APPSetting.Name_1)
            Dim iz As Integer = 0
            For i = 0 To Temp_PfadTeil.Length - 1
                ' The loop compacts the list in place and drops every entry with the picked text,
                ' duplicates included. An empty pick removes nothing. Example: A,B,C,D,"" with
                ' Name_1=1 gives PfadTeil_1=B and A,C,D,"","".
                If APPSetting.PfadTeil_1 <> Temp_PfadTeil(i) Or APPSetting.PfadTeil_1 = "" Then
                    Temp_PfadTeil(iz) = Temp_PfadTeil(i)
                    iz = iz + 1
                End If
            Next

            ' Continuing the example, Name_2=0 picks A and leaves C,D,"","","".
            APPSetting.PfadTeil_2 = Temp_PfadTeil(APPSetting.Name_2)
            iz = 0
            For i = 0 To Temp_PfadTeil.Length - 1
                If APPSetting.PfadTeil_2 <> Temp_PfadTeil(i) Or APPSetting.PfadTeil_2 = "" Then
                    Temp_PfadTeil(iz) = Temp_PfadTeil(i)
                    iz = iz + 1
                End If
            Next

            APPSetting.PfadTeil_3 = Temp_PfadTeil(APPSetting.Name_3)
            iz = 0
            For i = 0 To Temp_PfadTeil.Length - 1
                If APPSetting.PfadTeil_3 <> Temp_PfadTeil(i) Or APPSetting.PfadTeil_3 = "" Then
                    Temp_PfadTeil(iz) = Temp_PfadTeil(i)
                    iz = iz + 1
                End If
            Next

            APPSetting.PfadTeil_4 = Temp_PfadTeil(APPSetting.Name_4)
            'Code Ende
        Catch ex As Exception
            ' Any failure resets all four choices to 0 and saves them, so the next start reads a
            ' valid order.
            APPSetting.Name_1 = 0
            APPSetting.Name_2 = 0
            APPSetting.Name_3 = 0
            APPSetting.Name_4 = 0

            SubKey = "\Settings\"
            SaveSetting(MainKey, SubKey, "Name_1", CStr(APPSetting.Name_1))
            SaveSetting(MainKey, SubKey, "Name_2", CStr(APPSetting.Name_2))
            SaveSetting(MainKey, SubKey, "Name_3", CStr(APPSetting.Name_3))
            SaveSetting(MainKey, SubKey, "Name_4", CStr(APPSetting.Name_4))
            If DebugMode = True Then WriteLogFile(("PRC: " & Error_PRC) & "; Detection = ERROR", "ProgrammPfadBestandsteileErmitteln")
            WriteError(ex.StackTrace, True, False)
            Application.Exit()
        End Try
    End Sub

End Module
