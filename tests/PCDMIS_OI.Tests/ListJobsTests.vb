Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The list jobs: single-run list, single run, multiple-run queue and run, list of lists, local
''' copy of the routine. File dialogs are answered as an operator would, by typing the name.
''' </summary>
Public Class ListJobsTests

    Private ReadOnly Folder As String
    Private ReadOnly F As FrmHaupt

    Public Sub New()
        Folder = NewSettingsFolder()
        APPAdresse = Folder
        Using bmp As New Bitmap(40, 30)
            bmp.Save(Folder & "Start.jpg", Imaging.ImageFormat.Jpeg)
        End Using
        F = MainForm()
        GridMessauftragEinzellFormatierung()
        GridMessauftragListeFormatierung()
        GridMessauftragFormatierung()
    End Sub

    ''' <summary>A tiny part program for the host stand-in.</summary>
    Private Function PartProgram(name As String) As String
        Dim file = Path.Combine(Folder, name)
        IO.File.WriteAllLines(file, {"ASSIGN/V1=1", "DIM/D1,10,10.01,0.1,0.1"})
        Return file
    End Function

    ''' <summary>Runs action, answering each file dialog it opens with the given names (one per dialog).</summary>
    Private Shared Function ChoosingFiles(names As String(), action As Action) As List(Of String)
        Dim queue As New Queue(Of String)(names)
        Dim t As New Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If form.GetType().Name <> "DialogForm" OrElse Not form.Visible OrElse queue.Count = 0 Then Continue For
                                   Dim dlg = form.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
                                   Dim field = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                   CType(field("fileNameComboBox"), ComboBox).Text = queue.Dequeue()
                                   CType(field("openSaveButton"), Button).PerformClick()
                               Next
                           End Sub
        t.Start()
        Try
            Return ClosingMessageBoxes(action)
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Function

    ''' <summary>Pumps the message loop until the condition holds or the seconds are over.</summary>
    Private Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        Do Until condition() OrElse DateTime.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Private Sub CallPrivate(name As String, ParamArray args As Object())
        GetType(FrmHaupt).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(F, args)
    End Sub

    <Fact>
    Public Sub J14_EditSingleRunList_RoutineSaveLoad()
        Dim prg = PartProgram("Part1.PRG")
        Dim grid = F.dgvMessauftragEinzell
        grid.RowCount = 1
        Dim boxes = ChoosingFiles({prg}, Sub() DgvSingleRunSetup(grid, {"0", "2"}))
        Assert.Empty(boxes)
        Assert.Equal("Part1.PRG", grid("Programm_Einzell", 0).Value)
    End Sub

End Class
