Imports System.Reflection
Imports System.Threading

Public Class PalletJobsTests

    ''' <summary>Calls a (private) member of the main window as the program does.</summary>
    Private Shared Function Run(form As Object, name As String, ParamArray args As Object()) As Object
        Dim m = form.GetType().GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
                    .First(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
        Return m.Invoke(form, args)
    End Function

    ''' <summary>Pumps the message loop (the program's timers) until done() or the time is up.</summary>
    Private Shared Function PumpUntil(done As Func(Of Boolean), Optional ms As Integer = 15000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until done() OrElse sw.ElapsedMilliseconds > ms
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return done()
    End Function

    ''' <summary>A pallet routine: manual alignment A1, DCC mode, tip, DCC alignment A2, and its .cfg and .val.</summary>
    Private Shared Function PalletRoutine(folder As String) As String
        Dim prg = Path.Combine(folder, "Part.PRG")
        File.WriteAllLines(prg, {"MAN_DCC_MODE/,MODE_TYPE=0", "START_ALIGN/A1", "END_ALIGN/", "MAN_DCC_MODE/,MODE_TYPE=1",
                                 "SET_ACTIVE_TIP/T1A0B0", "START_ALIGN/A2", "END_ALIGN/", "DIM/D1,10,10.01,0.1,-0.1"})
        File.WriteAllLines(Path.ChangeExtension(prg, ".cfg"), {"[Variablen]", "SERIAL=Serial number"})
        File.WriteAllLines(Path.ChangeExtension(prg, ".val"), {
            "[File settings]", "Number of clamping places=2", "Number of areas=0", "Number of values=1",
            "[Values settings]", "Value0_0=S-100", "Value0_1=S-200",
            "[File settings pallet]", "Fixture direction=X", "Row direction=Y", "Fixture direction counter=2",
            "Row direction counter=1", "Offset fixture direction=50", "Offset fixture row direction=0"})
        Return prg
    End Function

    <Fact>
    Public Sub J19_PalletRun_WritesPalletBlockIntoRoutineAndStepsPlaces()
        Dim folder = NewSettingsFolder()
        Dim frm = MainForm()
        Dim prg = PalletRoutine(folder)
        Dim host As New PCDLRN.Application()
        PCD.App = host

        Dim boxes = ClosingMessageBoxes(Sub()
                                            Assert.True(frm.ProgrammFuerPaletteAuswahl(prg, False))
                                            Assert.Equal("2", frm.tbx_AnzahlDerTeile.Text)
                                            Run(frm, "But_Palettenprogramm_Start_Click", frm.but_Palettenprogramm_Start, EventArgs.Empty)
                                            PumpUntil(Function() Not APPSetting.WirdGemessen, 30000)
                                        End Sub)
        Dim copy = Path.Combine(folder, "Part_copy.PRG")
        Assert.True(File.Exists(copy), String.Join(" | ", boxes))
    End Sub

End Class
