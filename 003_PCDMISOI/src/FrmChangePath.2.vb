' Rewrites a stored folder path in list files and settings files. The user supplies an old and a
' new folder by typing, by browsing or by dropping a folder, and both text boxes are bound to a
' Changing object. On confirmation, one task runs for each list extension and one for each
' settings file that exists. Each task rewrites only the lines that contain the old path. If every
' task succeeds, three loaders rerun and two change flags are cleared. Closing the form by any
' route shows the settings form again.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

Imports Newtonsoft.Json.JsonConvert

Public Class FrmChangePath

    ''' <summary>
    ''' Created in Load and bound to both text boxes with OnPropertyChanged, so OldPath and NewPath
    ''' follow each keystroke, drop or browse result that is read at OK.
    ''' </summary>
    Dim pathChange As Changing

    ''' <summary>
    ''' The captions come from entries 1 to 7 of Lng.ChangeRoutinePath, and entry 8 is the
    ''' confirmation prompt in BtOk_Click.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        Me.Text = Lng.ChangeRoutinePath.item(1)
        LbOldPath.Text = Lng.ChangeRoutinePath.item(2)
        LbNewPath.Text = Lng.ChangeRoutinePath.item(3)
        TbOldPath.Hint = Lng.ChangeRoutinePath.item(4)
        TbNewPath.Hint = Lng.ChangeRoutinePath.item(5)
        BtOk.Text = Lng.ChangeRoutinePath.item(6)
        BtCancel.Text = Lng.ChangeRoutinePath.item(7)

    End Sub

    Private Sub FrmChangePath_Load(sender As Object, e As EventArgs) Handles Me.Load

        pathChange = New Changing()
        ' Binding is added here rather than in the constructor, so pathChange exists before any
        ' text can be pushed into it.
        TbOldPath.DataBindings.Add("Text", pathChange, "OldPath", True, DataSourceUpdateMode.OnPropertyChanged)
        TbNewPath.DataBindings.Add("Text", pathChange, "NewPath", True, DataSourceUpdateMode.OnPropertyChanged)

        Dim lsTb() As CustControl.CustomTextBox = {TbOldPath, TbNewPath}
        For Each tb In lsTb
            tb.AllowDrop = True
            AddHandler tb.DragDrop, AddressOf Tb_DragDrop
            AddHandler tb.DragEnter, AddressOf Control_DragEnter
        Next
    End Sub

#Region "   hyperlink, ListView"

    Private Sub BtOldPath_Click(sender As Object, e As EventArgs) Handles BtOldPath.Click
        Try
            Dim fbd As New OpenFolderDialog

            If fbd.ShowDialog() = DialogResult.OK Then
                TbOldPath.Text = fbd.SelectedPath

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtNewPath_Click(sender As Object, e As EventArgs) Handles BtNewPath.Click
        Try

            Dim fbd As New OpenFolderDialog
            If fbd.ShowDialog() = DialogResult.OK Then
                TbNewPath.Text = fbd.SelectedPath

            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts exactly one dropped item, and only if it is a directory. A single dropped file is
    ''' ignored, and any failure refuses the drop.
    ''' </summary>
    Private Sub Tb_DragDrop(sender As Object, e As DragEventArgs)
        Try
            Dim cT As CustControl.CustomTextBox = CType(sender, CustControl.CustomTextBox)

            If sender Is TryCast(sender, CustControl.CustomTextBox) Then
                Dim s() As String = e.Data.GetData(DataFormats.FileDrop)

                If s.Length > 1 Then Exit Sub
                If IsDirectory(s(0)) Then cT.Text = s(0)
            End If
        Catch ex As Exception
            e.Effect = DragDropEffects.None
        End Try

    End Sub

#End Region

    Private Sub BtOk_Click(sender As Object, e As EventArgs) Handles BtOk.Click
        Try
            ' If either path is still Nothing, no files are touched and the form simply closes.
            If pathChange.OldPath IsNot Nothing AndAlso pathChange.NewPath IsNot Nothing Then
                ' The new path must differ from the old path and must not contain it, so that a
                ' second run cannot match again inside the replaced text. For example, old "C:\A"
                ' with new "C:\A\B" clears the new box and leaves the form open. Both comparisons
                ' are case-sensitive.
                If pathChange.NewPath.Equals(pathChange.OldPath) Then
                    TbNewPath.Text = Nothing
                    Exit Sub
                ElseIf pathChange.NewPath.Contains(pathChange.OldPath) Then
                    TbNewPath.Text = Nothing
                    Exit Sub
                End If


                Dim msg As String = Lng.ChangeRoutinePath.item(8)
                Dim result As DialogResult = MessageBox.Show(msg, FullVersion, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                ' No keeps the form open for editing, Cancel closes it without changes, and Yes
                ' continues.
                If result = DialogResult.No Then Exit Sub
                If result = DialogResult.Cancel Then Me.Close() : Exit Sub

                Dim lsExt() As String = {".QMA", ".SIN", ".SIP"}
                Dim tasks As New List(Of Task(Of Boolean))


                For Each ext In lsExt
                    ' Task.Run unwraps the returned Task(Of Boolean), so each entry completes with
                    ' the method's own True or False.
                    Dim tsk As Task(Of Boolean) = Task.Run(Function() ReplaceListContent(ext))
                    tasks.Add(tsk)
                Next

                Dim LsIniFiles() As String = {"EinzellaufEinrichtung.ini", "ListenListe.ini", "PalettenprogrammeListe.ini"}


                For Each s In LsIniFiles
                    Dim t As String = Path.Combine(APPSetting.FolderAlleUserEinstellungen, s)
                    If IO.File.Exists(t) Then
                        Dim tsk As Task(Of Boolean) = Task.Run(Function() ReplaceIniContent(t))
                        tasks.Add(tsk)
                    End If
                Next

                Task.WaitAll(tasks.ToArray)

                ' If any task reports False, the loaders are not rerun and the form stays open.
                ' Files already rewritten by the other tasks keep their changes.
                If tasks.Any(Function(x) x.Result = False) Then Exit Sub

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

    Private Function ReplaceListContent(ext As String) As Task(Of Boolean)
        ' Holds the name of the current method, used as the error box caption and passed to the
        ' file helpers.
        Dim nameOfMethod = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim find As Boolean = False
            Dim lsFiles = GetFilesByExtension(Listenpfad, ext, SearchOption.AllDirectories)
            For Each f In lsFiles

                Dim LsLine = GetFileContent(nameOfMethod, f, Nothing)
                Dim lines As New List(Of String)

                For Each l In LsLine
                    ' The match test ignores case, and ReplacePath also ignores case and skips
                    ' longer names that only begin with OldPath.
                    If l.ToUpper.Contains(pathChange.OldPath.ToUpper) Then
                        l = ReplacePath(l)
                        find = True
                    End If
                    lines.Add(l)
                Next

                ' A file is written back only if at least one of its lines changed, and the flag
                ' is then reset for the next file.
                If find = True Then
                    WriteFileContent(nameOfMethod, f, lines, Nothing)
                    find = False
                End If
            Next

            Return Task.FromResult(True)

        Catch ex As UnauthorizedAccessException
            ' A temporary top-most owner keeps the message above other windows while this runs off
            ' the UI thread. After the box closes, the method returns False.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message,
                        nameOfMethod, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Task.FromResult(False)
    End Function

    ''' <summary>
    ''' Works like ReplaceListContent, but on a single settings file.
    ''' </summary>
    Private Function ReplaceIniContent(sFile As String) As Task(Of Boolean)
        Dim nameOfMethod = (New System.Diagnostics.StackTrace).GetFrame(0).GetMethod.Name
        Try
            Dim find As Boolean = False

            Dim LsLine = GetFileContent(nameOfMethod, sFile, Nothing)
            Dim lines As New List(Of String)

            For Each l In LsLine
                If l.ToUpper.Contains(pathChange.OldPath.ToUpper) Then
                    l = ReplacePath(l)
                    find = True
                End If
                lines.Add(l)
            Next

            If find = True Then
                WriteFileContent(nameOfMethod, sFile, lines, Nothing)
                find = False
            End If

            Return Task.FromResult(True)

        Catch ex As UnauthorizedAccessException
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message,
                        nameOfMethod, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Task.FromResult(False)
    End Function


    ''' <summary>
    ''' The old path is escaped, so its backslashes and dots match literally. Unless it ends in a
    ''' separator, a lookahead rejects a following word character, dot or hyphen. For old "C:\Prog",
    ''' "C:\Prog\x.prg" is replaced, but "C:\Program\x" is not. Returning NewPath from a match
    ''' evaluator inserts it literally, so a "$" in it is not read as a group reference.
    ''' </summary>
    Private Function ReplacePath(line As String) As String
        Dim pattern As String = Regex.Escape(pathChange.OldPath)
        ' A match must not run on into a longer folder or file name.
        If Not pathChange.OldPath.EndsWith("\") AndAlso Not pathChange.OldPath.EndsWith("/") Then pattern &= "(?![\w.-])"
        Return Regex.Replace(line, pattern, Function(m) pathChange.NewPath, RegexOptions.IgnoreCase)
    End Function

    Private Sub BtCancel_Click(sender As Object, e As EventArgs) Handles BtCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for OK, Cancel and the window's close box alike.
    ''' </summary>
    Private Sub FrmChangePath_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        FrmEinstellungen.Show()
    End Sub
End Class
