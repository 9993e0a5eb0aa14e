' Wraps file reading and writing, an image-file picker and a process-list file so that callers get
' an empty or default result instead of an exception. Access-denied errors are shown to the user
' in a message box titled with the caller-supplied prc text, and other exceptions go to WriteError
' with their stack trace. GetFileContent calls GetEncoding when no encoding is given, so reading
' guesses the file's encoding while writing defaults to UTF-8 without a byte order mark.
Imports System.IO
Imports System.Text
Module MdlFiles
    ''' <summary>
    ''' Returns the file's lines with zero-length ones dropped; lines holding only spaces are kept.
    ''' A missing file and a caught exception both give an empty array, so callers cannot tell them
    ''' apart.
    ''' </summary>
    Public Function GetFileContent(ByVal prc As String, ByVal sFile As String, Optional encoding As Encoding = Nothing) As String()
        Try
            If IO.File.Exists(sFile) Then
                If encoding Is Nothing Then
                    encoding = GetEncoding(sFile)
                End If


                Dim lstread = IO.File.ReadAllLines(sFile, encoding)
                Return lstread.Where(Function(x) Not String.IsNullOrEmpty(x)).ToArray
            End If
        Catch ex As System.UnauthorizedAccessException
            ' A temporary TopMost form as owner keeps the box above other windows, and Using
            ' disposes it once the box is closed.
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, prc,
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Reached when the file does not exist or after either catch has run.
        GetFileContent = {}
    End Function

    ''' <summary>
    ''' Returns without writing when sFile is empty or content is Nothing; otherwise any existing
    ''' file is replaced.
    ''' </summary>
    Public Sub WriteFileContent(ByVal prc As String, ByVal sFile As String, ByVal content As List(Of String), Optional encoding As Encoding = Nothing)
        Try
            If String.IsNullOrEmpty(sFile) OrElse content Is Nothing Then Return

            If encoding Is Nothing Then
                ' Passing False leaves the byte order mark out of the written file.
                encoding = New UTF8Encoding(False)
            End If

            System.IO.File.WriteAllLines(sFile, content, encoding)

        Catch ex As System.UnauthorizedAccessException
            Using owner As New Form With {.TopMost = True}
                MessageBox.Show(owner, ex.Message, prc,
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' FileName is reset to "" before the dialog opens, so a cancelled dialog returns an empty File
    ''' together with its Cancel result; after an exception a new DlgResult with default fields is
    ''' returned.
    ''' </summary>
    Public Function LoadImageByOFD() As DlgResult
        Try
            Dim DiagREsult = New DlgResult
            Using myStream As New OpenFileDialog()
                ' The first filter entry lists the four image extensions and the second matches
                ' every file; both labels come from Lng.SpeichernLadenMenu.
                myStream.Filter = Lng.SpeichernLadenMenu(7) & " (*.jpg, *.jpeg, *.png, *.bmp)|*.JPG;*.JPEG;*.PNG;*.BMP|" & Lng.SpeichernLadenMenu(9) & "|*.*"
                myStream.InitialDirectory = PfadBildEinzelllauf
                myStream.RestoreDirectory = True
                myStream.Multiselect = False
                myStream.FileName = ""
                Dim result = myStream.ShowDialog()
                DiagREsult.File = myStream.FileName
                DiagREsult.Result = result
            End Using
            Return DiagREsult
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return New DlgResult
    End Function

    ''' <summary>
    ''' A StreamReader with byte-order-mark detection reports the encoding of its mark after
    ''' reading. With no mark it keeps Encoding.Default, and the text is then searched for umlauts
    ''' as UTF-8 bytes misread in that encoding. For example, "ä" is UTF-8 bytes C3 A4, which a
    ''' Windows-1252 default reads as "Ã¤"; if that pair appears, UTF-8 is returned.
    ''' </summary>
    Private Function GetEncoding(ByVal sFileName As String) As Encoding
        Dim enc As Encoding = Encoding.UTF8
        Try
            Using StReader As StreamReader = New StreamReader(sFileName, Encoding.Default, True)
                Dim Datei As String = ""

                ' For an empty file Datei stays "", nothing can match and the default encoding is
                ' returned.
                If StReader.Peek >= 0 Then
                    Try
                        Datei = StReader.ReadToEnd
                    Catch ex As Exception
                        Return enc
                    End Try
                End If
                ' CurrentEncoding reflects a detected byte order mark only after the read above,
                ' so this line must follow ReadToEnd.
                enc = StReader.CurrentEncoding
                If enc Is Encoding.Default Then
                    Dim Abfrage As String = "ÄÖÜäöüß"
                    Dim encutf8String As Boolean = False
                    For Index = 0 To Abfrage.Length - 1
                        Dim chr As String = Abfrage.Substring(Index, 1)
                        Dim d2 As String
                        d2 = Encoding.Default.GetString(Encoding.UTF8.GetBytes(chr))
                        If Datei.Contains(d2) Then
                            encutf8String = True
                            Exit For
                        End If

                    Next
                    If encutf8String Then enc = Encoding.UTF8
                End If
                Return enc
            End Using
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return enc
    End Function

    ''' <summary>
    ''' Makes sure ProcessList.prl in the all-users settings folder names the three processes below.
    ''' If it is missing there and also missing under APPAdresse, the whole list is written; if it
    ''' exists only under APPAdresse, nothing is written. If it exists, each missing name is
    ''' appended. True is returned unless an exception was caught.
    ''' </summary>
    Public Function ControlledProcesses() As Boolean
        Dim methodName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            Dim pathFile = IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "ProcessList.prl")
            Dim processList As New List(Of String) From
                {"PCDMIS_Ergebnis_Konverter", "PCDQDAS", "HxGNUC"}
            If Not IO.File.Exists(pathFile) Then
                If Not IO.File.Exists(APPAdresse & "ProcessList.prl") Then
                    IO.File.WriteAllLines(pathFile, processList)
                End If
            Else
                Dim content = IO.File.ReadAllLines(pathFile)
                For Each item In processList
                    ' Contains compares whole lines exactly, so a line with extra spaces around a
                    ' name counts as missing and the name is appended again.
                    If Not content.Contains(item) Then
                        Using sw As New IO.StreamWriter(pathFile, True)
                            sw.WriteLine(item)
                        End Using
                    End If
                Next
            End If
            Return True
        Catch ex As System.UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, methodName,
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function
End Module
