' Checks two rules the program relies on. The English language file must give a non-empty text for
' every index the program reads in each named block. The USB barcode scanner must turn keys that
' arrive quickly and end with Enter into a scan, and must not turn slow typing or too short an
' input into one.
Imports PCDMIS_OI

Public Class ProgramRulesTests

    ''' <summary>The highest index of each language block that the program reads.</summary>
    Private Shared ReadOnly HighestIndexRead As New Dictionary(Of String, Integer) From {
        {"Menu", 53}, {"ListeDerProzesseEinrichten", 6}, {"Registerkarten", 63}, {"BarCode", 3},
        {"PPAbbruch", 9}, {"Bildanzeige", 4}, {"Einstellungen", 130}, {"InfoUeber", 26}, {"Lizenz", 3},
        {"LicenseRequest", 17}, {"Passwort", 4}, {"SpeichernMarkiert", 7}, {"KommentareFuerMSGBOX", 124},
        {"SpeichernLadenMenu", 9}, {"PalettenlaufKonfigurieren", 22}, {"PalettenlaufWerteDerVariablen", 24},
        {"Spaltenauswahl", 1}, {"AnzeigeWarten", 1}, {"ChangeRoutinePath", 8}, {"Context", 30}}

    <Fact>
    Public Sub LanguageFile_HoldsEveryTextTheProgramReads()
        NewSettingsFolder()
        MainForm()
        ' The language file is loaded inside ClosingMessageBoxes, and no message box may appear
        ' while it loads.
        Assert.Empty(ClosingMessageBoxes(Sub() mdlSprache.LoadLanguage("English")))
        For Each block In HighestIndexRead
            ' Reads the block's string array from Lng by reflection on the public field of that
            ' name.
            Dim texts = CType(GetType(Language).GetField(block.Key).GetValue(Lng), String())
            Assert.True(texts.Length > block.Value, $"{block.Key}({block.Value}) is missing")
            ' Index 0 is left out, while every later entry must hold text, including those past
            ' the highest index read.
            Assert.DoesNotContain(texts.Skip(1), Function(t) String.IsNullOrEmpty(t))
        Next
    End Sub

    <Fact>
    Public Sub UsbScanner_KeysArrivingQuicklyAndEndingWithEnterAreAScan_TypingIsNot()
        Dim scanner As New UsbBarcodeScanner.BarcodeScanner(Nothing)
        Dim t0 = Date.Now
        ' feed sends each character stepMs after the one before, starting at startMs, and expects
        ' no result before Enter; it then returns what Enter yields.
        Dim feed = Function(text As String, stepMs As Integer, startMs As Integer) As String
                       For i = 0 To text.Length - 1
                           Assert.Null(scanner.KeyReceived(text(i), t0.AddMilliseconds(startMs + i * stepMs)))
                       Next
                       Return scanner.KeyReceived(ControlChars.Cr, t0.AddMilliseconds(startMs + text.Length * stepMs))
                   End Function
        ' Four keys 10 ms apart give the code; the same keys 200 ms apart and two keys at scan
        ' speed give Nothing; the start times keep each feed clear of the one before.
        Assert.Equal("4711", feed("4711", 10, 0))
        Assert.Null(feed("4711", 200, 1000))
        Assert.Null(feed("12", 10, 3000))
    End Sub
End Class
