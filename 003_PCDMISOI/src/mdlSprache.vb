Imports System.IO
Imports System.Diagnostics

Imports PCDMIS_OI.MdlDeclarations
Imports PCDMIS_OI.Mdl_ErrorLog
Imports PCDMIS_OI.FrmHaupt


''' <summary>
''' Reads a language file into the shared Lng arrays and then writes those texts onto the main form
''' FrmHaupt. LoadLanguage first cuts every Lng array back to a single unused slot. It falls back to
''' English.dll when the requested file is missing. It then appends each line of the file to the
''' array named by the most recent bracketed header, so entry n of a block is the nth line under
''' that header. Next it stores the language in Lng.CurLanguage and calls the two form translators,
''' which read fixed indices and so depend on the line order of every block. The three Sprache...
''' functions turn LicenseValid into texts from the InfoUeber block, each storing its text in the
''' shared field cUeber before returning it.
''' </summary>
Partial Module mdlSprache

#Region "Deklarationen (Dim)"

    ''' <summary>
    ''' Holds the text most recently produced by SpracheLizenzVariante, SpracheLizenzArt or
    ''' SpracheLizenzDauer; each of them writes its result here and returns it, so the field is
    ''' shared by the three and is overwritten on every call.
    ''' </summary>
    Private cUeber As String

#End Region


    ''' <summary>Setzt die Sprache des Programms anhand der ausgewählten Sprache aus der Sprachdatei
    ''' und übersetzt das Programm</summary>
    ''' <param name="language"></param>
    Public Sub LoadLanguage(ByVal language As String)

        ' curPRC is a constant True, so the check on a header line below always passes and every
        ' header switches the current block.
        Const curPRC As Boolean = True
        ' Frame 0 of a new StackTrace is this method itself, so curFunction holds its own name; it
        ' is handed to GetFileContent together with the file path.
        Dim curFunction As String = New StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim curRow As String = ""                                       ' aktuell zu bearbeitende Zeile aus der Sprachdatei
            Dim curBlock As String = ""                                     ' aktuell zu Laden die Kategrie aus Sprachdatei
            Dim mLanguageDir As String = Path.Combine(System.Windows.Forms.Application.StartupPath, "Language") 'Ordner, in dem auch die Sprachdateien liegen
            ' For language "German" this gives <startup folder>\Language\German.dll; the file is
            ' found by this name alone and its lines are read through GetFileContent.
            Dim mLanguageFilename As String = Path.Combine(mLanguageDir, language & ".dll")     ' Datei mit Pfad, in der die zu ladende Sprache liegen sollte

            ' Each array is cut back to one element at index 0, which discards texts from a
            ' previously loaded language; lines are then appended after that element, so the first
            ' line of every block lands at index 1 and index 0 is never filled from the file.
            With Lng            ' Sprachdeklaration mit Schleifendurchläufe initialisieren (Array Größen ändern sich bei jedem Durchlauf)
                ReDim .Menu(0)

                ReDim .ListeDerProzesseEinrichten(0)

                ReDim .Registerkarten(0)

                ReDim .BarCode(0)

                ReDim .PPAbbruch(0)

                ReDim .Bildanzeige(0)

                ReDim .Einstellungen(0)

                ReDim .InfoUeber(0)

                ReDim .Lizenz(0)

                ReDim .LicenseRequest(0)

                ReDim .Passwort(0)

                ReDim .SpeichernMarkiert(0)

                ReDim .Startanzeige(0)

                ReDim .KommentareFuerMSGBOX(0)

                ReDim .SpeichernLadenMenu(0)

                ReDim .PalettenlaufKonfigurieren(0)

                ReDim .PalettenlaufWerteDerVariablen(0)

                ReDim .Spaltenauswahl(0)

                ReDim .AnzeigeWarten(0)

                ReDim .ChangeRoutinePath(0)

                ReDim .Context(0)

            End With

            ' Sprachdatei exisitiert nicht - englisch als default setzen
            If String.IsNullOrEmpty(language) Or (File.Exists(mLanguageFilename) = False) Then
                ' Reached for a Nothing or empty name as well as for a name without a matching
                ' file; language is overwritten so that Lng.CurLanguage, the menu check mark and
                ' the menu captions all follow English rather than the requested name.
                language = "English"
                ' The fallback path is built the same way as the first one: Language\English.dll
                ' under the startup folder.
                mLanguageFilename = Path.Combine(System.Windows.Forms.Application.StartupPath, "Language", "English.dll")

            End If

            ' Checked again because English.dll may be missing too; in that case nothing is read,
            ' the arrays keep only their empty index 0, the form is not translated and no error is
            ' raised.
            If File.Exists(mLanguageFilename) Then
                ' Inhalt der Datei erfassen
                Dim curLang() As String = GetFileContent(curFunction, mLanguageFilename, Nothing)

                ' Lines are handled in file order; lines before the first header find curBlock
                ' still empty, match no Case and are dropped, as are lines under a header not
                ' listed below.
                For i As Integer = 0 To curLang.Count - 1
                    ' A line counts as a header only when it starts with [ and ends with ], with
                    ' nothing in front or behind; the header is kept with its brackets in
                    ' curBlock, which is why the Case labels include them, and every other line
                    ' becomes the next entry of the current block.
                    curRow = curLang(i)
                    curRow.Replace(vbCrLf, "")

                    ' enthält die Datei eine Klammer, wird ein Block eingeleitet, indem binnen von [...] Sprachphrasen
                    If curRow.StartsWith("[") AndAlso curRow.EndsWith("]") Then
                        ' Startbedingung, denn zu Beginn des Blockes wird in Curblock der konkrete Block abgefragt und eingetragen
                        If curPRC = True Then
                            ' Hier ist der Startpunkt!
                            curBlock = curRow.Trim(":")
                        End If

                    Else
                        ' jetzt sind wir im Block bzw. es wird Block übergreifend eingespeichert
                        Select Case curBlock

                            ' The Case labels must match the header text in the file exactly,
                            ' brackets included; a header spelled any other way opens no block and
                            ' its lines are ignored.
                            Case "[Menu]"
                                ' unspecific Block, used for several purposes.
                                ' Block is based on array, because it is used more than once of the program
                                ReDim Preserve Lng.Menu(UBound(Lng.Menu) + 1)
                                ' Worked example: for the file lines [Menu], Datei, Programm
                                ' starten, the array grows from one to two to three elements,
                                ' giving Menu(1) = "Datei" and Menu(2) = "Programm starten";
                                ' inserting or deleting a line in a block therefore shifts every
                                ' later index the translators use.
                                Lng.Menu(UBound(Lng.Menu)) = curRow

                            Case "[ListeDerProzesseEinrichten]"
                                ' a specific block, only used in the MainForm
                                ReDim Preserve Lng.ListeDerProzesseEinrichten(UBound(Lng.ListeDerProzesseEinrichten) + 1)
                                ' Every block below follows the same pattern: ReDim Preserve
                                ' enlarges the array by one and the line goes into the new last
                                ' slot, so each array's upper bound equals the number of lines
                                ' read under its header.
                                Lng.ListeDerProzesseEinrichten(UBound(Lng.ListeDerProzesseEinrichten)) = curRow

                            Case "[Registerkarten]"
                                ReDim Preserve Lng.Registerkarten(UBound(Lng.Registerkarten) + 1)
                                Lng.Registerkarten(UBound(Lng.Registerkarten)) = curRow

                            Case "[BarCode]"

                                ReDim Preserve Lng.BarCode(UBound(Lng.BarCode) + 1)
                                Lng.BarCode(UBound(Lng.BarCode)) = curRow

                            Case "[PPAbbruch]"
                                ReDim Preserve Lng.PPAbbruch(UBound(Lng.PPAbbruch) + 1)
                                Lng.PPAbbruch(UBound(Lng.PPAbbruch)) = curRow

                            Case "[Bildanzeige]"
                                ReDim Preserve Lng.Bildanzeige(UBound(Lng.Bildanzeige) + 1)
                                Lng.Bildanzeige(UBound(Lng.Bildanzeige)) = curRow

                            Case "[Einstellungen]"
                                ReDim Preserve Lng.Einstellungen(UBound(Lng.Einstellungen) + 1)
                                Lng.Einstellungen(UBound(Lng.Einstellungen)) = curRow

                            Case "[InfoUeber]"
                                ReDim Preserve Lng.InfoUeber(UBound(Lng.InfoUeber) + 1)
                                Lng.InfoUeber(UBound(Lng.InfoUeber)) = curRow

                            Case "[Lizenz]"
                                ReDim Preserve Lng.Lizenz(UBound(Lng.Lizenz) + 1)
                                Lng.Lizenz(UBound(Lng.Lizenz)) = curRow

                            Case "[LicenseRequest]"
                                ReDim Preserve Lng.LicenseRequest(UBound(Lng.LicenseRequest) + 1)
                                Lng.LicenseRequest(UBound(Lng.LicenseRequest)) = curRow

                            Case "[Passwort]"
                                ReDim Preserve Lng.Passwort(UBound(Lng.Passwort) + 1)
                                Lng.Passwort(UBound(Lng.Passwort)) = curRow

                            Case "[SpeichernMarkiert]"
                                ReDim Preserve Lng.SpeichernMarkiert(UBound(Lng.SpeichernMarkiert) + 1)
                                Lng.SpeichernMarkiert(UBound(Lng.SpeichernMarkiert)) = curRow

                            Case "[Startanzeige]"
                                ReDim Preserve Lng.Startanzeige(UBound(Lng.Startanzeige) + 1)
                                Lng.Startanzeige(UBound(Lng.Startanzeige)) = curRow

                            Case "[KommentareFuerMSGBOX]"
                                ReDim Preserve Lng.KommentareFuerMSGBOX(UBound(Lng.KommentareFuerMSGBOX) + 1)
                                Lng.KommentareFuerMSGBOX(UBound(Lng.KommentareFuerMSGBOX)) = curRow

                            Case "[SpeichernLadenMenu]"
                                ReDim Preserve Lng.SpeichernLadenMenu(UBound(Lng.SpeichernLadenMenu) + 1)
                                Lng.SpeichernLadenMenu(UBound(Lng.SpeichernLadenMenu)) = curRow

                            Case "[PalettenlaufKonfigurieren]"
                                ReDim Preserve Lng.PalettenlaufKonfigurieren(UBound(Lng.PalettenlaufKonfigurieren) + 1)
                                Lng.PalettenlaufKonfigurieren(UBound(Lng.PalettenlaufKonfigurieren)) = curRow

                            Case "[PalettenlaufWerteDerVariablen]"
                                ReDim Preserve Lng.PalettenlaufWerteDerVariablen(UBound(Lng.PalettenlaufWerteDerVariablen) + 1)
                                Lng.PalettenlaufWerteDerVariablen(UBound(Lng.PalettenlaufWerteDerVariablen)) = curRow

                            Case "[Spaltenauswahl]"
                                ReDim Preserve Lng.Spaltenauswahl(UBound(Lng.Spaltenauswahl) + 1)
                                Lng.Spaltenauswahl(UBound(Lng.Spaltenauswahl)) = curRow

                            Case "[AnzeigeWarten]"
                                ReDim Preserve Lng.AnzeigeWarten(UBound(Lng.AnzeigeWarten) + 1)
                                Lng.AnzeigeWarten(UBound(Lng.AnzeigeWarten)) = curRow

                            Case "[ChangeRoutinePath]"
                                ReDim Preserve Lng.ChangeRoutinePath(UBound(Lng.ChangeRoutinePath) + 1)
                                Lng.ChangeRoutinePath(UBound(Lng.ChangeRoutinePath)) = curRow

                            Case "[Context]"
                                ReDim Preserve Lng.Context(UBound(Lng.Context) + 1)
                                ' Context entries are read by fixed index as tooltips of the list
                                ' clearing buttons when the tabs are translated.
                                Lng.Context(UBound(Lng.Context)) = curRow

                        End Select
                    End If
                Next

                Lng.CurLanguage = language              ' Sprache des Programms muss getauscht sein, da ansonsten man mit der letzten sprache die Mainform übersetzen würde
                ' Each translator has its own Try/Catch, so a block that is too short stops only
                ' the translator that reads past its end, and the calls after it still run.
                UebersetzungHauptmaskeLaden()
                UebersetzungRegistriekartenLaden()
                TextInformationen()

                ' Runs only after a file was read, so the status line stays unchanged when no
                ' language file could be found.
                FrmHaupt.StatusText.Text = WartenAufMessauftrag
            End If

        Catch ex As Exception
            ' An exception while reading the file or filling the arrays ends the whole load here;
            ' only the stack trace is passed to WriteError, and the arrays keep whatever was
            ' appended up to that point.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Copies fixed entries of Lng.Menu onto the main form's menus and labels, then checks the item
    ''' of the current language; the indices do not follow menu order, so each must match the
    ''' position of its line in the [Menu] block of every language file.
    ''' </summary>
    Private Sub UebersetzungHauptmaskeLaden()

        ' curFunction is used only in the debug log entry after the assignments.
        Dim curFunction As String = New StackTrace().GetFrame(0).GetMethod().Name               'Aktuelle Funktion

        Try
            ' Spracheinträge übernehmen und eintragen
            With FrmHaupt
                ' If the [Menu] block has fewer lines than an index used here, the access throws,
                ' the catch below logs it and every assignment after the failing one is skipped,
                ' leaving those items in the previous language.
                .DateiMenu.Text = Lng.Menu(1)                               'Datei
                .ListeMenu.Text = Lng.Menu(3)                               'Liste
                .MessauftragMenu.Text = Lng.Menu(14)                        'Messauftrag
                .InfoMenu.Text = Lng.Menu(18)                               'Hilfe
                .ExtrasMenu.Text = Lng.Menu(15)                             'Extras
                .ProgrammStartenMenu.Text = Lng.Menu(2)                     'Programm starten
                .BeendenMenu.Text = Lng.Menu(4)                             'Beenden
                .NeuMenue.Text = Lng.Menu(5)                                'Neu
                .StartargumentlisteEinrichtenMenu.Text = Lng.Menu(28)       'Startargumente einrichten
                .ListeSpeichernMenu.Text = Lng.Menu(6)                      'speichern
                .ListeLadenMenu.Text = Lng.Menu(7)                          'laden
                .ImportMenu.Text = Lng.Menu(8)                              'import
                .OeffnenMenu.Text = Lng.Menu(9)                             'öffnen...
                .SpeichernMenu.Text = Lng.Menu(10)                          'speichern unter...
                .NeuMenu.Text = Lng.Menu(11)                                'neu
                .ImportierenMenu.Text = Lng.Menu(12)                        'importieren von mxl messauftrag
                .ProgrammeAusOrdnerMenu.Text = Lng.Menu(13)                 'programme aus Ordner in pp laden 
                .EinstellungenMenu.Text = Lng.Menu(16)                      'Einstellungen
                .SicherheitMenu.Text = Lng.Menu(17)                         'Sicherheit
                .LizenzinfoMenu.Text = Lng.Menu(19)                         'Lizenzinfo
                .MnuAbout.Text = Lng.Menu(20)                               'Über das Programm
                .ProgrammSchließenMenu.Text = Lng.Menu(21)                  'Programm schließen
                ' The language menu caption is the fourth line of the [SpeichernLadenMenu] block,
                ' index 4, not an entry of Menu.
                .SpracheMenu.Text = Lng.SpeichernLadenMenu(4)               '----------------------Sprache über SpeichernLadenMenu Array------------------------------------------------------------
                .ProgrammSperrenEndsperrenMenu.Text = Lng.Menu(22)          'Programm sperren/entsperren
                .KonfigurierenMenu.Text = Lng.Menu(23)                      'Konfigurieren
                .grb_PalettenLaufParameter.Text = Lng.Menu(35)
                ' Menu(36) and Menu(37) also serve as the start offset and alignment column
                ' headers of the multi-pallet grid, so one line in the file labels both places.
                .grb_StartOffsets.Text = Lng.Menu(36)
                .lbl_ListeDerExtAusrichtungen.Text = Lng.Menu(37)           'Zur Ausrichtung nötige Dateien
                .MnuManual.Text = Lng.Menu(47)
                .MenueBarcodeFileReadingActivate.Text = Lng.Menu(48)
                .MnuChanges.Text = Lng.Menu(50)
                .MnuIdeaCenter.Text = Lng.Menu(51)
                .LbUpdate.Text = Lng.Menu(52)
                .BtDownload.Text = Lng.Menu(53)

                ' Alle Auswahlpunkte der Sprache auf falsch setzen
                .MenuEnglisch.Checked = False
                ' All six items are cleared first, so that only the item chosen below is checked
                ' after a language change.
                .MenuDeutsch.Checked = False
                .MenuPolnisch.Checked = False
                .MenuNiederlaendisch.Checked = False
                .MenuFranzoesisch.Checked = False
                .MenuSpanisch.Checked = False

                ' -------- abfragen, welche Sprache gewählt ist und denn jeweiliges MenuSprach Item auf true setzen und Text setzen
                Select Case Lng.CurLanguage
                    ' Matching is on Lng.CurLanguage, the language file name; a name that fits no
                    ' Case leaves all six items unchecked and their captions as they were.
                    Case "English"
                        .MenuEnglisch.Checked = True
                        ' The six captions come from literals here, not from the language file,
                        ' each written in the current language with the other language's own name
                        ' in parentheses.
                        .MenuEnglisch.Text = "English"
                        .MenuDeutsch.Text = "German (Deutsch)"
                        .MenuPolnisch.Text = "Polish (Polski)"
                        .MenuNiederlaendisch.Text = "Dutch (Nederlands)"
                        .MenuFranzoesisch.Text = "French (Français)"
                        .MenuSpanisch.Text = "Spanish (Español)"

                    ' Both the English and the German name are accepted for every language except
                    ' English, so a file called Deutsch.dll is marked the same way as German.dll.
                    Case "German", "Deutsch"
                        .MenuDeutsch.Checked = True
                        .MenuDeutsch.Text = "Deutsch"
                        .MenuEnglisch.Text = "Englisch (English)"
                        .MenuPolnisch.Text = "Polnisch (Polski)"
                        .MenuNiederlaendisch.Text = "Niederländisch (Nederlands)"
                        .MenuFranzoesisch.Text = "Französisch (Français)"
                        .MenuSpanisch.Text = "Spanisch (Español)"

                    Case "Polish", "Polnisch"
                        .MenuPolnisch.Checked = True
                        .MenuPolnisch.Text = "Polski"
                        .MenuDeutsch.Text = "Niemiecki (Deutsch)"
                        .MenuEnglisch.Text = "Angielski (Englisch)"
                        .MenuNiederlaendisch.Text = "Holenderski (Nederlands)"
                        .MenuFranzoesisch.Text = "Francuski (Français)"
                        .MenuSpanisch.Text = "Hiszpański (Español)"

                    Case "Dutch", "Niederlaendisch"
                        .MenuNiederlaendisch.Checked = True
                        .MenuNiederlaendisch.Text = "Nederlands"
                        .MenuDeutsch.Text = "Duits (Deutsch)"
                        .MenuEnglisch.Text = "Engels (Englisch)"
                        .MenuPolnisch.Text = "Pools (Polski)"
                        .MenuFranzoesisch.Text = "Frans (Français)"
                        .MenuSpanisch.Text = "Spaans (Español)"

                    Case "French", "Franzoesisch"
                        .MenuFranzoesisch.Checked = True
                        .MenuFranzoesisch.Text = "Français"
                        .MenuNiederlaendisch.Text = "Néerlandais (Nederlands)"
                        .MenuDeutsch.Text = "Allemand (Deutsch)"
                        .MenuEnglisch.Text = "Anglais (Englisch)"
                        .MenuPolnisch.Text = "Polonais (Polski)"
                        .MenuSpanisch.Text = "Espagnol (Español)"

                    Case "Spanish", "Spanisch"
                        .MenuSpanisch.Checked = True
                        .MenuSpanisch.Text = "Español"
                        .MenuFranzoesisch.Text = "Francés (Français)"
                        .MenuNiederlaendisch.Text = "Holandés (Nederlands)"
                        .MenuDeutsch.Text = "Alemán (Deutsch)"
                        .MenuEnglisch.Text = "Inglés (Englisch)"
                        .MenuPolnisch.Text = "Polaco (Polski)"

                End Select

            End With

            ' Written only in debug mode, and reached only when every assignment above succeeded.
            If DebugMode = True Then WriteLogFile(String.Format("PRC: {0}; FirstFormTranslated = done", curFunction), "UebersetzungHauptmaskeLaden")

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Fills tab pages, labels, grid headers, hints and tooltips of the main form from the
    ''' [Registerkarten] block, with a few entries from [Menu], [Einstellungen] and [Context]; like
    ''' the menu translator it uses fixed indices, and a missing entry stops the rest of the method
    ''' through the catch below.
    ''' </summary>
    Private Sub UebersetzungRegistriekartenLaden()

        Dim curFunction As String = New StackTrace().GetFrame(0).GetMethod.Name               'Aktuelle Funktion

        Try

            With FrmHaupt

                ' Texte der Maskentitel einsetzen
                .EinzelllaufRegister.Text = Lng.Registerkarten(1)
                ' Each tab page and the label beside it share one entry, so both always show the
                ' same text.
                .LblSingle.Text = Lng.Registerkarten(1)
                .MehrfacheLaufRegister.Text = Lng.Registerkarten(2)
                .LblMulti.Text = Lng.Registerkarten(2)
                ' The filter box receives its entry as a hint rather than as text.
                .tbx_PPFilter.Hint = Lng.Registerkarten(3)
                .PalettenLaufRegister.Text = Lng.Registerkarten(17)
                .LblPallet.Text = Lng.Registerkarten(17)

                .RemotePanelRegister.Text = Lng.Registerkarten(38)
                .LblRemote.Text = Lng.Registerkarten(38)

                ' The caption of the search selector comes from the settings block, entry 96, so
                ' the [Einstellungen] block needs at least 96 lines after its header.
                .LblSeachBy.Text = Lng.Einstellungen(96)
                ' Combo Searc In füllen
                Call SetSearchSource(.CbSearchBy)

                ' Spaltentitel in Grids einsetzen
                ' Einzellauf
                .dgvMessauftragEinzell.Columns("Nummer_Einzell").HeaderText = Lng.Registerkarten(4)
                ' Columns are looked up by their Name, so renaming a grid column on the form needs
                ' the same change here.
                .dgvMessauftragEinzell.Columns("Grafik_Einzell").HeaderText = Lng.Registerkarten(5)
                .dgvMessauftragEinzell.Columns("Programm_Einzell").HeaderText = Lng.Registerkarten(6)
                .dgvMessauftragEinzell.Columns("Pfad_Einzell").HeaderText = Lng.Registerkarten(7)
                ' Entry 8 is the barcode header, reused for both list grids and for the start code
                ' column of the multi-pallet grid.
                .dgvMessauftragEinzell.Columns("Barcode_Einzell").HeaderText = Lng.Registerkarten(8)
                .dgvMessauftragEinzell.Columns("BildPfad_Einzell").HeaderText = Lng.Registerkarten(9)
                'Mehrfachlauf
                .dgvMessauftragMehrfachlauf.Columns("Nummer_Mehrfach").HeaderText = Lng.Registerkarten(11)
                .dgvMessauftragMehrfachlauf.Columns("Programm_Mehrfach").HeaderText = Lng.Registerkarten(12)
                .dgvMessauftragMehrfachlauf.Columns("Pfad_Mehrfach").HeaderText = Lng.Registerkarten(13)
                .dgvMessauftragMehrfachlauf.Columns("Freigabe_Mehrfach").HeaderText = Lng.Registerkarten(14)
                .dgvMessauftragMehrfachlauf.Columns("Kommentar_Mehrfach").HeaderText = Lng.Registerkarten(30)
                'Listen
                .dgvMessauftragListen.Columns("Nummer_Liste").HeaderText = Lng.Registerkarten(31)
                .dgvMessauftragListen.Columns("Grafik_Liste").HeaderText = Lng.Registerkarten(32)
                .dgvMessauftragListen.Columns("Liste_Liste").HeaderText = Lng.Registerkarten(33)
                .dgvMessauftragListen.Columns("Pfad_Liste").HeaderText = Lng.Registerkarten(34)
                .dgvMessauftragListen.Columns("Barcode_Liste").HeaderText = Lng.Registerkarten(8)

                ' Listen
                .dgvMessauftragListenPalettenlauf.Columns("Nummer_Liste").HeaderText = Lng.Registerkarten(31)
                .dgvMessauftragListenPalettenlauf.Columns("Grafik_Liste").HeaderText = Lng.Registerkarten(32)
                ' The pallet list grid uses the same column names as the list grid except for the
                ' program column, which takes the single-run program header, entry 6, instead of
                ' entry 33.
                .dgvMessauftragListenPalettenlauf.Columns("Programm_Liste").HeaderText = Lng.Registerkarten(6)
                .dgvMessauftragListenPalettenlauf.Columns("Pfad_Liste").HeaderText = Lng.Registerkarten(34)
                .dgvMessauftragListenPalettenlauf.Columns("Barcode_Liste").HeaderText = Lng.Registerkarten(8)

                .rbt_AnsichtListe.Text = Lng.Registerkarten(35)
                .rbt_AnsichtListen.Text = Lng.Registerkarten(36)
                .grp_Anzeigemodus.Text = Lng.Registerkarten(37)


                ' Registerkarte MehrfachlaufPalettenlauf
                .grpAnzeigemodusPalettenlauf.Text = Lng.Registerkarten(37)
                ' These two radio buttons take Menu entries 40 and 41, not Registerkarten entries.
                .rbtAnsichtProgrammeinstellungen.Text = Lng.Menu(40)
                .rbtAuflistungPalettenlauf.Text = Lng.Menu(41)

                ' Paallenlaufname und Konfigurationsparameter einsetzen
                .Lbl_SpannplatzRichtungBeschriftung.Text = Lng.Registerkarten(18)
                .Lbl_ReihenRichtungBeschriftung.Text = Lng.Registerkarten(19)
                .Lbl_Anzahl.Text = Lng.Registerkarten(20)
                .Lbl_Offset.Text = Lng.Registerkarten(21)

                ' Palettenlaufname und Werte der Variablen einsetzen
                .lbl_PPBeschriftung.Text = Lng.Registerkarten(22)
                .Lbl_AktuellerLauf.Text = Lng.Registerkarten(23)
                .Lbl_AnzahlDerTeile.Text = Lng.Registerkarten(26)

                ' Checkboxen in der Ansicht Startsettings
                .cbx_ProgrammAmEndeSchliessen.Text = Lng.Registerkarten(27)
                .cbx_VariableCurRunImPPAktuallisieren.Text = Lng.Registerkarten(28)
                .cbx_KommentarVariableAktuallisieren.Text = Lng.Registerkarten(29)

                ' The entry is expected to hold a {0} placeholder, filled with 00:00:00 for
                ' display, e.g. "Remaining time: {0}" becomes "Remaining time: 00:00:00"; without
                ' a placeholder the text is shown unchanged.
                .LblTimeRemaining.Text = Lng.Registerkarten(52).Replace("{0}", "00:00:00")
                .LblCurrentPlace.Text = Lng.Registerkarten(53)
                ' The placeholder is removed together with the space before it, e.g. "Pallet {0}"
                ' becomes "Pallet"; an entry without " {0}" is left as it is.
                .LblCurrentPallet.Text = Lng.Registerkarten(60).Replace(" {0}", "")

                ' Tooltip Textes schreiben
                .ToolTipFirst.SetToolTip(.but_PPHinzu, Lng.Registerkarten(15))
                ' All tooltips are registered on the one ToolTipFirst component; calling
                ' SetToolTip again for a control replaces its earlier tooltip, so loading another
                ' language overwrites them.
                .ToolTipFirst.SetToolTip(.but_MessungStarten, Lng.Registerkarten(16))
                .ToolTipFirst.SetToolTip(.BtLoadRoutine, Lng.Registerkarten(24))
                .ToolTipFirst.SetToolTip(.but_Palettenprogramm_Start, Lng.Registerkarten(25))
                .ToolTipFirst.SetToolTip(.cbx_ListeDerExtAusrichtungen, Lng.Menu(49))

                ' Labels for entries 39 to 42 reuse the same entries as the tooltips of the
                ' matching buttons further down, so label and tooltip always agree.
                .LblEraseHit.Text = Lng.Registerkarten(42)
                .LblContinue.Text = Lng.Registerkarten(40)
                .LblStop.Text = Lng.Registerkarten(41)
                .LblCancel.Text = Lng.Registerkarten(39)
                .LblPause.Text = Lng.Registerkarten(54)
                .ChSavePlaceStatus.Text = Lng.Registerkarten(62)

                .ToolTipFirst.SetToolTip(.PbDeselectAllPlaces, Lng.Registerkarten(49))
                .ToolTipFirst.SetToolTip(.PbSelectAllPlaces, Lng.Registerkarten(51))
                .ToolTipFirst.SetToolTip(.PbSaveMultiPallet, Lng.Registerkarten(59))
                .ToolTipFirst.SetToolTip(.ChSavePlaceStatus, Lng.Registerkarten(63))

                .ToolTipFirst.SetToolTip(.butEraseHit, Lng.Registerkarten(42))
                .ToolTipFirst.SetToolTip(.butContinue, Lng.Registerkarten(40))
                .ToolTipFirst.SetToolTip(.butStop, Lng.Registerkarten(41))
                .ToolTipFirst.SetToolTip(.butCancel, Lng.Registerkarten(39))

                ' ChkAllPlaces shares entry 49 with the tooltip of the deselect picture box.
                .ToolTipFirst.SetToolTip(.ChkAllPlaces, Lng.Registerkarten(49))

                ' The three list clearing buttons take their tooltips from the [Context] block,
                ' entries 19 to 21.
                .ToolTipFirst.SetToolTip(.BtClearList, Lng.Context(19))
                .ToolTipFirst.SetToolTip(.BtClearUnlocked, Lng.Context(20))
                .ToolTipFirst.SetToolTip(.BtClearLocked, Lng.Context(21))

                ' Spaltentitel der Mehrfachpaletten
                With .DgvMultiPallet
                    ' Headers are set only when the grid already has columns and the first pallet
                    ' of MultiPallet exists; otherwise this block is skipped and the headers are
                    ' not touched.
                    If .ColumnCount > 0 Then
                        If MultiPallet.Pallets(0) IsNot Nothing Then
                            ' Each column index is looked up by name first and then used to set
                            ' that column's header.
                            Dim colHeadPalletName As Integer = .Columns("PalletName").Index
                            Dim colHeadAlignment As Integer = .Columns("Alignment").Index
                            Dim colHeadStartOffset As Integer = .Columns("StartOffset").Index
                            Dim colHeadStartCode As Integer = .Columns("StartCode").Index

                            .Columns(colHeadPalletName).HeaderText = Lng.Registerkarten(61)
                            .Columns(colHeadAlignment).HeaderText = Lng.Menu(37)
                            .Columns(colHeadStartOffset).HeaderText = Lng.Menu(36)
                            .Columns(colHeadStartCode).HeaderText = Lng.Registerkarten(8)

                        End If
                    End If
                End With

                ' The start code box uses entry 10 as its hint, the one index in the range 4 to 14
                ' that no grid header uses.
                .TbStartCode.Hint = Lng.Registerkarten(10)

                .RbMultiPallet.Text = Lng.Registerkarten(56)
                .TbMultiPalletName.Hint = Lng.Registerkarten(58)
                .ToolTipFirst.SetToolTip(.PbLoadMultiPallet, Lng.Registerkarten(57))

            End With

            ' Written only in debug mode, and reached only when every step above succeeded.
            If DebugMode = True Then WriteLogFile(String.Format("PRC: {0}; TabsTranslated = done", curFunction), "UebersetzungRegistriekartenLaden")

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

    End Sub


    ''' <summary>Ernnitelt die aktuelle Lizenzvariante für die Anzeige im Info Über</summary>
    ''' <returns>String</returns>
    ''' <remarks>Liefert den Wert der Lizenzvariante</remarks>
    Function SpracheLizenzVariante() As String

        Try

            ' Volume 1, 2 and 3 select InfoUeber entries 13, 14 and 15, matching the English texts
            ' noted beside each case.
            Select Case LicenseValid.Volume
                Case 1      ' English "Channel license"
                    cUeber = Lng.InfoUeber(13)

                Case 2      ' English "Location license"
                    cUeber = Lng.InfoUeber(14)

                Case 3      ' English "Company license"
                    cUeber = Lng.InfoUeber(15)

            End Select

            ' The returned text also stays in cUeber, where the next call of any of the three
            ' functions replaces it.
            Return cUeber

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        ' Reached only after an exception, e.g. when the chosen InfoUeber entry does not exist, so
        ' the caller then gets an empty string.
        Return ""

    End Function


    ''' <summary>Ernnittelt die aktuelle Lizenzart für die Anzeige im Info Über</summary>
    ''' <returns>String</returns>
    ''' <remarks>Liefert den Wert der Lizensart</remarks>
    Function SpracheLizenzArt() As String

        ' Used only for the debug log entry.
        Dim curFunction As String = New StackTrace().GetFrame(0).GetMethod.Name

        Try

            ' Type 1 and 2 use InfoUeber entries 16 and 17, but Type 3 jumps to entry 26, so the
            ' trial text sits well after the other two in the [InfoUeber] block.
            Select Case LicenseValid.Type
                Case 1      ' English "Operator Intreface licence"
                    cUeber = Lng.InfoUeber(16)

                Case 2      ' English "Developer licence"
                    cUeber = Lng.InfoUeber(17)

                Case 3      ' English "Trial licence"
                    cUeber = Lng.InfoUeber(26)

            End Select

            ' In debug mode the chosen text is logged together with the method name.
            If DebugMode = True Then WriteLogFile(String.Format("PRC: {0}; LicType = {1}", curFunction, cUeber), "SpracheLizenzArt")

            Return cUeber

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        ' Reached only after an exception; the caller then gets an empty string.
        Return ""

    End Function

    ''' <summary>Ernnittelt die aktuelle Lizenzdauer für die Anzeige im Info Über</summary>
    ''' <returns>String</returns>
    ''' <remarks>Liefert den Wert Laufzeit bzw. "unbegrenzt"</remarks>
    Function SpracheLizenzDauer() As String

        ' Used only for the debug log entry.
        Dim curFunction As String = New StackTrace().GetFrame(0).GetMethod.Name

        Try

            ' The comparison lowercases ExpiryDate, so "Unbegrenzt" or "UNBEGRENZT" also selects
            ' the translated unlimited text, entry 18; a Nothing value throws here, is logged, and
            ' the function returns an empty string.
            If LicenseValid.ExpiryDate.ToLower() = "unbegrenzt" Then
                cUeber = Lng.InfoUeber(18)

            Else
                ' Any other value, e.g. a date string, is returned exactly as stored, with no
                ' translation or reformatting.
                cUeber = LicenseValid.ExpiryDate

            End If

            If DebugMode = True Then WriteLogFile(String.Format("PRC: {0}; LicDuration = {1}", curFunction, cUeber), "SpracheLizenzDauer")

            Return cUeber

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)

        End Try

        ' Reached only after an exception, so the about box then shows an empty duration.
        Return ""

    End Function


End Module
