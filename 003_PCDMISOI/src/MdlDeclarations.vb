Imports Engine_PCDLRN.License

Imports PCDLRN
Imports CsPcdParser
Imports Engine_PCDLRN
Imports Engine_PCDLRN.CAI

''' <summary>
''' Holds the front end's global state. Every Public member is shared by the whole program and lives
''' as long as the process. Field initialisers run once, in declaration order, when the module is
''' first used.
''' </summary>
Partial Public Module MdlDeclarations
    ''' <summary>
    ''' Sleep blocks the calling thread for the whole wait. Called from the UI thread, the forms
    ''' stop repainting and reacting until it returns.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)
    ''' <summary>
    ''' Section name used with MainKey for SaveSetting and the settings readers. Mdl_Settings sets
    ''' it to "\Settings\" before each read and write, rather than relying on its previous value.
    ''' </summary>
    Public SubKey As String      'Der SubKey zum speichern der Einstellungen
    Public PCD As PCD_

    ''' <summary>
    ''' Groups the PC-DMIS automation objects in one value type. Assigning PCD to another variable
    ''' copies the references, not the objects, so both copies drive the same application. Changing
    ''' a field of the copy does not update PCD.
    ''' </summary>
    Public Structure PCD_
        Public App As PCDLRN.Application
        Public Part As PCDLRN.PartProgram
        Public Parts As PCDLRN.PartPrograms
        Public Cmds As PCDLRN.Commands
        Public Cmd As PCDLRN.Command
        Public DimenCMD As PCDLRN.DimensionCmd
        Public Com As PCDLRN.Comment
        Public ExWin As PCDLRN.ExecutionWindow
        Public ModeDCC As Boolean
    End Structure

    Public PfadExterneWKS As String 'Funktion: Die aktuell geladene externe ERgebnisdatendatei
    Public FensterStatus As String
    ''' <summary>
    ''' Read from the running executable once. It must stay declared above AppVersion and
    ''' FullVersion, which are built from it during the same initialisation and would fail if it
    ''' were still Nothing.
    ''' </summary>
    Private ReadOnly FileInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
    Public AppVersion As String = $"{FileInfo.FileMinorPart}.{FileInfo.FileBuildPart}.{FileInfo.FilePrivatePart}"
    ''' <summary>
    ''' The Windows Forms product name, a single space, then AppVersion.
    ''' </summary>
    Public FullVersion As String = $"{System.Windows.Forms.Application.ProductName} {AppVersion}"
    Public AnzahlProgramme As Integer
    Public RoutineSourcePath As String 'Die Quelle von wo die Messprogramme aufgerufen werden sollen.
    Public ProgrammVerzeichnis As String
    Public MessauftragLaeuft As Boolean 'Wenn ein Messauftrag läuft dann auf True
    Public SpracheAusPCDMIS As Boolean
    Public ListeDerNichtGeschlossenenProzesse As String
    Public GestartetMitCommandZeile As Boolean
    Public APPAdresse As String
    Public GepruefterPfad As String
    Public ProgrammAbgebrochenManuellGeschlossen As Boolean 'False wird nicht von Benutzer abgebrochen, True wenn wurd Manuell abgebrochen
    ''' <summary>
    ''' Application name passed to SaveSetting together with SubKey. It holds Nothing until other
    ''' code assigns it.
    ''' </summary>
    Public MainKey As String 'Der MainKey zum speichern der Einstellungen
    Public PP_Geöffnet As Boolean
    Public mye As Integer
    Public Fortschritt As Integer
    Public intX As Integer
    Public Freigabe As Boolean
    Public AlteFreigabe As Boolean
    Public FilterGestartet As Boolean
    Public ListeLadenGestartet As Boolean
    ''' <summary>
    ''' EinstellungenSchreiben sets this to an empty string before every list reload it triggers.
    ''' </summary>
    Public FilterKrit As String
    Public GeladeneListeGeaendert As Boolean
    Public GeladeneListeListeGeaendert As Boolean 'True wenn die Liste für die GridListe nach dem laden einer Liste geändert wurde
    ' nur für das überprüfen ob das Programm nach einer Programmänderung gespeichert wurde

    Public GeladenePalettenlaufProgrammListeGeaendert As Boolean
    Public PfadPPStarten As String
    Public PfadPalettenlaufStarten As String
    Public PfadImportGUIEinzelllauf As String
    Public PfadImportGUIMehrlauf As String
    Public PfadBildEinzelllauf As String
    ''' <summary>
    ''' Keeps a separate width and height for each run type. All six values are 0 until assigned.
    ''' </summary>
    Public PictureSize As BildGroesse
    Public LearnHitsManualyOnFirstPlace As Boolean 'Nur bei Start am ersten Platz
    Public IndexLABELCMDForPalRun As Integer
    Public curMausPosX As Integer 'Funktion aktuelle X Mausposition auf dem Bild
    Public curMausPosY As Integer 'Funktion aktuelle Y Mausposition auf dem Bild
    ''' <summary>
    ''' Arrays declared without bounds are Nothing until ReDim or assignment. Reading their Length
    ''' or indexing them before a list is built throws. The Object arrays can hold values of any
    ''' type.
    ''' </summary>
    Public ListStatus() As Integer
    Public ListeBild() As String
    Public ListeProgramm() As String
    Public ListePfadProgramm() As String
    Public ListeBC() As String
    Public ListeListe() As Object
    Public ListeBildListe() As Object
    Public ListePfadListe() As Object
    Public GewaehlteZeile As Integer
    Public ListeAenderungStand As Boolean
    Public Ausfuehrungsfenster As Boolean
    Public ProgrammHauptAuswaehlen As Boolean
    Public ProgrammFensterBeiExeqAngezeigt As Boolean
    Public ProgrammFensterImTextmodusAnzeigen As Boolean
    Public KeineSchaltflaechen As Boolean 'Wenn True dann nicht laden
    ''' <summary>
    ''' In registry mode it suppresses the list reload after saving. In INI mode it suppresses the
    ''' INI write that follows a change of source; the list reload on that path still runs.
    ''' </summary>
    Public APP_WirdGeschlossen As Boolean 'Wenn True dann nicht laden
    ''' <summary>
    ''' Set to the source flag at the end of every EinstellungenSchreiben and compared with it at
    ''' the next call, to detect a switch from registry to INI. It starts False, so the first
    ''' INI-mode save takes the list-reload path unless other code sets it earlier.
    ''' </summary>
    Public EinstellungenAktuelleQuelle As Boolean 'True=Der Ini-Datei, False=Registrykeys
    ''' <summary>
    ''' EinstellungenSchreiben sets it True just around SchaltflaecheEinzelllaufLaden and back to
    ''' False afterwards. The reset is not in a Finally block, so if that call throws the flag stays
    ''' True.
    ''' </summary>
    Public ListeWirdGeladen As Boolean 'False=Liste wird nach ladenja nicht neu gelesen, True=Liste wird geladen und ini-Datei wird nicht ausgelesen
    Public WerteEingegebenUndBestaetigt As Boolean
    ''' <summary>
    ''' Created empty when the module initialises, so Add works without a null check. Unlike
    ''' GesetztVariablen it is a one-dimensional list of strings.
    ''' </summary>
    Public GesetztBereiche As New List(Of String) 'Ein Datenarray für die gesetzten Bereiche zuweisen. Format: Array(Platznummer, VariablenID, VariablenBereichID, Wert)   
    ''' <summary>
    ''' Also created empty at start and grows only as entries are added.
    ''' </summary>
    Public DateienSammlung As New List(Of String) 'Die Dateien speichern
    Public Const KodiernummerFuerSchluessel As Integer = 100
    Public Const StringsLaenge As Integer = 50
    Public Const KodiernummerFuerAnfrageSchluessel As Integer = 10
    ''' <summary>
    ''' Two-dimensional and Nothing until dimensioned with ReDim; GetUpperBound on it before then
    ''' throws.
    ''' </summary>
    Public GesetztVariablen(,) As String 'Ein Datenarray für die gesetzten Variablen zuweisen. Format: Array(Platznummer, VariablenID, VariablenBereichID, Wert)
    ''' <summary>
    ''' These counts start at 0, and nothing in this module sets them.
    ''' </summary>
    Public AnzahlDerSpannplaetze As Integer 'Die Anzahl der Spannplätze merken
    Public AnzahlDerBereiche As Integer 'Die Anzahl der Spannplätze merken
    Public AnzahlDerVariablen As Integer
    Public ProgrammUhrsprung As String 'Die Zeit in Millisekunden, bei jedem Start des Programms wird es neu geladen
    Public BildGruppe As String
    Public StepCounter As Integer 'Zähler für das Auslesen der Ergebnisdatei für die Anzeige im Formular
    Public InfoUeberAPP As String
    Public WartenAufMessauftrag As String
    Public MessauftragErgfolgreich As String
    Public MessauftragWirdAusgefuehrt As String
    Public MessauftragWurdeUnterbrochen As String
    Public Programmfenster As Boolean
    Public ReportFenster As Boolean
    Public PPIn As Integer 'Nummer eines PP für die Ausgabe
    Public ListeGeladen As Boolean 'True=Liste geladen, False=nicht geladen
    Public Listenpfad As String 'Der Pfad wo die Liste abteglegt ist
    Public StartArt As String 'Der Pfad wo das Programm das letzte gestartet wurde
    Public RechnerName As String
    Public BenutzerName As String
    Public sh
    Public FPosX As Integer
    Public FPosY As Integer
    Public AnzahlDerAuswertungenInEKDatei As Integer
    Public GestartetAus As String 'Wenn das Programm direkt aus einer bestehenden Instanz gestartet wurde
    Public AktuellerLauf As Integer ' 0=Einzellauf, 1=Gruppenlauf, 2=

    Public AnzahlDerOOTMerkmale As Integer 'Anzahl der OOT Messungen pro Teil

    Public PicWithRMClick As Boolean 'Anzeige wenn mit der rechten Maustaste drauf geklickt wird. Variable schaltet sich nur im Mehrfachlauf an und beim Klick auf ein Teil.
    ''' <summary>
    ''' The single shared instance of Einstellung. Because Einstellung is a structure, With
    ''' APPSetting and direct field assignments change this instance. Copying it to a local and
    ''' changing the copy leaves the shared settings untouched.
    ''' </summary>
    Public APPSetting As Einstellung 'Die Einstellungsvariablen
    Public InputAfterFirstInputMenu As Boolean

    'external ini file
    Public DefaultSettingsFile As String

    ''' <summary>
    ''' Holds the options and several runtime flags in one value type. Every field starts at its
    ''' type's default (False, 0, Nothing or Color.Empty) until assigned.
    ''' </summary>
    Public Structure Einstellung
        '=========== Settings ===========
        Public BCFrei As Boolean 'Die Eingabe des Bc soll frei sein und nicht die ID automatisch daran angehängt werden. False=keine Freigabe, True=freigabe
        Public OldFolderAlleUserEinstellungen As String 'der Pfad wo alle Einstellungen gespeichert werden.
        Public OffsetWertZumHochzaehlen As String
        Public TabRichtungVariablenPalettenlauf As String 'Gibt die Anzahl der Tabs an, um im Forumar alle Variablen durchlaufen zu können
        Public FicturePlaceResetPalettenlauf As Boolean 'Beim Wehsel der Prododuktion alle Variablen zurücksetzen oder nicht. False=nicht zurücksetzen, True=zurücksetzen
        Public ProgrammQuelle As String

        'For multi pallet
        Public WirdGemessen As Boolean '* indicate a measuring process by calling a MR
        Public IsBETAVersion As Boolean '* indicate a non released version

        'Manage special Addon's into the program
        Public UseAddOns As AddOnn

        '============== Ende =============

        Public BarCodeStatus As BCStatus_
        Public Lauftyp As String 'Legt fest ob Einzel- oder Palettenlaufes gestartet wird.
        Public PCDLRNProcessRestart As Boolean 'False=startet Neu, True Warten bis Prozess fertig
        Public PartProgramStartCounter As Integer
        Public WarnGrenze As String
        Public ShutDownCounter As Integer
        Public WaitTimeOnStartPCDMIS As Integer
        Public CancelTraceName As String
        '================
        Public ProgrammeFilternNach As Integer 'Gibt die Anzahl der Art der Programm an, mit denen den aktuellen Spannplatz abgeklappert werden soll.
        'Wie: 0 nach der Platzbezeichnung; 1 nach der Barcodelänge; 2 selektiver Spannplatzaufruf
        Public SpannplatzRichtung As String 'Die Richtung der Spannplatzabfolge
        Public ReihenRichtung As String 'Die Richtung der Reihenabfolge
        ''' <summary>
        ''' The two offset counts are Integers while the matching offset values are Doubles, so the
        ''' number of shifts is whole but the distance added per shift can be fractional.
        ''' </summary>
        Public SpannplatzRichtungAnzahlDerVersaetze As Integer 'Anzahl der Versätze ab dem Startplatz in Spannplatzrichtung
        Public ReihenRichtungAnzahlDerVersaetze As Integer 'Anzahl der Versätze ab dem Startplatz in Rreihenrichtung
        Public SpannplatzRichtungOffset As Double 'Der Offsetwert dwelche bei jedem Versatz in Spannplatzrichtung addiert werden muss.
        Public ReihenRichtungOffset As Double 'Der Offsetwert dem bei jedem Versatz in Reihenrichtung addiert werden muss.
        Public StartOffsetX As Double 'Der Offsetwert welche auf den ersten Variabbllenwert der X-Richtung addiert werden muss
        Public StartOffsetY As Double 'Der Offsetwert welche auf den ersten Variabbllenwert der Y-Richtung addiert werden muss
        Public StartOffsetZ As Double 'Der Offsetwert welche auf den ersten Variabbllenwert der Z-Richtung addiert werden muss
        Public StartPlatz As Integer 'Der Startspannplatz an dem angefangen wird zu messen.
        ''' <summary>
        ''' Place counts per axis are Integers and the place spacing values below are Doubles. All
        ''' four start at 0.
        ''' </summary>
        Public Anzahl_X As Integer 'Anzahl der Spannplätze in horizontaler Richtung (X-Achse)
        Public Anzahl_Y As Integer 'Anzahl der Spannplätze in vertikaler Richtung (Y-Achse)
        Public Offset_X As Double 'Versatz der Spannplätze in horizontaler Richtung (X-Achse)
        Public Offset_Y As Double 'Versatz der Spannplätze in vertikaler Richtung (Y-Achse)
        Public AktuellerLaufPalette As Integer 'Aktueller Lauf 0=Einzellau, 1=Mehrfachlauf, 2=Palettenlauf
        Public ErsterLaufBeimNachmessenImPalettenlauf As Boolean 'False das Programm wurde schon mal in diesem Palettenlauf gemessen, True=erste Ausführung in dem aktuellen Palettenlauf
        ''' <summary>
        ''' Holds a string for single and pallet runs and a Liste_ pair (list and measurement job)
        ''' for multi runs, not one selector number.
        ''' </summary>
        Public GeladeneListe As LaufType 'Gibt an welche Art von Liste (Mehrfachlauf=1; Einzellauf=0; Palettenlauf=2) geladen wurde
        Public MessungImPalettenlaufAngehalten As Boolean 'Wenn gerade die MEssung angehalten wurde und nicht mehr weiter gemessen wird oder nicht, auch verwendet wenn die Taste überbrückung benutzt wird
        Public CurRow As Integer 'aktueller Zeilenwert
        Public PartNumberInRow As Integer 'Anzahl der Teile die in einer Zeile gemessen wird
        Public FirstFicturePlace As Boolean 'Wenn es der erste Platz ist oder nicht True=Erster Platz, False=Nicht erster Platz
        Public SaveCloseProgramOptionEverytime As Boolean
        Public StartBarcodeReadingByHand As Boolean 'Mittels Check-Box Angeben ob der Barcode manuel vom voraus gescannt werden kan oder nicht
        Public ReadBarcodeFromFile As Boolean 'True wenn ein Barcode von File gelesen werden kann
        Public BarcodeFileForReading As String 'Pfad zu der Datei
        ''' <summary>
        ''' Archiv zum speicher aller Einstellungen im Userordner
        ''' </summary>
        Public FolderAlleEinstellungen As String   'der Pfad wo alle Einstellungen gespeichert werden.
        ''' <summary>
        ''' Serves as the default for FolderAlleEinstellungen. It gets a trailing backslash only
        ''' after that default has been taken, and only when it is not empty.
        ''' </summary>
        Public FolderAlleUserEinstellungen As String 'der Pfad wo alle Einstellungen gespeichert werden.
        Public RemotePanel As TabPage
        Public UsedCPU As String   'Die CPU an welcher das programm gestartet wird

        Public ProgrammAuswahlSperren As Boolean 'Legt fest ob der benutzer das Programm vor dem start auuswählen darf oder nicht. Vor allem wichtig beim Einzellauf
        Public APP_Left As Double 'Letzte Positiom von links
        Public APP_Top As Double 'Letzte Positiom von oben
        Public APP_Height As Double 'Letzte Höhe des Fensters
        Public APP_Width As Double 'Letzte Breite des Fensters
        Public APP_Open As Boolean 'Ist das Fester geöffnet oder geschlossen, True wenn geöffnet, ansonsten immer False
        ''' <summary>
        ''' Auslesen des Ergebnis converter von diesem Pfad
        ''' </summary>
        Public FolderForErgebnisKonverterInfos As String 'Wo liegt die quelle 

        Public ProgrammAmEndeSchliessen As Boolean 'Soll das Programm am Ende immer geschlossen werden oder nicht
        Public VariableCurRunImPPAktuallisieren As Boolean 'Soll beim Messprogramm start und wenn es Variablen enthält, der Wert der Variuablem AktuellerLauf akutalisiert werden.
        Public KommentarVariableAktuallisieren As Boolean 'Soll beim Messprogramm start und wenn es Variablen enthält, der Wert der Variuablem AktuellerLauf akutalisiert werden.
        Public ProgrammMitDoppelklickStarten As Boolean 'Soll beim TImer aich ein .doppelklick vorgetäuscht werden.
        Public UebergebenImEinzelllauf As Boolean 'Nur um Doppelklick zu verhindern
        Public UebergebenImMehrfachlauf As Boolean 'Nur um Doppelklick zu verhindern
        Public UebergebenImPalettenlauf As Boolean 'Nur um Doppelklick zu verhindern
        Public LoadDefaultValuesPallet As Boolean 'Legt fest, ob die DefaultValues wirklich benutzt werden möchte
        Public EingabenFuerPlatz As Integer 'Anzahl der Teile im Palettenlauf
        ''' <summary>
        ''' Color fields start as Color.Empty, whose alpha is 0. A status drawn before these colours
        ''' are assigned therefore appears transparent.
        ''' </summary>
        Public FarbeNichtMessen As System.Drawing.Color 'Gibt den Status grau (nicht gemessen, bzw. immer noch zu messen) an
        Public FarbeMessen As System.Drawing.Color 'Gibt den Status orange (wird gerade gemessen) an 
        Public FarbeGemessen_IO As System.Drawing.Color 'Gibt den Status grün (fertig gemessen, bzw. alles in ordnung) an
        Public FarbeGemessen_NIO As System.Drawing.Color 'Gibt den Status rot (fertig gemessen, bzw. Toleranz überschritten und nicht innerhalb toleranz gemessen) an
        Public FarbeGemessen_Crit As System.Drawing.Color 'Gibt den Status gelb (fertig gemessen, bzw. Toleranz überschritten und kritischer Messwert) an
        Public FarbeInMessung As System.Drawing.Color 'Gibt den Status rötlich an. Wird nach einen Programmstart benutzt um anzugeben das eine Messung läuft
        Public FarbeGemessen_IOEinzell As System.Drawing.Color 'Gibt den Status dunkelgrün (fertig gemessen, bzw. alles in ordnung) an
        Public FarbeGemessen_NIOEinzell As System.Drawing.Color 'Gibt den Status dunkelrot (fertig gemessen, bzw. Toleranz überschritten und nicht innerhalb toleranz gemessen) an
        Public FarbeGemessen_CritEinzel As System.Drawing.Color 'Gibt den Status schmutzig gelb (fertig gemessen, bzw. Toleranz überschritten und kritischer Messwert) an
        Public FarbeFrei As System.Drawing.Color 'Gibt den Status dunkelgelb für von und bis programm, als zweite wählbare farbe an
        Public FarbeGesperrt As System.Drawing.Color 'Gibt den Status hellgrün für von und bis programm, als zweite wählbare farbe an
        Public Zeit_ProgrammStart As Integer 'Die Sekunden verzögerung, in der die Lizenzsoftware nach der inaktivität de PCDMIS starten soll
        Public Zeit_ProgrammEnde As Integer 'Die Sekuden, die die Lizenzsoftware benötigt bis das Programm vollständig geschlossen ist
        Public VerzoegerungsZeitBeimBCStart As Integer 'Die Verzögerungszeit, bis das PCDMIS nachdem der Barcode gescannt wurde gestartet werden soll, bzw. nach welcher Zeitdifferenz das PCD gestartet wird
        Public PCDMIS_Unsichtbar As Boolean
        Public PCDMIS_AutoStart As Boolean
        Public ProbeValidation As Boolean
        Public AssignmentParsing As Boolean
        Public APPImmerVorne As Boolean 'Soll das Programm immer im Vordergrund angezeigt werden
        Public BarCodeImmerWaehlbar As Boolean 'False=nicht wählbar, True=Wählbar
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf As Boolean 'Soll beim Scannen der Bestätigungsschaltfläche vor dem Start angezeigt werden?
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf As Boolean
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf As Boolean
        Public BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf As Boolean
        Public BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf As Boolean

        ''' <summary>
        ''' Restart, NextMR and Abort are separate Booleans, so the type itself does not stop more
        ''' than one being True. Pallet and multi runs each keep their own set.
        ''' </summary>
        Public AbortOptionsPallet As AbortOptions_ 'Legt fest was beim Palletrun bei einen Abbruch eines Messprogramms passieren soll
        Public AbortOptionsMulti As AbortOptions_ 'Legt fest was beim Multirun bei einen Abbruch eines Messprogramms passieren soll

        Public APP_Minimieren As Boolean 'Legt fest, ob das Programm gleich nach dem Start minimiert werden soll oder nicht
        Public StartMitBarCodeActiv As Boolean 'Soll automatisch das Barcodefeld aktiviert werden oder nicht
        Public APP_WindowState As Integer 'Gibt an in welchem Status das Programm momentan ist (1=Maximiert, 2=Minimiert)
        Public ProbeDialogExists As Boolean 'Der Tastertest soll gestartet werden oder nicht
        Public curAPP_WindowState As Integer 'Der akutelle Fensterstatus des Programms
        Public EinstellungenPasswort As String 'Das Passwort für eine geschützte Oberfläche
        Public ProgrammkopiePfad As String 'Der PFad zu welchen die Dateikopie für dies Messung stattfindet.
        Public ProgrammkopiePfadGesetzt As Boolean 'True wenn gesetzt
        Public AufBarCodeFokusSetzen As Boolean 'legt fest ob nach der dauer des letzten Status oder automatisch der focus auf das Barcodefeld gesetzt werden sol
        Public AnzeigeDauerBarcodeStart As Integer 'Legt fest wie lange eine Anzeige nach dem Scannen von immer wählbaren Barcode angezeigt wird
        Public BildBeiBCAnzeigen As Boolean 'Wenn die Einstellung geladen oder neu gesetz wird, dann beim 1. Mal noch das Bild anzeigen, danach nicht mehr. False=kein Bild, True, Bild anzeign bei der ersten bestätigung des Barcodes
        ''' <summary>
        ''' Name_1 to Name_4 are Integers, each paired by number with the PfadTeil string of the
        ''' same index.
        ''' </summary>
        Public Name_1 As Integer 'Gibt die Stelle an wo eine ID für den Prgrammpfad zu finden ist
        Public Name_2 As Integer
        Public Name_3 As Integer
        Public Name_4 As Integer
        Public PfadTeil_1 As String 'Gibt die zu nutzende ID für den Prgrammpfad an um die Quelle dafür zu finden
        Public PfadTeil_2 As String
        Public PfadTeil_3 As String
        Public PfadTeil_4 As String
        ''' <summary>
        ''' Chooses the store for the settings and for saved lists: True means the INI folder, False
        ''' the registry. The flag itself is always written to the registry, and EinstellungenLesen
        ''' sets it to False when the INI folder is missing.
        ''' </summary>
        Public APPEinstellungenPfadWaehlbar As Boolean 'True=der Pfad kann in den Einstellungen angegeben werden; False= der Pfad wird am Programm angegeben und ist nicht working dir
        Public SettingsReadOnly As Boolean
        Public MessungMitLokalerProgrammKopie As Boolean 'Soll beim Start eines Palettenlaufes mit Plate icker eine Kopie angelegt werden oder nicht, um von 2 PC's die selbe Messung mit dem selben Programm durchzuführen.
        Public KurzberichtAnzeigen As Boolean 'Wenn eine Verison geladen wird die Kurzübrsicht schon anzeigen, wenn event. lol Vbackup mit kurzbericht ist
        Public LogDateiSchreiben As Boolean 'Soll eine Logdatei mit infos gespeichert werden wahr/Falsch
        Public NachLadenVomProgrammZuVorrichtungWechseln As Boolean 'Soll nach dem Laden eines Programms in die Zeichnungsansicht der Vorrichtung geewchselt werden
        Public ShowImageAfterLoadRoutine As Boolean 'Soll das Bild bei jeder ersten Messung im Palettenlauf erscheinen wenn wahr/Falsch oder nicht bei einem Skip Teil Mit der Leertaste
        Public ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen As Boolean 'Der Benutzer erhält im Startdialog bei Start des Plattenlaufes für jede Variable und für jeden Platz schon den letzten Wert aus der Variablendatei vorgeschlagen wenn falsch/wahr
        '''<summary>
        ''' Soll mit einem Plate in die Kopie erstellt werden Ja = Kopie nein = Originalprogramm
        '''</summary>
        Public ProgrammkopieAnlegen As Boolean
        Public BarcodeNichtSplitten As Boolean
        Public StartProgrammNameEinfachlauf As String 'Der NAme des Programmes, welches nach dem Einscannen des Plates automatisch gestartet werden soll
        Public StartProgrammNamePalettenlauf As String 'Der NAme des Programmes, welches nach dem Einscannen des Plates automatisch gestartet werden soll
        Public NachEinscannenImmerEinProgrammStartenEinfachlauf As Boolean 'Legt fest, ob das einscannen von irgendeinen Barcode ein vorangeleg tes PP automatisch startet
        Public NachEinscannenImmerEinProgrammStartenPalettenlauf As Boolean 'Legt fest, ob das einscannen von irgendeinen Barcode ein vorangeleg tes PP automatisch startet

        Public ParameterEingabemoeglichkeitBeiPalettenlaufSperren As Boolean 'Legt fest, ob die Möglichkeit vorhanden ist nach einen Palettenlaufstart nachträglich Parameter zu ändern, wenn false Parameter erstellen erlaubt. Einfachlauf = Immer erlaubt wenn keine Parameter vorhanden sind und IMMER 
        Public StartMitListeMehrfachlauf As Boolean 'Der Multipallet wurde mit eine Liste geladen Start
        Public StartMitListePalettenlauf As Boolean 'Der Multipallet wurde mit eine Liste geladen Start
        Public NachProgrammStartRemotePanelAktivierenEinfachlauf As Boolean 'Legt fest,Das der oder die zu messenden Teile aktiv sind nachdem ein Palettenlauf gestartet wurde
        Public NachProgrammStartRemotePanelAktivierenMehrfachlauf As Boolean 'Legt fest,Das der oder die zu messenden Teile aktiv sind nachdem ein Palettenlauf gestartet wurde
        Public NachProgrammStartRemotePanelAktivierenPalettenlauf As Boolean 'Legt fest,Das der oder die zu messenden Teile aktiv sind nachdem ein Palettenlauf gestartet wurde
        Public RemotePanelEnabled As Boolean 'Wird bestimmt wenn die XMl-Datei geladen wird

        Public LetzteVariablenAutomatischUebernehmen As Boolean 'Soll wen keine Versatzvariablen vorhanden sind nur die Varialen verwenden welche ich beim Start eintragen um keine weiteren Spannplätze anmessen zu können oder nicht
        Public ErsteVariablenEingabeUebernommen As Boolean 'Soll wen keine Versatzvariablen vorhanden eijnaml die eingaben der Variablen einmal die Variablen gesetzt werden und starten  oder nicht
        Public CloseRoutineWhenConfigDone As Boolean 'Legt fest, ob nach dem erstellen der Konfigurationsdatei das Programm automatisch geschlossen werden soll, oder ob es offen bleibt
        Public AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren As Integer 'Legt die Anzahl der Zeilen fest die beim neu laden des Programms nach dem neu schreiben der Variablen Deklaration durchsucht werden soll um ein Versteck des Marker zu finden
        Public ProgrammDefaultPath As String 'Gibt den Pfad zu den Programmen an
        Public RunExternalApplication As AppStart
        ''' <summary>
        ''' An unassigned Result equals EnumResult.Undefined, because that member has the value 0.
        ''' </summary>
        Public Result As EnumResult 'Das Resultat Gut, Kritisch, NIO entsprechend an, Bei einem - 1 gibt es gar keine Anzzeigen sondern zeigt immer das Programm an

        Public ShowClampingNumber As Boolean 'Legt fest, oobr die Überschrift am Bild eingefügt werden soll oder nicht
        Public ClampingNumSize As Double
        Public OriginAfterAbortMulti As Boolean 'Soll nach einem Abbruch, entweder vom Bediener oder von Maschine ausgelöst wurde, eine Origin gemacht werden oder nicht Bei true Origin nach Stop Multi
        Public OriginAfterAbortPallet As Boolean 'Soll nach einem Abbruch, entweder vom Bediener oder von Maschine ausgelöst wurde, eine Origin gemacht werden oder nicht Bei True Origin nach Stop Pallet
        Public IgnorePcdMsg As IgnorePcdMsg_ 'Speichert welche MSG-Meldungen ausgelassen werden sollen
        Public UseOptions As String 'Legt fest, welche Einstellungen benutzt werden sollen
        Public UpdateRootUrl As String 'Die Adresse der Seite, auf der nach einem neuen Setup gesucht wird


        Public MultiplePallet As Multiple_Pallet '* to calibrate different palettes into prg

    End Structure

    ''' <summary>
    ''' Nine hook points, each an Options_ with its own Use flag and method string, so every hook is
    ''' switched and configured independently.
    ''' </summary>
    Public Structure AddOnn
        Public UseAddOnStartOfOperatorInterface As Options_
        Public UseAddOnBeforeProgramStart As Options_
        Public UseAddOnBeforeProgramClose As Options_
        Public UseAddOnIfProgramClosed As Options_
        Public UseAddOnAfterCreatingFileForSettingsByPalletRun As Options_
        Public UseAddOnAfterReceivedDataFromBarCodeReader As Options_
        Public UseAddOnAfterReceivedDataFromBarCodeReaderForTextBox As Options_
        Public UseAddOnAfterPartProgramWasOpen As Options_
        Public UseAddOnAfterClosingOfPictureForm As Options_
    End Structure

    ''' <summary>
    ''' ListOfUsedMethod is a single string, not a collection. Use starts False, so every hook is
    ''' off until set.
    ''' </summary>
    Public Structure Options_
        Public Use As Boolean
        Public ListOfUsedMethod As String
    End Structure

    Structure BCStatus_
        Public ActivateLastStatus As Boolean 'Legt fest ob die Auforderung ob es nach dem scannen des Bc das starten gestartet werden soll, kommen soll.
        Public LastStatus As Boolean
    End Structure

    Public Structure AbortOptions_
        Public Restart As Boolean
        Public NextMR As Boolean
        Public Abort As Boolean
    End Structure

    Public Structure IgnorePcdMsg_

        Public MoveWristPallet As Boolean 'Wahr PCDMIS erkennt, dass der Wrist bewegt werden muss um zum Beispiel ein Werkzeug Wclear aus zu füren. Die Meldung wird nicht gezeigt. Falsch = wird gezeigt
        Public MoveWristMulti As Boolean '--

    End Structure

    Public Structure Multiple_Pallet
        Public InitDir As String '* mask for initial search
        Public Enabled As Boolean '* set true for directory exists and at startup user want to use it
        Public UseAtStart As Boolean '* set true for use at startup
        Public UseDefinedStartOffset As Boolean '* set true for shift from initial point (the values start from 0 or 1)
        Public PresetDefinedStartOffset As Boolean '* set true for use at startup
        Public IgnoreDefinedStartOffsetCount As Boolean '* for the first time the count of the object must be ignored
    End Structure

    Public Structure AppStart
        Public Run As Boolean
        Public AplicationFullName As String
    End Structure

    ''' <summary>
    ''' Undefined is 0, so it is also the value of any unassigned EnumResult field. Good, Critical
    ''' and OOT follow as 1 to 3.
    ''' </summary>
    Public Enum EnumResult As Integer
        Undefined = 0
        Good = 1
        Critical = 2
        OOT = 3
    End Enum

    ''' <summary>
    ''' Positions of the process-list texts in Lng.KommentareFuerMSGBOX.
    ''' </summary>
    Public Enum ETextlanguageMessageBox As Integer
        Anzeige_Der_Prozesse = 122
        Liste_Der_Prozesse_1 = 123
        Liste_Der_Prozesse_2 = 124
    End Enum

    ''' <summary>
    ''' Single and pallet runs need only one string, while multi runs keep two values, the list and
    ''' the measurement job, in a nested Liste_.
    ''' </summary>
    Public Structure LaufType
        Public Einzellauf As String
        Public Palettenlauf As String
        Public Mehrfachlauf As Liste_
    End Structure

    Public Structure Liste_
        Public Liste As String
        Public Messauftrag As String
    End Structure

    ''' <summary>
    ''' Each run type has its own width and height pair, so picture sizes can differ between single,
    ''' multi and pallet runs.
    ''' </summary>
    Public Structure BildGroesse
        Public Einzellauf As BildParameter
        Public Mehrfachlauf As BildParameter
        Public Palettenlauf As BildParameter
    End Structure

    Public Structure BildParameter
        Public Breite As Integer
        Public Hoehe As Integer
    End Structure

    Public Structure Position_
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>
    ''' Selects how Trennmuster splits a barcode: by separator (0) or by length (1). Because 0 is
    ''' the default, a new Trennmuster starts as NachTrennzeichen.
    ''' </summary>
    Public Enum MusterTypes As Integer
        NachTrennzeichen = 0
        NachLaenge = 1
    End Enum

    ''' <summary>
    ''' All five arrays are String arrays, including the section lengths and starts, and are Nothing
    ''' until created. VariablenAnzahl is stored separately and is not derived from their lengths.
    ''' </summary>
    Public Structure Trennmuster
        Public MusterType As MusterTypes
        Public TrennString As String
        Public VariablenAnzahl As Integer
        Public VariablenIDs() As String
        Public VariablenNummern() As String
        Public VariablenWert() As String
        Public AbschnittsLaenge() As String
        Public AbschnittStart() As String
    End Structure

    Public License As LicenseData 'License Structure
    ''' <summary>
    ''' Reads the executable's version again, independently of FileInfo, and keeps only the major
    ''' part that AppVersion leaves out.
    ''' </summary>
    Public LicenseVersion As Integer = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath).FileMajorPart

    Public MSGBOXCommentsApplicationInformations As New MSGBoxComments_ApplicationInformations  'Add for messages informations
    Public Structure LicenseData
        Public gintProductCode As Integer
        Public EKLizenzGueltig As Boolean
    End Structure

    ''' <summary>
    ''' Each message group is a String array that is Nothing until assigned. CurLanguage names the
    ''' active language.
    ''' </summary>
    Public Lng As Language 'Die Sprache aller Meldungen im Programm
    Public Structure Language
        Public CurLanguage As String 'Die aktuelle Sprache
        Public Menu() As String
        Public Registerkarten() As String
        Public BarCode() As String
        Public PPAbbruch() As String
        Public Bildanzeige() As String
        Public Einstellungen() As String
        Public InfoUeber() As String
        Public Passwort() As String
        Public SpeichernMarkiert() As String
        Public Startanzeige() As String
        Public KommentareFuerMSGBOX() As String
        'HyperAlignment
        Public SpeichernLadenMenu() As String
        Public PalettenlaufKonfigurieren() As String
        Public PalettenlaufWerteDerVariablen() As String
        Public Spaltenauswahl() As String
        Public AnzeigeWarten() As String

        Public ListeDerProzesseEinrichten() As String

        Public Lizenz() As String
        Public LicenseRequest() As String
        Public ChangeRoutinePath() As String

        'WPF
        Public Context() As String
        '====
    End Structure

    Public WKSFuerPalettenVersatz As String 'Gibt die Datei an für den versatz
    Public WKSFileFuerPalettenVersatz As String 'Die aktuell geladene Datei mit der Plattenliste
    Public PlatzDerXYZVariablen As Integer      'Der Spannheltenplatz

    Public Auswahl As String 'Die Liste für die Auswahl der Programme nach dem ENtfernen und anhäufen der Ebenenzahlen 


    'Labels zu globalen Variablen machen, damit der Wert mehrfach verwendet werden kann.
    Public LaufvariablenPalettenlauf(,) As String   'Dies ist für die Variablen wenn NUR der Palllet_Run aktiv ist.

    Public DefinierteAnzahlDerProgramme As Integer 'Die Anzahl der definierten Programme in den Einstellungen 

    Public PPcopie As String
    Public dX As Double
    Public dY As Double
    Public dZ As Double

    'ImPP-Offsetwerte
    Public ImPP_dX As Double
    Public ImPP_dY As Double
    Public ImPP_dZ As Double


    'Variab für PalettenDefinierte Variablen
    Public PalettenDeklarierteVariablen() As Variablen_
    Public PalettenDeklarierteBereiche() As Variablen_
    Public MaximaleAnzahlImSGGrid As Integer 'Die maximale Anzahl der Spannplätze im Grid (Excette'Tabelle
    Public HoeheGridPalettenLauf As Integer
    Public AuflistungDerAuswahlDerChckBoxen() As Object
    Public AusgewaehlteSpalte As Integer
    Public LetzteSpalte As Integer
    Public LetzteZeile As Integer
    Public StartSpannplatz As Integer
    Public FirstPalletPlace As Integer
    Public AnzahlDerTeile As Integer
    Public PP_Bild As String
    Public LastPicOnMultipelRunStart As Bitmap
    Public FixturePicturePalettenlauf As Bitmap 'Das Bild im Palletrun.
    ''' <summary>
    ''' The one shared Trennmuster. As a structure it starts with MusterType NachTrennzeichen and
    ''' all its arrays Nothing.
    ''' </summary>
    Public BarcodeSplitParameter As Trennmuster
    Public MitTasterkombinationGestartet As Boolean
    Public WarnGrenzeLocal As String
    Public AppAsAdmin As Boolean
    Public DebugMode As Boolean
    Public LogFileName As String
    Public SettingsMovedToPublic As Boolean
    Public ChangeFirstCaption As Boolean
    Public ParameterFehlen As Boolean
    Public MRNotFound As Boolean
    Public PcdWillRestart As Boolean
    Public PcdMsg As ClsPcdMsg

    'Dies ist für die ENr auf dem Forumalr frei.
    Public Structure Variablen_
        Public Name As String 'Der Name der Varialen, welche bei der Gruppierung geändert werden kann
        Public VorauswahlString As String 'Der Wert welcher immer reingeschrieben werden soll, damit ich mir platz sparen kann.
        Public BeimStartNullen As Boolean 'Soll bei jedem Messstart die Variable genullt werden oder immer gleich belassen werden
        Public Kommentar As String 'Ist ein Kommentar in der INI zu der Variable hinterlegt, dann wird er hier abgelegt
        Public ForAll As Boolean 'Legt fest ob das Feld immer freigeschalten ist oder Themen spezifisch ist, und wenn sie sich ändern wird
    End Structure




    Public CurTip As String

    ''' <summary>
    ''' Keeps a separate string for single, multi and pallet runs; all three are Nothing until
    ''' assigned.
    ''' </summary>
    Public CfgFile As CfgFile_
    Structure CfgFile_
        Public Single_ As String
        Public Multi_ As String
        Public Pallet_ As String
    End Structure

    Public StartPictureShowed As Boolean
    Public MRManuelLoaded As Boolean
    ''' <summary>
    ''' Declared without New, unlike GesetztBereiche, so it is Nothing until a list is assigned.
    ''' Enumerating it before then throws.
    ''' </summary>
    Public PalletPlaces As List(Of Integer)
    Public WrongSchema As Boolean
    Public PcdWinExecDlghWnd As Integer
    Public Tool_Tip As ToolTip
    ''' <summary>
    ''' A compile-time constant, so its value is fixed into every use at build time rather than read
    ''' at run time.
    ''' </summary>
    Public Const CpyExt As String = "_copy"
    Public ExtraFiles As AdditionalFiles

    Public StartCode As ClsStartCode
    Public MultiPallet As PalletRun.Multi
    ''' <summary>
    ''' Like PalletPlaces, this list is Nothing until a List(Of Integer) is assigned to it.
    ''' </summary>
    Public Pallets As List(Of Integer)
End Module
