' Saves the currently loaded list for one run type, either into the INI file in the settings
' folder or through SaveSetting, depending on whether the settings path is selectable.
Imports System.IO

Partial Module mdlRegAustausch

    Public Sub SaveLoadedList(runType As String)
        Try
            With APPSetting.GeladeneListe
                Dim AppPath As String = System.IO.Path.Combine(APPSetting.FolderAlleEinstellungen, NameInidatei)
                If APPSetting.APPEinstellungenPfadWaehlbar = True Then
                    ' Run type matching ignores case, so "EINZELLAUF" also matches; an unknown run
                    ' type writes nothing.
                    If runType.Equals("Einzellauf", StringComparison.InvariantCultureIgnoreCase) Then
                        IniWrite("AppSettings", "GeladeneListe.Einzellauf", .Einzellauf, AppPath)
                    ElseIf runType.Equals("Mehrfachlauf", StringComparison.InvariantCultureIgnoreCase) Then
                        ' Only the Liste member of Mehrfachlauf is stored, under a dotted key that
                        ' follows the property path.
                        IniWrite("AppSettings", "GeladeneListe.Mehrfachlauf.Liste", .Mehrfachlauf.Liste, AppPath)
                    ElseIf runType.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then
                        IniWrite("AppSettings", "GeladeneListe.Palettenlauf", .Palettenlauf, AppPath)
                    End If
                Else
                    If runType.Equals("Einzellauf", StringComparison.InvariantCultureIgnoreCase) Then
                        ' These keys match the INI ones, so both stores use the same names.
                        SaveSetting(MainKey, SubKey, "GeladeneListe.Einzellauf", .Einzellauf)
                    ElseIf runType.Equals("Mehrfachlauf", StringComparison.InvariantCultureIgnoreCase) Then
                        SaveSetting(MainKey, SubKey, "GeladeneListe.Mehrfachlauf.Liste", .Mehrfachlauf.Liste)
                    ElseIf runType.Equals("Palettenlauf", StringComparison.InvariantCultureIgnoreCase) Then
                        SaveSetting(MainKey, SubKey, "GeladeneListe.Palettenlauf", .Palettenlauf)
                    End If
                End If
            End With
        Catch ex As Exception
            ' Only the stack trace is logged, and the exception is not rethrown.
            Mdl_ErrorLog.WriteError(ex.StackTrace, True, True)
        End Try
    End Sub

End Module
