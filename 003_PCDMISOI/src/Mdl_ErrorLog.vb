' Error reporting and logging for the application. WriteError passes the message through
' RemovePathFromString, which strips directory paths and can show it in a dialog. WriteError then
' appends a timestamped entry to Debug.txt. When the PCDLRN process is running, it hides the main
' form and makes the PCD application visible again. Finally it either ends the program or shows
' the main form again. WriteLogFile appends time-stamped lines to OperatorInterface.log, which it
' resolves once and then reuses through LogFileName.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module Mdl_ErrorLog

    ''' <summary>Write error message to logfile and display message</summary>

    Sub WriteError(ByVal MessageString As String, Optional ByVal showMessage As Boolean = True, Optional ByVal closeApp As Boolean = True)
        ' Frame 1 is the method that called WriteError; its name is used only in the debug log
        ' line below.
        Dim MyCallerName As String = (New Diagnostics.StackTrace()).GetFrame(1).GetMethod().Name
        Try
            Dim datei As Integer = 0

            ' FreeFile supplies an unused file number for the FileOpen, PrintLine and FileClose
            ' calls that follow.
            datei = FreeFile()

            ' Any dialog from RemovePathFromString is modal, so the log entry is written only
            ' after the user closes it.
            Dim txt As String = RemovePathFromString(MessageString, showMessage)

            FileOpen(datei, APPSetting.FolderAlleUserEinstellungen & "Debug.txt", OpenMode.Append)

            ' Each entry takes two lines: date, time, product and version first, then the cleaned
            ' message.
            PrintLine(datei, Format(Today, "dd.MM.yyyy").ToString & "   " & Format(TimeOfDay, "HH:mm:ss").ToString & "   " & My.Application.Info.ProductName & " " & AppVersion)
            PrintLine(datei, txt)
            FileClose(datei)

            'Hauptfenster ausblenden wenn Fehlermeldung auftritt da sonst nichts mehr angezeigt wird
            If ProzesGestartet("PCDLRN") = True Then
                ' WriteError may be called from a worker thread, so form changes are marshalled to
                ' the form's thread when needed.
                If FrmHaupt.InvokeRequired = True Then
                    FrmHaupt.Invoke(New MethodInvoker(Sub() FrmHaupt.Hide()))
                Else
                    FrmHaupt.Hide()
                End If

                ' If IsPcdOpen finds no PCDLRN process, InfoPCDMISNichtAktiv runs instead of
                ' touching PCD.App.
                If IsPcdOpen() = True Then
                    If APPSetting.PCDMIS_Unsichtbar = True Then
                        If PCD.App IsNot Nothing Then
                            Try
                                ' An application configured to be invisible is shown again so the
                                ' user is not left without a window; failures here are ignored.
                                PCD.App.Visible = True
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                Else
                    InfoPCDMISNichtAktiv()
                End If

                If DebugMode = True Then
                    WriteLogFile($"PRC: {MyCallerName}; ProzesGestartet(PCDLRN) = TRUE", "WriteError")
                End If
            End If

            ' Application.Exit is followed by End, which ends the program at once. With closeApp
            ' False, the main form is made visible again instead.
            If closeApp = True Then
                Application.Exit()
                End
            Else
                If FrmHaupt.InvokeRequired = True Then
                    FrmHaupt.Invoke(New MethodInvoker(Sub() FrmHaupt.Visible = True))
                Else
                    FrmHaupt.Visible = True
                End If

            End If
        Catch Ex As Exception
            ' A failure while logging always ends the program, whatever closeApp was.
            MessageBox.Show(Ex.Message, "Error writing debug file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            End
        End Try
    End Sub

    ''' <summary>Remove path from file string</summary>
    ''' <param name="msgString">Exception message</param>

    Private Function RemovePathFromString(ByVal msgString As String, Optional ByVal showMsg As Boolean = True) As String
        Try
            Dim allLines As New List(Of String)

            ' Only CRLF separates lines; text that uses bare LF stays one line.
            Dim lineArray() As String = Split(msgString, vbCrLf)

            Dim lineChunkArray() As String = Nothing
            Dim returnString As String = Nothing

            Dim i As Integer
            For i = 0 To lineArray.Length - 1

                lineChunkArray = Split(lineArray(i), "\")

                If lineChunkArray.Length > 1 Then
                    If Split(lineChunkArray(0).ToString, ") ").Length > 1 Then
                        allLines.Add(Split(lineChunkArray(0).ToString, ") ")(0) + ") in " + lineChunkArray(lineChunkArray.Length - 1).ToString)
                    Else
                        ' Without ") " only the last path segment survives. For example, "File
                        ' C:\a\b.txt missing" becomes "b.txt missing".
                        allLines.Add(lineChunkArray(lineChunkArray.Length - 1).ToString)
                    End If
                Else
                    allLines.Add(lineArray(i).ToString)
                End If
            Next

            For j As Integer = 0 To allLines.Count - 1
                ' returnString starts as Nothing, so the first line is taken as is and later lines
                ' are joined with CRLF.
                If IsNothing(returnString) = True Then
                    returnString += allLines(j).ToString
                Else
                    returnString = returnString + vbCrLf + allLines(j).ToString
                End If
            Next

            If showMsg = True Then
                Application.DoEvents()
                MessageBox.Show(returnString, String.Format("{0} {1}", Application.ProductName, AppVersion), MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly)
            End If

            Return returnString

        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Error function RemovePathFromString", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' After an exception the result is Nothing, which WriteError then writes to the log.
        Return Nothing
    End Function

    Private Function IsPcdOpen() As Boolean
        Try
            Dim pcdProc() As Process = Process.GetProcessesByName("PCDLRN")

            If pcdProc.Length > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

    ''' <summary>Write message to log file in the all-users settings folder</summary>
    ''' <param name="LogString">Message to write</param>

    Public Sub WriteLogFile(ByVal LogString As String, <Runtime.CompilerServices.CallerMemberName> Optional ByVal caller As String = Nothing)
        Dim MyCallerName As String = (New Diagnostics.StackTrace()).GetFrame(0).GetMethod().Name
        Try
            ' The path is resolved only while LogFileName is empty and is then kept for later
            ' calls.
            If LogFileName = "" Then
                Dim _FolderSettings As New Engine.Applications
                LogFileName = System.IO.Path.Combine(_FolderSettings.GetPathFolderAllUserSettings("", "Operator Interface"), "OperatorInterface.log")
            End If
            ' The product header and the date are written only when a new file is created.
            If System.IO.File.Exists(LogFileName) = False Then
                Using sw As IO.StreamWriter = New IO.StreamWriter(LogFileName, True)

                    Dim Header As String = Application.ProductName & " " & Application.ProductVersion
                    Dim DateTimeString As String = Format(Today, "dd.MM.yyyy").ToString & " " & _
                      Format(TimeOfDay, "HH:mm:ss").ToString
                    sw.WriteLine(Header)
                    sw.WriteLine(DateTimeString)
                End Using
            End If

            ' Messages already starting with "PRC:" keep their own caller, as WriteError's debug
            ' line does. Other messages get the compiler-supplied caller, e.g. "PRC: Start; text".
            If Not LogString.StartsWith("PRC:") Then
                LogString = String.Format("PRC: {0}; {1}", caller, LogString)
            End If

            ' Each call opens the file in append mode and closes it again; lines carry only the
            ' time of day.
            Using sw As IO.StreamWriter = New IO.StreamWriter(LogFileName, True)

                Dim DateTimeString As String = Format(TimeOfDay, "HH:mm:ss").ToString
                sw.WriteLine(DateTimeString & " " & LogString)

            End Using

        Catch ex As UnauthorizedAccessException
            ' Both handlers only show the error, so a logging failure never reaches the caller.
            MessageBox.Show(ex.Message, "Error writing log file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error writing log file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
