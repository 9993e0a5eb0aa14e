Imports System.IO
Imports System.Text.RegularExpressions
Imports PCDMIS_OI.CustControl

''' <summary>
''' Lets the user choose an old and a new folder, then rewrites every line containing the old folder
''' in the routine list files and settings files so that it names the new one. Both text boxes are
''' bound to one Changing object, so typing, the folder buttons and dropping a folder all set its
''' OldPath and NewPath. On Ok, after checks and a question, one background task runs per list
''' extension and one per existing ini file, and the UI thread waits for all of them. Only if every
''' task succeeds are the three button lists reloaded and the two changed flags cleared. However the
''' form closes, the settings window is shown again.
''' </summary>
Partial Public Class FrmChangePath
    ''' <summary>
    ''' Created in the Load handler, so it is Nothing until the form has loaded; the worker tasks
    ''' read both paths from it.
    ''' </summary>
    Private changing As Changing

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = Lng.ChangeRoutinePath(1)
        ' Entries 1 to 7 of Lng.ChangeRoutinePath label the form; entry 8 is the question asked in
        ' BtOk_Click.
        LbOldPath.Text = Lng.ChangeRoutinePath(2)
        LbNewPath.Text = Lng.ChangeRoutinePath(3)
        TbOldPath.Hint = Lng.ChangeRoutinePath(4)
        TbNewPath.Hint = Lng.ChangeRoutinePath(5)
        BtOk.Text = Lng.ChangeRoutinePath(6)
        BtCancel.Text = Lng.ChangeRoutinePath(7)

    End Sub

    Private Sub FrmChangePath_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        changing = New Changing

        ' OnPropertyChanged pushes every Text change into changing, including text set by the
        ' folder buttons or by a drop, so BtOk_Click sees it without the box losing focus.
        TbOldPath.DataBindings.Add("Text", changing, "OldPath", True, DataSourceUpdateMode.OnPropertyChanged)
        TbNewPath.DataBindings.Add("Text", changing, "NewPath", True, DataSourceUpdateMode.OnPropertyChanged)

        ' Both boxes share one DragDrop handler here and the shared Control_DragEnter handler from
        ' MdlDGV.
        For Each ctrl As CustomTextBox In {TbOldPath, TbNewPath}
            ctrl.AllowDrop = True
            AddHandler ctrl.DragDrop, AddressOf Tb_DragDrop
            AddHandler ctrl.DragEnter, AddressOf MdlDGV.Control_DragEnter
        Next
    End Sub

    Private Sub BtOldPath_Click(sender As Object, e As EventArgs) Handles BtOldPath.Click
        Try
            ' The chosen folder goes through the Text property and from there, by the binding,
            ' into changing; failures are only logged with their stack trace.
            Dim fbd = New OpenFolderDialog
            If fbd.ShowDialog = DialogResult.OK Then
                TbOldPath.Text = fbd.SelectedPath
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtNewPath_Click(sender As Object, e As EventArgs) Handles BtNewPath.Click
        Try
            Dim fbd = New OpenFolderDialog
            If fbd.ShowDialog = DialogResult.OK Then
                TbNewPath.Text = fbd.SelectedPath
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Event Action for Drag Drop in textboxes.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The event arguments.</param>
    Private Sub Tb_DragDrop(sender As Object, e As DragEventArgs)
        Try
            Dim txtBox = CType(sender, CustomTextBox)
            If sender IsNot TryCast(sender, CustomTextBox) Then Return

            ' Data that is not a file drop makes GetData return Nothing, so Length throws and the
            ' catch sets the effect to None. Several items, or a single item that is not a
            ' directory, leave the box unchanged.
            Dim arrFiles As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If arrFiles.Length > 1 Then Return
            If Not IsDirectory(arrFiles(0)) Then Return


            txtBox.Text = arrFiles(0)


        Catch ex As Exception
            'Just to avoid screen blinking while dragging to invalid controls
            e.Effect = DragDropEffects.None
        End Try
    End Sub

    Private Sub BtOk_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        Try


            ' If either path is Nothing, nothing is replaced and the form just closes.
            If Not changing.OldPath Is Nothing AndAlso Not changing.NewPath Is Nothing Then
                If changing.NewPath.Equals(changing.OldPath) Then
                    TbNewPath.Text = Nothing
                    Return
                End If

                ' A new path inside the old one is rejected like an equal one, e.g. old C:\R with
                ' new C:\R\New; the comparison is case-sensitive.
                If changing.NewPath.Contains(changing.OldPath) Then
                    TbNewPath.Text = Nothing
                    Return
                End If

                Dim res As DialogResult


                ' Yes goes on, No keeps the dialog open for editing, and Cancel closes it without
                ' changes.
                res = MessageBox.Show(Lng.ChangeRoutinePath(8), FullVersion, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If res = DialogResult.No Then
                    Return
                ElseIf res = DialogResult.Cancel Then
                    Me.Close()
                    Return
                End If

                ' Each extension gets its own task, and each task searches the whole Listenpfad
                ' tree.
                Dim listExt As String() = {".QMA", ".SIN", ".SIP"}

                ' Abrufliste, um die laufenden Tasks zu sammeln
                Dim listOfTasksListe As List(Of Task(Of Boolean)) = New List(Of Task(Of Boolean))

                For Each ext As String In listExt
                    ' eine Aufgabe erstellen
                    Dim Ersetzen As Task(Of Boolean) = Task.Run(Function() ReplaceListContent(ext))
                    ' zur Liste der laufenden Aufgaben hinzufügen
                    listOfTasksListe.Add(Ersetzen)
                Next

                Dim listIni As String() = {"EinzellaufEinrichtung.ini", "ListenListe.ini", "PalettenprogrammeListe.ini"}

                ' Only ini files that already exist in the all-users settings folder get a task;
                ' missing ones are skipped without a message.
                For Each ini As String In listIni
                    Dim sFileIni As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, ini)
                    If Not File.Exists(sFileIni) Then Continue For
                    ' eine Aufgabe erstellen
                    Dim ErsetzenIni As Task(Of Boolean) = Task.Run(Function() ReplaceIniContent(sFileIni))
                    ' zur Liste der laufenden Aufgaben hinzufügen
                    listOfTasksListe.Add(ErsetzenIni)
                Next

                ' This blocks the UI thread until all files are done. Task.Run unwraps the Task(Of
                ' Boolean) that each worker returns, so every Result is the worker's Boolean.
                Task.WaitAll(listOfTasksListe.ToArray)

                ' If any task failed, the method returns before the lists are reloaded or the form
                ' closed, but files already rewritten by other tasks keep their changes.
                If listOfTasksListe.Any(Function(x) Not x.Result) Then
                    Return
                End If

                SchaltflaecheEinzelllaufLaden()
                SchaltflaecheListenListeLaden()
                SchaltflaechePalettenprogrammListeLaden()

                GeladeneListeGeaendert = False
                GeladenePalettenlaufProgrammListeGeaendert = False
            End If

            Me.Close()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>Replacing Routinepaths in List and PalatteList Files</summary>
    ''' <returns>Boolean</returns>
    Private Function ReplaceListContent(ext As String) As Task(Of Boolean)
        ' The method name is passed to the file helpers and used as the caption of the error box.
        Dim methodName = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim changedOne As Boolean = False
            For Each sFile As String In GetFilesByExtension(Listenpfad, ext, SearchOption.AllDirectories)
                Dim fileContent As String() = GetFileContent(methodName, sFile, Nothing)
                Dim newLines As New List(Of String)
                For Each Line As String In fileContent
                    ' Every occurrence in the line is replaced, e.g. old C:\A and new D:\B turn
                    ' C:\A\x;C:\A\y into D:\B\x;D:\B\y.
                    If Line.ToUpper.Contains(changing.OldPath.ToUpper) Then
                        Line = ReplacePath(Line)
                        changedOne = True
                    End If
                    newLines.Add(Line)
                Next
                ' Only files with at least one hit are rewritten; the flag is reset so the next
                ' file starts clean.
                If changedOne Then
                    WriteFileContent(methodName, sFile, newLines, Nothing)
                    changedOne = False
                End If
            Next
            Return Task.FromResult(True)
        Catch ex As UnauthorizedAccessException
            ' The message box gets a new topmost owner form, so it appears in front of other
            ' windows. The method then falls through to return False, which stops BtOk_Click.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, methodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Task.FromResult(False)
    End Function

    ''' <summary>Replacing childpaths in Ini Files</summary>
    ''' <returns>Boolean</returns>
    Private Function ReplaceIniContent(sFile As String) As Task(Of Boolean)
        ' This is the same line-by-line replacement as ReplaceListContent, applied to one given
        ' file.
        Dim methodName = (New StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim changedOne As Boolean = False

            Dim fileContent As String() = GetFileContent(methodName, sFile, Nothing)
            Dim newLines As New List(Of String)
            For Each Line As String In fileContent
                If Line.ToUpper.Contains(changing.OldPath.ToUpper) Then
                    Line = ReplacePath(Line)
                    changedOne = True
                End If
                newLines.Add(Line)
            Next
            If changedOne Then
                WriteFileContent(methodName, sFile, newLines, Nothing)
                changedOne = False
            End If
            Return Task.FromResult(True)
        Catch ex As UnauthorizedAccessException
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, methodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Task.FromResult(False)
    End Function

    Private Function ReplacePath(line As String) As String
        Dim pattern As String = Regex.Escape(changing.OldPath)
        ' A match must not run on into a longer folder or file name.
        If Not changing.OldPath.EndsWith("\") AndAlso Not changing.OldPath.EndsWith("/") Then pattern &= "(?![\w.-])"
        Return Regex.Replace(line, pattern, Function(m) changing.NewPath, RegexOptions.IgnoreCase)
    End Function

    Private Sub BtCancel_Click(sender As Object, e As EventArgs) Handles BtCancel.Click
        Me.Close()
    End Sub

    Private Sub FrmChangePath_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' This runs on every close of the form: after Ok, Cancel, the Cancel answer, or the
        ' window's close button.
        FrmEinstellungen.Show()
    End Sub
End Class
