''' <summary>
''' Shows the application's message boxes and yes/no questions, taking each text from the localized
''' table Lng.KommentareFuerMSGBOX (and Lng.InfoUeber) by index, and sometimes joining it with a
''' barcode, path or name passed in by the caller. Each routine runs inside Try/Catch and passes any
''' exception's stack trace to WriteError, so no exception leaves this module. Some routines also
''' set shared flags (MRNotFound, ParameterFehlen). Others move keyboard focus back to
''' FrmHaupt.tbxBarkodeStart when APPSetting.StartMitBarCodeActiv is on. The question functions
''' return the DialogResult to the caller as a Boolean or an Integer, and TextInformationen copies
''' status texts from Lng into shared fields that other code reads.
''' </summary>
Module MdlMessages

    ''' <summary>
    ''' Untyped (Object) field shared by InfoListeSpeichern, InfoListeListeSpeichern,
    ''' AbfrageSollProgrammGeschlossenWerden and InfoAnzahlDerVersaetzeWurdeGeaendert; it holds the
    ''' DialogResult of whichever of those dialogs ran last, so each call overwrites it.
    ''' </summary>
    Dim Abfrage
    ''' <summary>
    ''' Built once when the module is initialized, so a later change to AppVersion or the product
    ''' name does not reach the captions that use this field.
    ''' </summary>
    ReadOnly AppNameAndVersion As String = $"{Application.ProductName} {AppVersion}"

    Sub InfoProgrammFuerBarCodeNichtEingerichtet(usedBc As String)
        Try
            With Lng
                Dim strBarcode As String = String.Empty
                ' In VB a Nothing string compares equal to "", so both Nothing and "" skip this
                ' part; strBarcode then stays empty and the text is entry 1 followed by a lone
                ' space before the line break.
                If usedBc <> "" Then
                    ' Replace swaps every literal "{0}" and leaves other braces alone, unlike
                    ' String.Format; with usedBc = "A12" the placeholder simply becomes A12.
                    strBarcode = .KommentareFuerMSGBOX(105).Replace("{0}", usedBc)
                End If
                MessageBox.Show(.KommentareFuerMSGBOX(1) & " " & strBarcode & vbLf & .KommentareFuerMSGBOX(2), .KommentareFuerMSGBOX(3), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                ' MessageBox.Show blocks until the user closes the box, so focus returns to the
                ' start text box only after the warning has been acknowledged.
                If APPSetting.StartMitBarCodeActiv = True Then
                    FrmHaupt.tbxBarkodeStart.Focus()
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub StartCodeNotAssigned(barcode As String)
        Try
            ' The barcode is wrapped in angle brackets before insertion, so "X7" appears as <X7>
            ' and an empty barcode shows as <>.
            Dim msg As String = Lng.KommentareFuerMSGBOX(115).Replace("{0}", $"<{barcode}>")
            MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoListeFuerBarCodeNichtEingerichtet(Optional bc As String = Nothing)
        Try
            ' Only Nothing selects the short form; an empty string goes to the other branch and
            ' prints <> between the two texts.
            If bc Is Nothing Then
                ' DefaultDesktopOnly shows the box on the default desktop without an owner window,
                ' so it is not tied to FrmHaupt.
                MessageBox.Show(Lng.KommentareFuerMSGBOX(75) & vbLf & Lng.KommentareFuerMSGBOX(76), Lng.KommentareFuerMSGBOX(77), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Else
                MessageBox.Show(Lng.KommentareFuerMSGBOX(75) & " <" & bc & "> " & vbLf & Lng.KommentareFuerMSGBOX(76), Lng.KommentareFuerMSGBOX(77), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If
            If APPSetting.StartMitBarCodeActiv = True Then
                FrmHaupt.tbxBarkodeStart.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoProgrammWurdeGesperrt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(52), Lng.KommentareFuerMSGBOX(51), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            If APPSetting.StartMitBarCodeActiv = True Then
                FrmHaupt.tbxBarkodeStart.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoListeWurdeGesperrt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(104), Lng.KommentareFuerMSGBOX(103), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            If APPSetting.StartMitBarCodeActiv = True Then
                FrmHaupt.tbxBarkodeStart.Focus()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoEinstellungenImGespaertenZustand()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(4), Lng.KommentareFuerMSGBOX(5), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Text and caption are fixed English literals, not taken from Lng, so this warning looks the
    ''' same in every language.
    ''' </summary>
    Sub InfoPCDMISNichtAktiv()
        Try
            MessageBox.Show("PC-DMIS has to be started !!!", "PC-DMIS not running !", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoProgrammNichtGefunden(sFile As String)
        Try
            ' The flag is set before the box is built or shown, so it is already true even if
            ' showing the message then fails.
            MRNotFound = True
            ' The file path comes first, then a blank line (two vbNewLine), then entries 8 and 9
            ' joined by one space.
            Dim msg As String = $"{sFile & vbNewLine & vbNewLine}{Lng.KommentareFuerMSGBOX(8)} {Lng.KommentareFuerMSGBOX(9)}"
            MessageBox.Show(msg, Lng.KommentareFuerMSGBOX(10), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoNochKeinProgrammEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(11), Lng.KommentareFuerMSGBOX(12), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoNochKeineListeEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(66), Lng.KommentareFuerMSGBOX(65), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoPasswortWiederhollungStimmtNicht()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(13), Lng.KommentareFuerMSGBOX(14), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoPasswortFalsch()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(14), Lng.KommentareFuerMSGBOX(14), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoKonfigurationFehlerhaftOderProgrammeNichtEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(15), Lng.KommentareFuerMSGBOX(16), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoKeineProgrammeImVerzeichnis()
        Try
            ' Reads the currently selected folder from FrmHaupt.Ordnerauswahl and adds a
            ' backslash, so that dialog must already hold the searched folder when this is called.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(17) & FrmHaupt.Ordnerauswahl.SelectedPath & "\" & vbLf & Lng.KommentareFuerMSGBOX(18), Lng.KommentareFuerMSGBOX(19), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoLizenzPasstNicht()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(20) & vbLf & Lng.KommentareFuerMSGBOX(21), Lng.KommentareFuerMSGBOX(22), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub CodeSchonVorhanden(ii As Integer)
        Try
            ' & binds more loosely than +, so ii + 1 is computed first: the zero-based index ii =
            ' 0 is shown as 1, ii = 4 as 5.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(23) & ii + 1 & " " & Lng.KommentareFuerMSGBOX(24) & vbLf & Lng.KommentareFuerMSGBOX(25), Lng.KommentareFuerMSGBOX(26), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoLaengeUeberschritten()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(47) & vbLf, Lng.KommentareFuerMSGBOX(48), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks whether to save the named tab, whose name is shown upper-cased; Enter defaults to No
    ''' (Button2), and only a Yes answer returns True.
    ''' </summary>
    Function InfoListeSpeichern(NameRegisterKarte As String) As Boolean
        Try
            Abfrage = MessageBox.Show(NameRegisterKarte.ToUpper & vbNewLine & vbNewLine & Lng.KommentareFuerMSGBOX(27) & vbNewLine & Lng.KommentareFuerMSGBOX(28), Lng.KommentareFuerMSGBOX(29), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Select Case Abfrage
                Case Abfrage.Yes
                    Return True
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ' After an exception control falls through to the final Return False.
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same question pattern with entries 67 to 69; only Yes and No are matched, and when an
    ''' exception occurs no Return runs, so the function yields the Boolean default False.
    ''' </summary>
    Function InfoListeListeSpeichern(NameRegisterKarte As String) As Boolean
        Try
            Abfrage = MessageBox.Show(NameRegisterKarte.ToUpper & vbNewLine & vbNewLine & Lng.KommentareFuerMSGBOX(67) & vbNewLine & Lng.KommentareFuerMSGBOX(68), Lng.KommentareFuerMSGBOX(69), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Select Case Abfrage
                Case Abfrage.Yes
                    Return True
                Case Abfrage.No
                    Return False
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    ''' <summary>
    ''' The parameter is untyped, so &amp; turns whatever is passed into text; a value of 5 gives
    ''' entry 70, a space, 5, a space, entry 71.
    ''' </summary>
    Sub InfoLizenzLaeuftAb(VerbliebeneTage)
        Try
            MessageBox.Show((Lng.KommentareFuerMSGBOX(70) & " ") & VerbliebeneTage & " " & Lng.KommentareFuerMSGBOX(71), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoLizenzAbgelaufen()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(30) & vbLf & Lng.KommentareFuerMSGBOX(31), Lng.KommentareFuerMSGBOX(32), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub LizenzAnfrageStartInfoErzeugt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(33), Lng.KommentareFuerMSGBOX(34), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies about-box and status texts from Lng into shared fields; those fields keep the text
    ''' from the time of this call, so it must run again after Lng changes for them to follow.
    ''' </summary>
    Sub TextInformationen()
        Try
            With Lng
                ' InfoUeber indices 19 to 21 and 22 to 24 form two blocks of three lines,
                ' separated by one empty line from the doubled vbLf.
                InfoUeberAPP = .InfoUeber(19) & vbLf & .InfoUeber(20) & vbLf & .InfoUeber(21) & vbLf & vbLf & .InfoUeber(22) & vbLf & .InfoUeber(23) & vbLf & .InfoUeber(24)
                WartenAufMessauftrag = .KommentareFuerMSGBOX(43)
                MessauftragErgfolgreich = .KommentareFuerMSGBOX(44)
                MessauftragWirdAusgefuehrt = .KommentareFuerMSGBOX(45)
                MessauftragWurdeUnterbrochen = .KommentareFuerMSGBOX(46)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the raw DialogResult as an Integer: Yes gives 6 and No gives 7. If an exception
    ''' occurs nothing is returned, so the caller gets 0. Enter defaults to Yes (Button1).
    ''' </summary>
    Function AbfrageSollProgrammGeschlossenWerden() As Integer
        Try
            Abfrage = MessageBox.Show(Lng.KommentareFuerMSGBOX(49), Lng.KommentareFuerMSGBOX(50), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            Return CInt(Abfrage)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    Sub NochKeinProgrammOffen()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(53), Lng.KommentareFuerMSGBOX(54), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub NochKeinProgrammAusgewaehlt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(55), Lng.KommentareFuerMSGBOX(56), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The file name appears on its own line below entry 57.
    ''' </summary>
    Sub InfoDateiWurdeGeloescht(FileName As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(57) & vbCrLf & FileName, Lng.KommentareFuerMSGBOX(58), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks before removing the configuration named by routine, which is inserted at {0}; Enter
    ''' defaults to No, and after an exception the function yields the default False.
    ''' </summary>
    Function RemoveConfig(routine As String) As Boolean
        Try
            Dim msg As String = Lng.KommentareFuerMSGBOX(113).Replace("{0}", routine)
            Dim dr As DialogResult = MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            ' Only an explicit Yes counts as consent; No returns False.
            Return dr = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    Sub InfoConfigRemoved(routine As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(114).Replace("{0}", routine), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub ModeManIsMissing()
        Try
            ' ModeManIsMissing, AlnBeforeDccNeeded and ModeDccIsMissing share entry 78 as the
            ' first paragraph and differ only in the second (79, 80 or 81).
            Dim msg As String = $"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(79)}"
            MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' Set only after the user closes the box; if building or showing the message throws,
            ' ParameterFehlen keeps its previous value.
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub AlnBeforeDccNeeded()
        Try
            Dim msg As String = $"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(80)}"
            MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' Same rule as in ModeManIsMissing: the flag is set only once the box has been closed.
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub ModeDccIsMissing()
        Try
            Dim msg As String = $"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(81)}"
            MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' Same rule again: the flag is raised after the error box has been shown and
            ' dismissed.
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoAusrichtungExistiertNichtMehr(AlnID As String)
        Try
            ' The alignment ID is placed on its own line under entry 89.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(89) & vbLf & AlnID, Lng.KommentareFuerMSGBOX(90), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoDateiWurdeErzeugt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(59), Lng.KommentareFuerMSGBOX(60), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Function InfoAnzahlDerVersaetzeWurdeGeaendert() As Integer
        Try
            Abfrage = MessageBox.Show(Lng.KommentareFuerMSGBOX(61), Lng.KommentareFuerMSGBOX(62), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' Same mapping as AbfrageSollProgrammGeschlossenWerden: 6 for Yes, 7 for No, 0 after
            ' an exception; Enter defaults to Yes.
            Return CInt(Abfrage)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

    Sub InfoBildZuGross()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(63), Lng.KommentareFuerMSGBOX(64), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoPathDoesntExist(path As String, UsedByFunction As String)
        Try
            ' The calling function's name and the path are each shown in angle brackets on their
            ' own lines; + acts as string concatenation here because every operand is a String.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(86) + ": <" + UsedByFunction + ">" + vbCrLf + Lng.KommentareFuerMSGBOX(87) + ": <" + path + ">" + vbCrLf + vbCrLf + Lng.KommentareFuerMSGBOX(88), Lng.KommentareFuerMSGBOX(85), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoMethodeExistiertNichtInDerAddOnDLL(Method As String, AcsessPoint As String)
        Try
            ' The method name serves both as the last line of the text and as the caption, and
            ' AcsessPoint and Method each follow an entry and an equals sign.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(91) & Environment.NewLine & Lng.KommentareFuerMSGBOX(92) & "=" & AcsessPoint & vbNewLine & Lng.KommentareFuerMSGBOX(93) & "=" & Method, Method, MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoPfadExistiertNicht(path As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(98) + vbNewLine + "<" + path + ">" + vbNewLine + Lng.KommentareFuerMSGBOX(99), Lng.KommentareFuerMSGBOX(85), MessageBoxButtons.OK, MessageBoxIcon.Stop, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only whether path is passed matters: any non-Nothing value, even "", adds entry 108 on a new
    ''' line, and the path text itself is not shown.
    ''' </summary>
    Function WantToRemoveImage(Optional path As String = Nothing) As Boolean
        Try
            Dim msg As String = Lng.KommentareFuerMSGBOX(106)
            If path IsNot Nothing Then msg += vbCrLf & Lng.KommentareFuerMSGBOX(108)
            Dim dr As DialogResult = MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Return dr = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached only after an exception, so a failure counts as No.
        Return False
    End Function

    Function WantToReplaceImage() As Boolean
        Try
            ' Enter defaults to No; only an explicit Yes returns True.
            Dim dr As DialogResult = MessageBox.Show(Lng.KommentareFuerMSGBOX(107), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Return dr = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Function MsgChangeSettingsTarget(s As String) As Boolean
        Try
            ' s replaces {0} in entry 109, and entry 112 follows on a new line; e.g. s = "Local"
            ' gives entry 109 with Local inserted, a line break, then entry 112.
            Dim msg As String = Lng.KommentareFuerMSGBOX(109).Replace("{0}", s) & vbCrLf & Lng.KommentareFuerMSGBOX(112)
            Dim dr As DialogResult = MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Return dr = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function
    Function RemoveListsPath() As Boolean
        Try
            Dim msg As String = Lng.KommentareFuerMSGBOX(35)
            ' Enter defaults to No, and an exception falls through to Return False.
            Dim dr As DialogResult = MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            Return dr = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Sub NotMultiPalletFile()
        Try
            ' An error box with OK only and the application name as caption; unlike most boxes
            ' here it passes no default-desktop option.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(35), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    Sub PalletsCountExceeded()
        Try
            ' Here {0} stands for a line break: each {0} in entry 36 becomes Environment.NewLine,
            ' splitting the text into lines.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(36).Replace("{0}", Environment.NewLine), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub StartOffsetMissing()
        Try
            ' A plain warning with OK only, captioned with the application name and version.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(116), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Module
