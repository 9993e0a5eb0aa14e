' Shared, program-wide state lives in this module: settings, run lists, variable tables, language
' texts, the library objects for the measuring software, and version strings. It also declares the
' value types that group this state. Every field is Public at module level, so any form or routine
' reads and writes the same single instance without passing it along. Only the version fields,
' FileInfo and the New List fields get values here. They are set when the module first
' initializes, in declaration order. Arrays, lists without New, bitmaps and object references stay
' Nothing until other code assigns them.
Imports PCDLRN
Imports System.Drawing.Bitmap
Imports System.Windows.Forms
Imports PCDMIS_OI.PalletRun
Imports Engine_PCDLRN
Module MdlDeclarations
    ''' <summary>
    ''' PCD_ is a Structure, so statements such as PCD.App = x change this shared field in place.
    ''' Copying PCD into a local copies the fields, but the copy still points at the same library
    ''' objects.
    ''' </summary>
    Public PCD As PCD_

    Public PfadExterneWKS As String
    Public FensterStatus As String
    Public AnzahlProgramme As Integer
    Public RoutineSourcePath As String
    Public ProgrammVerzeichnis As String
    Public MessauftragLaeuft As Boolean
    Public ListeDerNichtGeschlossenenProzesse As String
    Public GestartetMitCommandZeile As Boolean
    Public APPAdresse As String
    Public GepruefterPfad As String
    Public ProgrammAbgebrochenManuellGeschlossen As Boolean
    Public MainKey As String
    Public PP_Geöffnet As Boolean
    Public mye As Integer
    Public Fortschritt As Integer
    Public intX As Integer
    Public Freigabe As Boolean
    Public AlteFreigabe As Boolean
    Public FilterGestartet As Boolean
    Public ListeLadenGestartet As Boolean
    Public FilterKrit As String
    Public GeladeneListeGeaendert As Boolean
    Public GeladeneListeListeGeaendert As Boolean
    Public GeladenePalettenlaufProgrammListeGeaendert As Boolean
    Public PfadPPStarten As String
    Public PfadPalettenlaufStarten As String
    Public PfadImportGUIEinzelllauf As String
    Public PfadImportGUIMehrlauf As String
    Public PfadBildEinzelllauf As String
    ''' <summary>
    ''' Until it is assigned, every Breite and Hoehe inside PictureSize is 0, because nested
    ''' structures start zero-filled.
    ''' </summary>
    Public PictureSize As BildGroesse

    Public LearnHitsManualyOnFirstPlace As Boolean
    Public IndexLABELCMDForPalRun As Integer

    '*****************************************************
    Public LicenseVersion As Integer = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath).FileMajorPart
    ''' <summary>
    ''' AppVersion reads this field, so it must stay declared above AppVersion. Moving it lower
    ''' would make AppVersion's initializer see Nothing.
    ''' </summary>
    Private ReadOnly FileInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath)
    '*****************************************************


    Public LogFileName As String
    Public WarnGrenzeLocal As String
    Public AppAsAdmin As Boolean
    Public DebugMode As Boolean
    ''' <summary>
    ''' The major part is left out: for a file version a.b.c.d, String.Concat turns the three
    ''' integers into the text "b.c.d".
    ''' </summary>
    Public AppVersion As String = String.Concat(FileInfo.FileMinorPart, ".", FileInfo.FileBuildPart, ".", FileInfo.FilePrivatePart)
    ''' <summary>
    ''' FullVersion depends on AppVersion already being set, which the declaration order guarantees.
    ''' The result is the product name, one space, then AppVersion.
    ''' </summary>
    Public FullVersion As String = String.Format("{0} {1}", System.Windows.Forms.Application.ProductName, AppVersion)

    '*****************************************************************
    ' Position der Maus bei Reporterfassung
    '*****************************************************************
    Public curMausPosX As Integer
    Public curMausPosY As Integer

    '******************************************************************
    ' Variablen Programm infos aus Datei lesen
    '******************************************************************

    Public ListStatus() As Integer
    Public ListeBild() As String
    Public ListeProgramm() As String
    Public ListePfadProgramm() As String
    Public ListeBC() As String
    ''' <summary>
    ''' ListeListe, ListeBildListe and ListePfadListe have no As clause, so their elements are
    ''' Object and any value can be stored without conversion.
    ''' </summary>
    Public ListeListe()
    Public ListeBildListe()
    Public ListePfadListe()
    Public GewaehlteZeile As Integer
    Public ListeAenderungStand As Boolean
    Public KeineSchaltflaechen As Boolean
    Public APP_WirdGeschlossen As Boolean
    Public EinstellungenAktuelleQuelle As Boolean
    Public ListeWirdGeladen As Boolean
    Public WerteEingegebenUndBestaetigt As Boolean
    Public ParameterFehlen As Boolean
    Public MRNotFound As Boolean
    Public PcdWillRestart As Boolean
    ''' <summary>
    ''' GesetztVariablen is a two-dimensional String array. ReDim Preserve can only change its last
    ''' dimension, so only that dimension can grow while keeping existing entries.
    ''' </summary>
    Public GesetztVariablen(,) As String ' Variablen und gesetzte Variablen
    ''' <summary>
    ''' GesetztBereiche and DateienSammlung are created during module initialization. They can be
    ''' used without a Nothing check unless some code assigns Nothing to them.
    ''' </summary>
    Public GesetztBereiche As New List(Of String) ' Bereiche und definierte Variablen
    Public DateienSammlung As New List(Of String)
    Public AnzahlDerSpannplaetze As Integer
    Public AnzahlDerBereiche As Integer
    Public AnzahlDerVariablen As Integer
    Public ProgrammUhrsprung As String
    Public BildGruppe As String
    Public StepCounter As Integer
    Public InfoUeberAPP As String

    Public WartenAufMessauftrag As String
    Public MessauftragErgfolgreich As String
    Public MessauftragWirdAusgefuehrt As String
    Public MessauftragWurdeUnterbrochen As String

    Public PPIn As Integer
    Public ListeGeladen As Boolean
    Public Listenpfad As String
    Public StartArt As String
    Public RechnerName As String
    Public BenutzerName As String
    Public sh
    Public FPosX As Integer
    Public FPosY As Integer
    Public AnzahlDerAuswertungenInEKDatei As Integer
    Public GestartetAus As String
    Public AktuellerLauf As Integer
    Public AnzahlDerOOTMerkmale As Integer
    Public PicWithRMClick As Boolean
    ''' <summary>
    ''' APPSetting is a structure. Assigning it to a local or passing it ByVal gives a full copy, so
    ''' changes to the copy never reach the shared settings. Nested members such as
    ''' APPSetting.MultiplePallet.Enabled can be set directly through this field.
    ''' </summary>
    Public APPSetting As Einstellung
    Public InputAfterFirstInputMenu As Boolean
    Public License As LicenseData

    Public Lng As Language

    Public WKSFuerPalettenVersatz As String
    Public WKSFileFuerPalettenVersatz As String

    'fuer variablen Ausgabe 
    Public PlatzDerXYZVariablen As Integer
    Public Auswahl As String
    Public PPcopie As String


    Public dX As Double
    Public dY As Double
    Public dZ As Double
    Public ImPP_dX As Double
    Public ImPP_dY As Double
    Public ImPP_dZ As Double

    ''' <summary>
    ''' These Variablen_ arrays are Nothing until sized. Each element starts with Name,
    ''' VorauswahlString and Kommentar set to Nothing and with both flags False.
    ''' </summary>
    Public PalettenDeklarierteVariablen() As Variablen_
    Public PalettenDeklarierteBereiche() As Variablen_
    Public MaximaleAnzahlImSGGrid As Integer
    Public HoeheGridPalettenLauf As Integer
    ''' <summary>
    ''' No As clause is given, so the elements are Object.
    ''' </summary>
    Public AuflistungDerAuswahlDerChckBoxen()
    ''' <summary>
    ''' LaufvariablenPalettenlauf is a second two-dimensional String array, so the same ReDim
    ''' Preserve limit on its first dimension applies.
    ''' </summary>
    Public LaufvariablenPalettenlauf(,) As String
    Public DefinierteAnzahlDerProgramme As Integer
    Public AusgewaehlteSpalte As Integer
    Public LetzteSpalte As Integer
    Public LetzteZeile As Integer
    Public StartSpannplatz As Integer
    Public FirstPalletPlace As Integer
    Public AnzahlDerTeile As Integer
    Public PP_Bild As String

    'für Versatz-option
    Public LastPicOnMultipelRunStart As Bitmap
    ''' <summary>
    ''' Both bitmaps are Nothing until assigned.
    ''' </summary>
    Public FixturePicturePalettenlauf As Bitmap


    '********************************************
    Public BarcodeSplitParameter As Trennmuster
    ''' <summary>
    ''' Multiple_Pallet is held as Einstellung.MultiplePallet. In a settings record that has not
    ''' been filled, InitDir is Nothing and all five flags are False.
    ''' </summary>
    Public Structure Multiple_Pallet
        Public InitDir As String
        Public Enabled As Boolean
        Public UseAtStart As Boolean
        Public UseDefinedStartOffset As Boolean
        Public PresetDefinedStartOffset As Boolean
        Public IgnoreDefinedStartOffsetCount As Boolean

    End Structure


    Public MitTasterkombinationGestartet As Boolean

    ''' <summary>
    ''' Einstellung keeps two separate copies of this type, AbortOptionsPallet and
    ''' AbortOptionsMulti. Nothing here makes Restart, NextMR and Abort mutually exclusive, so any
    ''' combination can be stored.
    ''' </summary>
    Public Structure AbortOptions_
        Public Restart As Boolean
        Public NextMR As Boolean
        Public Abort As Boolean
    End Structure

    ''' <summary>
    ''' Einstellung is the settings record kept in APPSetting. Because it is a value type, a new
    ''' instance has every Boolean False, every number 0, every String Nothing and every Color
    ''' Color.Empty.
    ''' </summary>
    Public Structure Einstellung

        Public BCFrei As Boolean
        Public OldFolderAlleUserEinstellungen As String
        Public OffsetWertZumHochzaehlen As String
        Public TabRichtungVariablenPalettenlauf As String
        Public FicturePlaceResetPalettenlauf As Boolean

        Public ProgrammQuelle As String
        Public WirdGemessen As Boolean
        Public IsBETAVersion As Boolean
        ''' <summary>
        ''' UseAddOns nests AddOnn, which holds nine Options_ entries. Each entry can be switched on
        ''' separately.
        ''' </summary>
        Public UseAddOns As AddOnn
        Public BarCodeStatus As BCStatus_

        ' zu messende Menge
        Public Lauftyp As String
        Public PCDLRNProcessRestart As Boolean
        Public PartProgramStartCounter As Integer
        Public WarnGrenze As String ' Warngrenze Cpk in % 
        Public ShutDownCounter As Integer ' Anzahl der durchzuführender Messaufträge
        Public WaitTimeOnStartPCDMIS As Integer
        Public CancelTraceName As String
        Public ProgrammeFilternNach As Integer
        Public SpannplatzRichtung As String
        Public ReihenRichtung As String
        ''' <summary>
        ''' The counts and offsets in each direction are independent fields. This structure does not
        ''' check that they agree with each other.
        ''' </summary>
        Public SpannplatzRichtungAnzahlDerVersaetze As Integer
        Public ReihenRichtungAnzahlDerVersaetze As Integer


        Public SpannplatzRichtungOffset As Double
        Public ReihenRichtungOffset As Double
        Public StartOffsetX As Double
        Public StartOffsetY As Double
        Public StartOffsetZ As Double
        Public StartPlatz As Integer
        Public Anzahl_X As Integer
        Public Anzahl_Y As Integer
        Public Offset_X As Double
        Public Offset_Y As Double
        Public AktuellerLaufPalette As Integer
        Public ErsterLaufBeimNachmessenImPalettenlauf As Boolean

        ''' <summary>
        ''' GeladeneListe holds one string each for the single and pallet runs, and a Liste_ pair
        ''' for the multiple run.
        ''' </summary>
        Public GeladeneListe As LaufType
        Public MessungImPalettenlaufAngehalten As Boolean

        Public CurRow As Integer ' Aktuelle Zeile 
        Public PartNumberInRow As Integer
        Public FirstFicturePlace As Boolean

        Public SaveCloseProgramOptionEverytime As Boolean
        Public StartBarcodeReadingByHand As Boolean
        Public ReadBarcodeFromFile As Boolean
        Public BarcodeFileForReading As String

        Public FolderAlleUserEinstellungen As String
        Public UsedCPU As String
        Public ProgrammAuswahlSperren As Boolean

        Public APP_Left As Double
        Public APP_Top As Double
        Public APP_Height As Double
        Public APP_Width As Double
        Public APP_Open As Boolean
        Public FolderForErgebnisKonverterInfos As String
        Public ProgrammAmEndeSchliessen As Boolean
        Public VariableCurRunImPPAktuallisieren As Boolean
        Public KommentarVariableAktuallisieren As Boolean
        Public ProgrammMitDoppelklickStarten As Boolean
        Public UebergebenImEinzelllauf As Boolean
        Public UebergebenImMehrfachlauf As Boolean
        Public UebergebenImPalettenlauf As Boolean
        Public LoadDefaultValuesPallet As Boolean
        Public EingabenFuerPlatz As Integer


        ''' <summary>
        ''' Color is a structure that defaults to Color.Empty, which has alpha 0. Any of these
        ''' colours left unset therefore draws as transparent.
        ''' </summary>
        Public FarbeNichtMessen As Drawing.Color
        Public FarbeMessen As Drawing.Color
        Public FarbeGemessen_IO As Drawing.Color
        Public FarbeGemessen_NIO As Drawing.Color
        Public FarbeGemessen_Crit As Drawing.Color
        Public FarbeInMessung As Drawing.Color
        Public FarbeGemessen_IOEinzell As Drawing.Color
        Public FarbeGemessen_NIOEinzell As Drawing.Color
        Public FarbeGemessen_CritEinzel As Drawing.Color
        Public FarbeFrei As Drawing.Color
        Public FarbeGesperrt As Drawing.Color
        Public Zeit_ProgrammStart As Integer
        Public Zeit_ProgrammEnde As Integer
        Public VerzoegerungsZeitBeimBCStart As Integer
        Public PCDMIS_Unsichtbar As Boolean
        Public PCDMIS_AutoStart As Boolean
        Public APPImmerVorne As Boolean
        Public BarCodeImmerWaehlbar As Boolean
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungEinfachlauf As Boolean
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungMehrfachlauf As Boolean
        Public BestaetigungBeiPPStartMitBCOhneBestaetigungPalettenlauf As Boolean
        Public BestaetigungBeiPPStartManuellOhneBestaetigungEinfachlauf As Boolean
        Public BestaetigungBeiPPStartManuellOhneBestaetigungPalettenlauf As Boolean
        ''' <summary>
        ''' These are copies of AbortOptions_, so changing one run type's options never changes the
        ''' other's.
        ''' </summary>
        Public AbortOptionsPallet As AbortOptions_
        Public AbortOptionsMulti As AbortOptions_
        Public APP_Minimieren As Boolean
        Public StartMitBarCodeActiv As Boolean
        Public APP_WindowState As Integer
        Public ProbeDialogExists As Boolean
        Public curAPP_WindowState As Integer
        Public EinstellungenPasswort As String
        Public ProgrammkopiePfad As String
        Public ProgrammkopiePfadGesetzt As Boolean
        Public AufBarCodeFokusSetzen As Boolean
        Public AnzeigeDauerBarcodeStart As Integer
        Public BildBeiBCAnzeigen As Boolean
        Public Name_1 As Integer
        Public Name_2 As Integer
        Public Name_3 As Integer
        Public Name_4 As Integer

        Public PfadTeil_1 As String
        Public PfadTeil_2 As String
        Public PfadTeil_3 As String
        Public PfadTeil_4 As String

        Public APPEinstellungenPfadWaehlbar As Boolean
        Public FolderAlleEinstellungen As String
        Public MessungMitLokalerProgrammKopie As Boolean
        Public KurzberichtAnzeigen As Boolean
        Public LogDateiSchreiben As Boolean
        Public NachLadenVomProgrammZuVorrichtungWechseln As Boolean
        Public ShowImageAfterLoadRoutine As Boolean
        Public ZuletztVerwendeteVariablenwertFuerJedesProgrammVorschlagen As Boolean
        Public ProgrammkopieAnlegen As Boolean
        Public BarcodeNichtSplitten As Boolean

        Public StartProgrammNameEinfachlauf As String
        Public StartProgrammNamePalettenlauf As String


        Public NachEinscannenImmerEinProgrammStartenEinfachlauf As Boolean
        Public NachEinscannenImmerEinProgrammStartenPalettenlauf As Boolean
        Public ParameterEingabemoeglichkeitBeiPalettenlaufSperren As Boolean
        Public StartMitListeMehrfachlauf As Boolean
        Public StartMitListePalettenlauf As Boolean

        Public NachProgrammStartRemotePanelAktivierenEinfachlauf As Boolean
        Public NachProgrammStartRemotePanelAktivierenMehrfachlauf As Boolean
        Public NachProgrammStartRemotePanelAktivierenPalettenlauf As Boolean

        Public RemotePanelEnabled As Boolean
        Public LetzteVariablenAutomatischUebernehmen As Boolean
        Public ErsteVariablenEingabeUebernommen As Boolean
        Public AnzahlDerZeilenDieBeimVarieblenInsProgrammSchreibenDurchsuchtWerdenObExistieren As Integer
        Public ProgrammDefaultPath As String
        Public RunExternalApplication As AppStart
        ''' <summary>
        ''' A new settings record starts with Result equal to EnumResult.Undefined, because that
        ''' member has the value 0.
        ''' </summary>
        Public Result As EnumResult
        Public ShowClampingNumber As Boolean
        Public ClampingNumSize As Double
        Public OriginAfterAbortMulti As Boolean
        Public OriginAfterAbortPallet As Boolean
        ''' <summary>
        ''' IgnorePcdMsg keeps one flag for pallet runs and one for multiple runs, in the same way
        ''' as AbortOptions.
        ''' </summary>
        Public IgnorePcdMsg As IgnorePcdMsg_

        Public UseOptions As String
        ''' <summary>
        ''' This is the nested Multiple_Pallet. Its fields can be changed in place as
        ''' APPSetting.MultiplePallet.Field, but only through the field, not through a copy.
        ''' </summary>
        Public MultiplePallet As Multiple_Pallet

    End Structure

    ''' <summary>
    ''' AddOnn has one Options_ entry per hook. Each entry keeps its own Use flag and method text.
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
    ''' ListOfUsedMethod is a single String even when several methods are meant. This structure
    ''' defines no separator and does not parse it.
    ''' </summary>
    Public Structure Options_
        Public Use As Boolean
        Public ListOfUsedMethod As String
    End Structure

    ''' <summary>
    ''' CfgFile_ holds one string per run type: Single_, Multi_ and Pallet_.
    ''' </summary>
    Public Structure CfgFile_
        Public Single_ As String
        Public Multi_ As String
        Public Pallet_ As String
    End Structure

    Public Structure BCStatus_
        Public ActivateLastStatus As Boolean
        Public LastStatus As Boolean
    End Structure

    Public Structure AppStart
        Public Run As Boolean
        Public AplicationFullName As String
    End Structure

    Public Structure IgnorePcdMsg_
        Public MoveWristPallet As Boolean
        Public MoveWristMulti As Boolean
    End Structure

    ''' <summary>
    ''' CpyExt is a Const, so its value is built into every place that uses it and cannot be changed
    ''' at run time.
    ''' </summary>
    Public Const CpyExt As String = "_copy"

    Public ExtraFiles As AdditionalFiles
    Public StartCode As ClsStartCode

    Public MultiPallet As Multi
    ''' <summary>
    ''' Pallets has no New, unlike GesetztBereiche, so it stays Nothing until assigned. PalletPlaces
    ''' below behaves the same way.
    ''' </summary>
    Public Pallets As List(Of Integer)


    Public Structure Liste_
        Public Liste As String
        Public Messauftrag As String
    End Structure

    ''' <summary>
    ''' Only Mehrfachlauf carries two values, the list and the order, through Liste_. The other run
    ''' types carry a single String.
    ''' </summary>
    Public Structure LaufType
        Public Einzellauf As String
        Public Palettenlauf As String
        Public Mehrfachlauf As Liste_
    End Structure

    ''' <summary>
    ''' BildGroesse has one width and height pair per run type.
    ''' </summary>
    Public Structure BildGroesse
        Public Einzellauf As BildParameter
        Public Mehrfachlauf As BildParameter
        Public Palettenlauf As BildParameter
    End Structure

    Public ChangeFirstCaption As Boolean

    Public Structure BildParameter
        Public Breite As Integer
        Public Hoehe As Integer
    End Structure

    Public Structure Position_
        Public X As Integer
        Public Y As Integer
    End Structure

    ''' <summary>
    ''' MusterType selects between the two MusterTypes cases. VariablenAnzahl is kept apart from the
    ''' arrays, so nothing here ties it to their lengths. AbschnittsLaenge and AbschnittStart are
    ''' String arrays, not numbers.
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

    ''' <summary>
    ''' A new Variablen_ has BeimStartNullen and ForAll both False.
    ''' </summary>
    Public Structure Variablen_
        Public Name As String
        Public VorauswahlString As String
        Public BeimStartNullen As Boolean
        Public Kommentar As String
        Public ForAll As Boolean
    End Structure

    ''' <summary>
    ''' EnumResult uses explicit values, so Undefined=0, Good=1, Critical=2 and OOT=3 keep their
    ''' numbers even if the members are reordered. 0 is also the default of any unset field of this
    ''' type.
    ''' </summary>
    Public Enum EnumResult
        Undefined = 0
        Good = 1
        Critical = 2
        OOT = 3

    End Enum

    ''' <summary>
    ''' MusterTypes has no explicit values, so NachTrennzeichen is 0 and NachLaenge is 1. Any new
    ''' Trennmuster therefore defaults to NachTrennzeichen.
    ''' </summary>
    Public Enum MusterTypes
        NachTrennzeichen
        NachLaenge
    End Enum

    Public SettingsMovedToPublic As Boolean

    ''' <summary>
    ''' Language holds one String array per screen or area. Copying Lng copies only the array
    ''' references, so both copies share the same text arrays.
    ''' </summary>
    Public Structure Language
        Public CurLanguage As String
        '****************************************************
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
        Public SpeichernLadenMenu() As String
        Public PalettenlaufKonfigurieren() As String
        Public PalettenlaufWerteDerVariablen() As String
        Public Spaltenauswahl() As String
        Public AnzeigeWarten() As String
        Public ListeDerProzesseEinrichten() As String
        Public Lizenz() As String
        Public LicenseRequest() As String
        Public ChangeRoutinePath() As String
        Public Context() As String
    End Structure

    Public CfgFile As CfgFile_


    ''' <summary>
    ''' PCD_ holds references to PCDLRN automation objects. All of them are Nothing and ModeDCC is
    ''' False until assigned.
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

    Public MSGBOXCommentsApplicationInformations As Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations

    Public StartPictureShowed As Boolean
    Public MRManuelLoaded As Boolean
    Public PalletPlaces As List(Of Integer)
    Public WrongSchema As Boolean
    Public PcdWinExecDlghWnd As Integer
#Region "License Data"

    ''' <summary>
    ''' In a LicenseData that has not been filled, gintProductCode is 0 and EKLizenzGueltig is
    ''' False.
    ''' </summary>
    Public Structure LicenseData
        Public gintProductCode As Integer
        Public EKLizenzGueltig As Boolean
    End Structure

#End Region

    ''' <summary>
    ''' Tool_Tip is Nothing until a ToolTip is created and assigned to it.
    ''' </summary>
    Public Tool_Tip As ToolTip

    Public PcdMsg As ClsPcdMsg
    Public CurTip As String

#Region "Palletten daten für Palettenlauf"

#End Region

End Module
