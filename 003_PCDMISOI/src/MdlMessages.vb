Partial Module MdlMessages
    ''' <summary>
    ''' Built once when the module is first used, so the product name and AppVersion are fixed for
    ''' the whole run. Several dialogs use it as their caption instead of a localized title.
    ''' </summary>
    ReadOnly AppNameAndVersion As String = $"{Application.ProductName} {AppVersion}"
    ''' <summary>
    ''' Holds the boxed DialogResult of the last yes/no dialog. Several functions share it, so each
    ''' one reads it back right after its own MessageBox.Show and relies on no other dialog running
    ''' in between.
    ''' </summary>
    Private Abfrage As Object
#Region "Kommentare"
    ''' <summary>
    ''' Warns that a scanned barcode has no program. An empty or Nothing usedBc leaves bct empty,
    ''' because VB compares Nothing as equal to "", so only text 1 and text 2 appear. Otherwise text
    ''' 105 gets the barcode in its {0} slot.
    ''' </summary>
    Sub InfoProgrammFuerBarCodeNichtEingerichtet(usedBc As String)
        Try
            With Lng
                Dim bct As String = String.Empty
                If usedBc <> "" Then bct = .KommentareFuerMSGBOX(105).Replace("{0}", usedBc)
                MessageBox.Show($"{.KommentareFuerMSGBOX(1)} {bct}{vbLf}{.KommentareFuerMSGBOX(2)}", .KommentareFuerMSGBOX(3), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

                ' When barcode start is active, focus goes back to the barcode box on the main
                ' form, so the next scan lands there without a click. Each warning about an
                ' unknown or locked item does this.
                If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.tbxBarkodeStart.Focus()
            End With
        Catch ex As Exception
            ' Every handler in this module only hands the stack trace to WriteError and carries
            ' on. A failed dialog never reaches the caller as an exception.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 1

    ''' <summary>
    ''' The barcode goes into text 115 wrapped in angle brackets, so "ABC" shows as "&lt;ABC&gt;".
    ''' This makes blank or space-padded codes visible to the operator.
    ''' </summary>
    Sub StartCodeNotAssigned(barcode As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(115).Replace("{0}", $"<{barcode}>"), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 115

    Sub InfoListeFuerBarCodeNichtEingerichtet(Optional bc As String = Nothing)
        Try
            ' The branch tests only for Nothing. An empty string goes to the second branch and
            ' shows "<>" between texts 75 and 76.
            Select Case bc Is Nothing
                Case True
                    ' DefaultDesktopOnly shows the box on the active desktop without an owner
                    ' form. This is used by most dialogs here, so they can appear above other
                    ' applications.
                    MessageBox.Show(Lng.KommentareFuerMSGBOX(75) & vbLf & Lng.KommentareFuerMSGBOX(76), Lng.KommentareFuerMSGBOX(77), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
                Case Else
                    MessageBox.Show(Lng.KommentareFuerMSGBOX(75) & " <" & bc & "> " & vbLf & Lng.KommentareFuerMSGBOX(76), Lng.KommentareFuerMSGBOX(77), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End Select
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.tbxBarkodeStart.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 2

    Sub InfoProgrammWurdeGesperrt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(52), Lng.KommentareFuerMSGBOX(51), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.tbxBarkodeStart.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 51

    Sub InfoListeWurdeGesperrt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(104), Lng.KommentareFuerMSGBOX(103), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            If APPSetting.StartMitBarCodeActiv = True Then FrmHaupt.tbxBarkodeStart.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 103-104

    Sub InfoEinstellungenImGespaertenZustand()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(4), Lng.KommentareFuerMSGBOX(5), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 4-5

    Sub InfoPCDMISNichtAktiv()
        Try
            ' The only message with fixed English text. It does not go through the language texts,
            ' so it stays English whatever language is chosen.
            MessageBox.Show("PC-DMIS has to be started !!!", "PC-DMIS not running !", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub InfoProgrammNichtGefunden(sFile As String)
        Try
            ' The MRNotFound flag is set before the dialog, so it is already true even if showing
            ' the message fails and the error is only logged.
            MRNotFound = True
            ' The missing file name comes first, then a blank line, then texts 8 and 9 on one line
            ' joined by a space.
            MessageBox.Show($"{sFile}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(8)} {Lng.KommentareFuerMSGBOX(9)}", Lng.KommentareFuerMSGBOX(10), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 8-10

    Sub InfoNochKeinProgrammEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(11), Lng.KommentareFuerMSGBOX(12), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 11-12

    Sub InfoNochKeineListeEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(66), Lng.KommentareFuerMSGBOX(65), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 65-66

    Sub InfoPasswortWiederhollungStimmtNicht()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(13), Lng.KommentareFuerMSGBOX(14), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 13-14

    Sub InfoPasswortFalsch()
        Try
            ' Text 14 serves as both the message and the caption.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(14), Lng.KommentareFuerMSGBOX(14), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 14

    Sub InfoKonfigurationFehlerhaftOderProgrammeNichtEingerichtet()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(15), Lng.KommentareFuerMSGBOX(16), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 15-16

    Sub InfoKeineProgrammeImVerzeichnis()
        Try
            ' Reads the folder currently chosen in the main form's folder dialog and adds a
            ' trailing backslash. The path therefore reflects whatever SelectedPath holds at call
            ' time.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(17) & FrmHaupt.Ordnerauswahl.SelectedPath & "\" & vbLf & Lng.KommentareFuerMSGBOX(18), Lng.KommentareFuerMSGBOX(19), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 17-19

    Sub InfoLizenzPasstNicht()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(20) & vbLf & Lng.KommentareFuerMSGBOX(21), Lng.KommentareFuerMSGBOX(22), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 20-22

    Sub CodeSchonVorhanden(ii As Integer)
        Try
            ' ii is taken as zero-based and shown one-based. A duplicate found at ii = 0 is
            ' reported as position "1".
            MessageBox.Show(Lng.KommentareFuerMSGBOX(23) & CStr(ii + 1) & " " & Lng.KommentareFuerMSGBOX(24) &
                            vbLf & Lng.KommentareFuerMSGBOX(25), Lng.KommentareFuerMSGBOX(26), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 23-26

    Sub InfoLaengeUeberschritten()
        Try
            ' The trailing line feed only adds an empty line under text 47.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(47) & vbLf, Lng.KommentareFuerMSGBOX(48), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 47-48

    ''' <summary>
    ''' Asks whether to save the list on the given tab, showing the tab name in upper case above
    ''' texts 27 and 28. Button2 makes No the default, so pressing Enter does not save. Returns True
    ''' only for Yes, and False for No or on any error.
    ''' </summary>
    Function InfoListeSpeichern(NameRegisterKarte As String) As Boolean
        Try
            Abfrage = MessageBox.Show($"{NameRegisterKarte.ToUpper}{vbNewLine}{vbNewLine}{Lng.KommentareFuerMSGBOX(27)}{vbNewLine}{Lng.KommentareFuerMSGBOX(28)}", Lng.KommentareFuerMSGBOX(29), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            ' Abfrage is an Object, so this comparison is resolved late-bound against the
            ' DialogResult stored in it.
            If Abfrage = Abfrage.Yes Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function ' 27-29

    ''' <summary>
    ''' Same pattern as InfoListeListeSpeichern's neighbour above, using texts 67 to 69. No is the
    ''' default button.
    ''' </summary>
    Function InfoListeListeSpeichern(NameRegisterKarte As String) As Boolean
        Try
            Abfrage = MessageBox.Show($"{NameRegisterKarte.ToUpper}{vbNewLine}{vbNewLine}{Lng.KommentareFuerMSGBOX(67)}{vbNewLine}{Lng.KommentareFuerMSGBOX(68)}", Lng.KommentareFuerMSGBOX(69), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly)
            ' k starts as False. Any result other than Yes or No, or an exception before the
            ' assignment below, leaves the function returning False.
            Dim k As Boolean

            Select Case Abfrage
                Case Abfrage.Yes
                    k = True
                Case Abfrage.No
                    k = False
            End Select
            InfoListeListeSpeichern = k
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 67-69

    ''' <summary>
    ''' VerbliebeneTage is untyped and is joined into the text as is. For 5 the message reads text
    ''' 70, " 5 ", then text 71.
    ''' </summary>
    Sub InfoLizenzLaeuftAb(VerbliebeneTage)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(70) & " " & VerbliebeneTage & " " & Lng.KommentareFuerMSGBOX(71), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 70-71

    Sub InfoLizenzAbgelaufen()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(30) & vbLf & Lng.KommentareFuerMSGBOX(31), Lng.KommentareFuerMSGBOX(32), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 30-32

    Sub LizenzAnfrageStartInfoErzeugt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(33), Lng.KommentareFuerMSGBOX(34), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 33-34


    ''' <summary>
    ''' Copies the about text and four status strings from the current language texts into shared
    ''' variables. The copies are taken only at the moment of this call, so after a language change
    ''' it must run again, or the old wording stays.
    ''' </summary>
    Sub TextInformationen()
        Try
            With Lng
                ' The about text is built from InfoUeber entries 19 to 24. There is an empty line
                ' between the first three and the last three.
                InfoUeberAPP = .InfoUeber(19) & vbLf & .InfoUeber(20) & vbLf & .InfoUeber(21) & vbLf & vbLf & .InfoUeber(22) & vbLf & .InfoUeber(23) & vbLf & .InfoUeber(24)
                WartenAufMessauftrag = Lng.KommentareFuerMSGBOX(43)
                MessauftragErgfolgreich = Lng.KommentareFuerMSGBOX(44)
                MessauftragWirdAusgefuehrt = Lng.KommentareFuerMSGBOX(45)
                MessauftragWurdeUnterbrochen = Lng.KommentareFuerMSGBOX(46)
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the raw DialogResult as an Integer: 6 for Yes and 7 for No. If the dialog fails, the
    ''' function ends without assignment and returns 0. Unlike most questions here, Yes is the
    ''' default button.
    ''' </summary>
    Function AbfrageSollProgrammGeschlossenWerden() As Integer
        Try
            Abfrage = MessageBox.Show(Lng.KommentareFuerMSGBOX(49), Lng.KommentareFuerMSGBOX(50), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            AbfrageSollProgrammGeschlossenWerden = Abfrage
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 49-50

    Sub NochKeinProgrammOffen()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(53), Lng.KommentareFuerMSGBOX(54), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 53-54

    Sub NochKeinProgrammAusgewaehlt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(55), Lng.KommentareFuerMSGBOX(56), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 55-56

    Sub InfoDateiWurdeGeloescht(FileName As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(57) & vbCrLf & FileName, Lng.KommentareFuerMSGBOX(58), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 57-58

    ''' <summary>
    ''' Asks whether the configuration of the named routine should be removed, with No as the
    ''' default. If the dialog fails, the function ends with no Return and so yields False, which
    ''' counts as "do not remove".
    ''' </summary>
    Function RemoveConfig(routine As String) As Boolean
        Try
            Return MessageBox.Show(Lng.KommentareFuerMSGBOX(113).Replace("{0}", routine), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 113

    Sub InfoConfigRemoved(routine As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(114).Replace("{0}", routine), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 114

    ''' <summary>
    ''' All three parameter warnings share heading text 78 and differ only in the second paragraph:
    ''' 79, 80 or 81. After showing, each sets ParameterFehlen to True.
    ''' </summary>
    Sub ModeManIsMissing()
        Try
            MessageBox.Show($"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(79)}", AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ' The flag is set only after Show returns. An exception while showing skips it, and
            ' the missing parameter is then only logged.
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 78-79

    Sub AlnBeforeDccNeeded()
        Try
            MessageBox.Show($"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(80)}", AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 78-80

    Sub ModeDccIsMissing()
        Try
            MessageBox.Show($"{Lng.KommentareFuerMSGBOX(78)}{vbCrLf}{vbCrLf}{Lng.KommentareFuerMSGBOX(81)}", AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            ParameterFehlen = True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 78-81

    ''' <summary>
    ''' The alignment ID goes on its own line under text 89, so an empty ID leaves a blank last
    ''' line.
    ''' </summary>
    Sub InfoAusrichtungExistiertNichtMehr(AlnID As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(89) & vbLf & AlnID, Lng.KommentareFuerMSGBOX(90), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 89-90

    Sub InfoDateiWurdeErzeugt()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(59), Lng.KommentareFuerMSGBOX(60), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 59-60

    ''' <summary>
    ''' Like AbfrageSollProgrammGeschlossenWerden, this returns the DialogResult as an Integer: Yes
    ''' 6, No 7, and 0 on failure. Yes is the default button.
    ''' </summary>
    Function InfoAnzahlDerVersaetzeWurdeGeaendert() As Integer
        Try
            Abfrage = MessageBox.Show(Lng.KommentareFuerMSGBOX(61), Lng.KommentareFuerMSGBOX(62), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            InfoAnzahlDerVersaetzeWurdeGeaendert = Abfrage
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 61-62

    Sub InfoBildZuGross()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(63), Lng.KommentareFuerMSGBOX(64), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 63-64

    'Pfade----Fehlen

    Sub InfoPathDoesntExist(path As String, UsedByFunction As String)
        ' Builds three labelled parts: the calling function after text 86, the path after text 87,
        ' each in angle brackets, then text 88 after a blank line. Text 85 is the caption, shared
        ' with InfoPfadExistiertNicht.
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(86) & ": <" & UsedByFunction & ">" & vbCrLf & Lng.KommentareFuerMSGBOX(87) & ": <" & path & ">" & vbCrLf & vbCrLf & Lng.KommentareFuerMSGBOX(88), Lng.KommentareFuerMSGBOX(85), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 85-88

    Sub InfoMethodeExistiertNichtInDerAddOnDLL(Method As String, AcsessPoint As String)
        Try
            ' The method name is used both in the body and as the caption, so the caption shows
            ' which method could not be found.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(91) & vbCrLf & Lng.KommentareFuerMSGBOX(92) & "=" & AcsessPoint & vbCrLf & Lng.KommentareFuerMSGBOX(93) & "=" & Method, Method, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 91-93

    Sub InfoPfadExistiertNicht(path As String)
        Try
            ' The path sits alone on the middle line in angle brackets, between texts 98 and 99.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(98) & vbCrLf & "<" & path & ">" & vbCrLf & Lng.KommentareFuerMSGBOX(99), Lng.KommentareFuerMSGBOX(85), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 98;85;99

    ''' <summary>
    ''' Only whether a path argument was passed matters. Its value is never shown, and passing one
    ''' adds text 108 as a second line. No is the default, and a failed dialog returns False.
    ''' </summary>
    Function WantToRemoveImage(Optional path As String = Nothing) As Boolean
        Try
            Dim msg As String = Lng.KommentareFuerMSGBOX(106)
            If path IsNot Nothing Then msg &= vbNewLine & Lng.KommentareFuerMSGBOX(108)
            Return MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 106

    ''' <summary>
    ''' No is the default button. A failed dialog ends without Return and so gives False, which
    ''' means "keep the image".
    ''' </summary>
    Function WantToReplaceImage() As Boolean
        Try
            Return MessageBox.Show(Lng.KommentareFuerMSGBOX(107), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function ' 107

    ''' <summary>
    ''' Text 109 must contain the literal "&lt;{0}&gt;". It is replaced by a line break plus s in
    ''' angle brackets, so s = "abc" ends up on its own line as "&lt;abc&gt;". Text 112 follows on
    ''' the next line.
    ''' </summary>
    Function MsgChangeSettingsTarget(s As String) As Boolean
        Dim ls As String
        Try
            ls = Environment.NewLine
            Dim lvar As String = $"{ls}<{s}>"
            Return MessageBox.Show($"{Lng.KommentareFuerMSGBOX(109).Replace("<{0}>", lvar)}{ls}{Lng.KommentareFuerMSGBOX(112)}", AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached only when the dialog throws. The error is logged and the caller sees False.
        Return False
    End Function ' 109, 112

    ''' <summary>
    ''' Asks with text 35 and returns True only for Yes. No is the default, and an error gives
    ''' False.
    ''' </summary>
    Function RemoveListsPath() As Boolean
        Try
            Return MessageBox.Show(Lng.KommentareFuerMSGBOX(35), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Sub NotMultiPalletFile()
        Try
            ' Shows text 35 as an error with only an OK button. This box has no DefaultDesktopOnly
            ' option, unlike most others in this module.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(35), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub PalletsCountExceeded()
        Try
            ' The {0} slot in text 36 marks a line break rather than a value. It is replaced with
            ' Environment.NewLine.
            MessageBox.Show(Lng.KommentareFuerMSGBOX(36).Replace("{0}", Environment.NewLine), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Sub StartOffsetMissing()
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(116), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 116

    ''' <summary>
    ''' Asks whether to save with s placed in text 117. No is the default button, and any failure
    ''' returns False, so nothing is saved.
    ''' </summary>
    Function SaveIniFile(s As String) As Boolean
        Try
            Return MessageBox.Show(Lng.KommentareFuerMSGBOX(117).Replace("{0}", s), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function ' 117

    Sub TipNotDefined(prg As String, tip As String)
        Try
            ' Text 118 has {0} for the program and {1} for the tip.
            Dim msgO As String = Lng.KommentareFuerMSGBOX(118)
            ' With a tip, both slots are filled. Without one, "{1} " together with its trailing
            ' space is replaced by the empty or null tip, and .NET removes the match either way.
            ' So "{0}: {1} x" becomes "P: x" rather than "P:  x". A "{1}" with no space after it
            ' would stay visible in the text.
            Dim msg As String = If(Not String.IsNullOrEmpty(tip), msgO.Replace("{0}", prg).Replace("{1}", tip), msgO.Replace("{0}", prg).Replace("{1} ", tip))
            MessageBox.Show(msg, AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 118

    Sub TipNotCalibrated(prg As String)
        Try
            MessageBox.Show(Lng.KommentareFuerMSGBOX(119).Replace("{0}", prg), AppNameAndVersion, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub ' 119

    ''' <summary>
    ''' Yes is the default button here, the opposite of the other yes/no dialogs. {0} gets the
    ''' program and {1} a line break. Returns True only for Yes, and False for No or on error.
    ''' </summary>
    Function TipNotCalibratedEnough(prg As String) As Boolean
        Try
            Return MessageBox.Show(Lng.KommentareFuerMSGBOX(120).Replace("{0}", prg).Replace("{1}", Environment.NewLine), AppNameAndVersion, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = DialogResult.Yes
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function ' 120

#End Region

End Module
