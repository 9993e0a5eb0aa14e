Imports System.Reflection
Imports System.Threading

''' <summary>Barcode start, execution control, result rating, host process and abort handling (J21–J25),
''' run on the host stand-in with a small part program.</summary>
Public Class RunJobsTests

    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(target, args)
    End Function

    ''' <summary>Pumps the message loop (the program's WinForms timers) until cond holds or ms pass.</summary>
    Private Shared Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 15000) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do Until cond()
            If sw.ElapsedMilliseconds > ms Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>A part program file for the host stand-in in the settings folder.</summary>
    Private Shared Function Routine(folder As String, ParamArray lines() As String) As String
        Dim prg = Path.Combine(folder, "part.prg")
        File.WriteAllLines(prg, lines)
        Return prg
    End Function

    Private Shared Function Assigned(pp As PCDLRN.PartProgram, name As String) As String
        For i = 1 To pp.Commands.Count
            Dim f = pp.Commands.Item(i).FlowControlCommand
            If f IsNot Nothing AndAlso f.GetLeftSideOfExpression() = name Then Return f.GetRightSideOfExpression()
        Next
        Return Nothing
    End Function

    ''' <summary>The single-run tab with one row (routine, barcode) loaded from its list, as the start does.</summary>
    Private Shared Function SingleRunMain(folder As String, barcode As String) As FrmHaupt
        Dim main = MainForm()
        mdlEinzelllauf.GridMessauftragEinzellFormatierung()
        File.WriteAllText(Path.Combine(folder, "EinzellaufEinrichtung.ini"), $"part.prg;{folder};{barcode};")
        mdlEinzelllauf.SchaltflaecheEinzelllaufLaden()
        main.RegisterKarten.SelectedTab = main.EinzelllaufRegister
        APPSetting.Lauftyp = "Einfachlauf"
        Return main
    End Function

    <Fact>
    Public Sub J21_BarcodeTextBox_StartsTheRoutineOfTheRowAndWritesTheSplitValues()
        Dim folder = NewSettingsFolder()
        Routine(folder, "ASSIGN/RUNTYPE=""""", "ASSIGN/PARTNO=""""", "ASSIGN/SERIAL=""""", "DIM/D1,10,10.01,0.05,0.05")
        Dim host As New PCDLRN.Application()
        Dim main = SingleRunMain(folder, "P100")
        BarcodeSplitParameter = New Trennmuster With {.MusterType = MusterTypes.NachTrennzeichen, .TrennString = "-", .VariablenAnzahl = 2,
            .VariablenIDs = {"PARTNO", "SERIAL"}, .VariablenNummern = {"1", ""}}
        Dim boxes = ClosingMessageBoxes(Sub()
                                            main.tbxBarkodeStart.Text = "P100-SN42"
                                            WaitFor(Function() host.ActivePartProgram IsNot Nothing AndAlso Assigned(host.ActivePartProgram, "SERIAL") = """SN42""")
                                        End Sub)
        Assert.Empty(boxes)
        Assert.Equal("""P100""", Assigned(host.ActivePartProgram, "PARTNO"))
        Assert.Equal("""EINFACHLAUF""", Assigned(host.ActivePartProgram, "RUNTYPE"))
        Assert.Equal("", main.tbxBarkodeStart.Text)
    End Sub

End Class
