' Stand-in for the measuring host's automation API (PCDLRN): a part program and its file.
'
' The part program file is the stand-in's own plain text format, one command a line:
'   # text                          a note line; ignored, not a command (blank lines too)
'   ASSIGN/V1=expression            an assignment (ASSIGNMENT: DEST_EXPR V1, SRC_EXPR the rest of the line)
'   COMMENT/OPER,text               a comment (SET_COMMENT, COMMENT_FIELD[1] = rest of line); the kind
'                                   is COMMENT_TYPE 1 OPER (a message box during a run), 2 REPT,
'                                   3 INPUT (an input dialog) or 4 DOC (2 and 4 show nothing)
'   DIM/D1,nominal,measured,plustol,minustol    a dimension with its values
'   TYPE/ID,FIELD=value,FIELD[2]=value,...      any other command: TYPE is an OBTYPE name (or a
'                                   number; TRACEFIELD is 191), FIELD an ENUM_FIELD_TYPES name (index
'                                   n > 0 as FIELD[n]) or a free name; in values "\," is a comma,
'                                   "\n" a line break and "\\" a backslash
' A leading "~" marks a command that is not Marked: a run skips it (a marked GOTO jumps).
' Example:  START_ALIGN/A1   MAN_DCC_MODE/,MODE_TYPE=1   LABEL_CMD/L1   GOTO_COMMAND/,LABEL_ID=L1
' Writing gives the same forms; a command that has more fields than the short form holds is
' written in the TYPE/ID form.
Imports System.Threading

Namespace PCDLRN

    Public Class PartProgram

        Friend Const DimensionType As Integer = 1100
        Friend Const TraceFieldType As Integer = 191
        Private Shared ReadOnly CommentKinds As String() = {"", "OPER", "REPT", "INPUT", "DOC"}

        Private ReadOnly _app As Application
        Private ReadOnly _commands As Commands
        Private _fullName As String
        Private ReadOnly _execWindow As ExecutionWindow
        Friend ReadOnly Variables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(app As Application, fileName As String)
            _app = app
            _fullName = fileName
            _commands = New Commands(Me)
            _execWindow = New ExecutionWindow(_commands)
        End Sub

        Public ReadOnly Property Commands As Commands
            Get
                Return _commands
            End Get
        End Property

        Public ReadOnly Property ActiveMachine As Machine
            Get
                Return _app.Machine
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return _fullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _fullName.Substring(SeparatorAt() + 1)
            End Get
        End Property

        Public ReadOnly Property PartName As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(Name)
            End Get
        End Property

        ''' <summary>The folder, ending with a separator, so that Path + Name is the full name.</summary>
        Public ReadOnly Property Path As String
            Get
                Return _fullName.Substring(0, SeparatorAt() + 1)
            End Get
        End Property

        ''' <summary>The last "\" or "/" of the full name; paths come in either form.</summary>
        Private Function SeparatorAt() As Integer
            Return _fullName.LastIndexOfAny({"\"c, "/"c})
        End Function

        Public ReadOnly Property EditWindow As New EditWindow()
        Public ReadOnly Property PartProgramSettings As New PartProgramSettings()

        Public ReadOnly Property OldBasic As OldBasic
            Get
                Return New OldBasic(Me)
            End Get
        End Property

        Public ReadOnly Property ExecutionWasCancelled As Boolean

        Public Function GetExecutionWindow(index As Integer) As ExecutionWindow
            Return _execWindow
        End Function

        ''' <summary>
        ''' This stub always gives one fixed schema name, whatever current is; the host's own call
        ''' lists the file versions it can save a part program in.
        ''' </summary>
        Public Function GetAvailableSchemasForSaveAs(current As Boolean) As String()
            Return {"Current"}
        End Function

        ''' <summary>Writes the file under fileName (the schema is not used).</summary>
        Public Function SaveAs3(fileName As String, schema As Object, PromptForOperatorOptions As Boolean) As Boolean
            _fullName = fileName
            IO.File.WriteAllLines(_fullName, _commands.List.ToArray().Select(AddressOf Format))
            Return True
        End Function

        ''' <summary>Saves and closes.</summary>
        Public Function Close() As Boolean
            SaveAs3(_fullName, Nothing, False)
            Return Quit()
        End Function

        ''' <summary>Closes without saving.</summary>
        Public Function Quit() As Boolean
            _execWindow.Cancelled = True
            _app.PartPrograms.Detach(Me)
            Return True
        End Function

#Region "Run"

        ''' <summary>Starts a run on a background thread and returns at once. The run walks the marked
        ''' commands (following GOTOs), raising OnObjectAboutToExecute(2) and OnObjectExecuted(2) for
        ''' each, a message box for an operator comment and an input dialog for an input comment, and
        ''' ends with OnEndExecution (1 done, 2 cancelled).</summary>
        Public Function AsyncExecute() As Boolean
            If _execWindow.Running Then Return False
            _execWindow.Running = True
            _execWindow.Cancelled = False
            _execWindow.Paused = False
            _ExecutionWasCancelled = False
            Dim t As New Thread(AddressOf Run) With {.IsBackground = True, .Name = "PCDLRN execution"}
            t.Start()
            Return True
        End Function

        Private Sub Run()
            Dim ev = _app.ApplicationEvents
            Dim termination As Integer = 1
            Try
                Variables.Clear()
                ev.RaiseStartExecution(Me)
                Dim index As Integer = 0, steps As Integer = 0
                Do
                    Dim cmd As Command
                    SyncLock _commands.List
                        If index >= _commands.List.Count Then Exit Do
                        cmd = _commands.List(index)
                    End SyncLock
                    index += 1
                    steps += 1
                    If steps > 100000 Then Throw New InvalidOperationException("Endless loop in the part program.")
                    If Not WaitWhilePaused() Then termination = 2 : Exit Do
                    If Not cmd.Marked Then Continue Do
                    _commands.Executing = cmd
                    ev.RaiseAboutToExecute(Me, cmd)
                    If Not Execute(cmd, index) Then termination = 2 : Exit Do
                    ev.RaiseExecuted(Me, cmd)
                Loop
                If _execWindow.Cancelled Then termination = 2
            Catch ex As Exception
                ev.RaiseStatusMessage(ex.Message)
                termination = 2
            Finally
                _commands.Executing = Nothing
                _execWindow.Running = False
                _ExecutionWasCancelled = termination = 2
            End Try
            ev.RaiseCloseExecutionDialog(_execWindow)
            ev.RaiseEndExecution(Me, termination)
        End Sub

        ''' <summary>Runs one command; False when the run is to stop. A taken GOTO sets index.</summary>
        Private Function Execute(cmd As Command, ByRef index As Integer) As Boolean
            Dim ev = _app.ApplicationEvents
            Select Case cmd.Type
                Case OBTYPE.ASSIGNMENT
                    Variables(cmd.Field("DEST_EXPR")) = cmd.Field("SRC_EXPR")
                Case OBTYPE.GOTO_COMMAND
                    Dim target = cmd.Field("LABEL_ID")
                    SyncLock _commands.List
                        Dim at = _commands.List.FindIndex(Function(c) c.Type = OBTYPE.LABEL_CMD AndAlso String.Equals(c.ID, target, StringComparison.OrdinalIgnoreCase))
                        If at >= 0 Then index = at + 1
                    End SyncLock
                Case OBTYPE.SET_COMMENT
                    Dim text = cmd.Field(Command.Key(ENUM_FIELD_TYPES.COMMENT_FIELD, 1))
                    Select Case cmd.Field("COMMENT_TYPE")
                        Case "1"
                            Dim box As New PCDMessageBox(text, "Host", ENUM_BUTTON_TYPE.BUTTON_TYPE_OK, ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL)
                            ev.RaiseMessageBoxOpen(box)
                            Do While box.Pressed = 0 AndAlso Not _execWindow.Cancelled
                                Thread.Sleep(50)
                            Loop
                            ev.RaiseMessageBoxClose(box, box.Pressed)
                            If box.Pressed <> ENUM_BUTTON_TYPE.BUTTON_TYPE_OK Then _execWindow.Cancelled = True : Return False
                        Case "3"
                            Dim dlg As New CommentInputDialog(text, cmd.Field("INPUT"))
                            ev.RaiseInputDialogOpen(dlg)
                            Do While dlg.Pressed = 0 AndAlso Not _execWindow.Cancelled
                                Thread.Sleep(50)
                            Loop
                            ev.RaiseInputDialogClose(dlg, dlg.Pressed)
                            If dlg.Pressed <> ENUM_BUTTON_TYPE.BUTTON_TYPE_OK Then _execWindow.Cancelled = True : Return False
                            cmd.SetField("INPUT", dlg.InputText)
                    End Select
            End Select
            Return Not _execWindow.Cancelled
        End Function

        Private Function WaitWhilePaused() As Boolean
            Do While _execWindow.Paused AndAlso Not _execWindow.Cancelled
                Thread.Sleep(50)
            Loop
            Return Not _execWindow.Cancelled
        End Function

        ''' <summary>The host's language texts the program asks for; plain texts of the stand-in.</summary>
        Friend Shared Function LanguageString(number As Integer) As String
            Select Case number
                Case 598 : Return "Move the wrist to %s."
                Case 635 : Return "Load the probe."
                Case 636 : Return "The probe is not defined."
                Case 5907 : Return "Save the part program as?"
                Case 64942 : Return "Collision check."
                Case 5725 : Return "The probe is not calibrated."
                Case 5726 : Return "The probe was not calibrated recently."
                Case 5994 : Return "Move."
            End Select
            Return ""
        End Function

#End Region

#Region "File"

        Friend Shared Function Load(app As Application, fileName As String) As PartProgram
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("Part program not found.", fileName)
            Dim pp As New PartProgram(app, fileName)
            For Each line In IO.File.ReadAllLines(fileName)
                Dim cmd = pp.Parse(line)
                If cmd IsNot Nothing Then pp._commands.Append(cmd)
            Next
            Return pp
        End Function

        Private Function Parse(line As String) As Command
            Dim text = line.Trim()
            If text = "" OrElse text.StartsWith("#") Then Return Nothing
            Dim marked = Not text.StartsWith("~")
            If Not marked Then text = text.Substring(1).TrimStart()
            Dim slash = text.IndexOf("/"c)
            Dim typeName = If(slash < 0, text, text.Substring(0, slash)).Trim().ToUpperInvariant()
            Dim rest = If(slash < 0, "", text.Substring(slash + 1))
            Dim cmd As Command
            Select Case typeName
                Case "ASSIGN"
                    cmd = New Command(_commands, OBTYPE.ASSIGNMENT)
                    Dim eq = rest.IndexOf("="c)
                    cmd.SetField("DEST_EXPR", If(eq < 0, rest, rest.Substring(0, eq)).Trim())
                    cmd.SetField("SRC_EXPR", If(eq < 0, "", rest.Substring(eq + 1).Trim()))
                Case "COMMENT"
                    cmd = New Command(_commands, OBTYPE.SET_COMMENT)
                    Dim comma = rest.IndexOf(","c)
                    Dim kind = Array.IndexOf(CommentKinds, If(comma < 0, rest, rest.Substring(0, comma)).Trim().ToUpperInvariant())
                    cmd.SetField("COMMENT_TYPE", CStr(Math.Max(kind, 1)))
                    cmd.SetField(Command.Key(ENUM_FIELD_TYPES.COMMENT_FIELD, 1), If(comma < 0, "", rest.Substring(comma + 1)))
                Case "DIM"
                    cmd = New Command(_commands, DimensionType)
                    Dim parts = SplitFields(rest)
                    Dim names = {"ID", "NOMINAL", "MEASURED", "PLUSTOL", "MINUSTOL"}
                    For i = 0 To Math.Min(parts.Count, names.Length) - 1
                        cmd.SetField(names(i), parts(i).Trim())
                    Next
                Case Else
                    cmd = New Command(_commands, TypeCodeOf(typeName))
                    Dim parts = SplitFields(rest)
                    If parts.Count > 0 Then cmd.SetField("ID", parts(0).Trim())
                    For Each part In parts.Skip(1)
                        Dim eq = part.IndexOf("="c)
                        If eq > 0 Then cmd.SetField(part.Substring(0, eq).Trim(), part.Substring(eq + 1))
                    Next
            End Select
            cmd.Marked = marked
            Return cmd
        End Function

        Private Shared Function Format(cmd As Command) As String
            Dim prefix = If(cmd.Marked, "", "~")
            Dim fields As KeyValuePair(Of String, String)()
            SyncLock cmd.Fields
                fields = cmd.Fields.Where(Function(f) f.Value <> "").ToArray()
            End SyncLock
            Dim commentKind = 0
            Integer.TryParse(cmd.Field("COMMENT_TYPE"), commentKind)
            If cmd.Type = OBTYPE.ASSIGNMENT AndAlso Only(fields, "DEST_EXPR", "SRC_EXPR") AndAlso
                    Not cmd.Field("DEST_EXPR").Contains("=") AndAlso Not cmd.Field("SRC_EXPR").Contains(vbLf) Then
                Return $"{prefix}ASSIGN/{cmd.Field("DEST_EXPR")}={cmd.Field("SRC_EXPR")}"
            ElseIf cmd.Type = OBTYPE.SET_COMMENT AndAlso Only(fields, "COMMENT_TYPE", "COMMENT_FIELD[1]") AndAlso
                    commentKind >= 1 AndAlso commentKind < CommentKinds.Length AndAlso Not cmd.Field("COMMENT_FIELD[1]").Contains(vbLf) Then
                Return $"{prefix}COMMENT/{CommentKinds(commentKind)},{cmd.Field("COMMENT_FIELD[1]")}"
            ElseIf cmd.TypeCode = DimensionType AndAlso Only(fields, "ID", "NOMINAL", "MEASURED", "PLUSTOL", "MINUSTOL") Then
                Return $"{prefix}DIM/" & String.Join(",", {"ID", "NOMINAL", "MEASURED", "PLUSTOL", "MINUSTOL"}.Select(Function(n) Escape(cmd.Field(n))))
            End If
            Dim line = $"{prefix}{TypeNameOf(cmd.TypeCode)}/{Escape(cmd.Field("ID"))}"
            For Each f In fields
                If Not f.Key.Equals("ID", StringComparison.OrdinalIgnoreCase) Then line &= $",{f.Key}={Escape(f.Value)}"
            Next
            Return line
        End Function

        Private Shared Function Only(fields As KeyValuePair(Of String, String)(), ParamArray allowed As String()) As Boolean
            Return fields.All(Function(f) allowed.Contains(f.Key, StringComparer.OrdinalIgnoreCase))
        End Function

        Private Shared Function TypeCodeOf(name As String) As Integer
            Dim number As Integer
            If Integer.TryParse(name, number) Then Return number
            If name = "TRACEFIELD" Then Return TraceFieldType
            If name = "DIM" Then Return DimensionType
            Return CInt([Enum].Parse(GetType(OBTYPE), name, True))
        End Function

        Private Shared Function TypeNameOf(code As Integer) As String
            If code = TraceFieldType Then Return "TRACEFIELD"
            If code = DimensionType Then Return "DIM"
            Return If([Enum].IsDefined(GetType(OBTYPE), code), CType(code, OBTYPE).ToString(), CStr(code))
        End Function

        Private Shared Function Escape(value As String) As String
            Return value.Replace("\", "\\").Replace(",", "\,").Replace(vbCr, "").Replace(vbLf, "\n")
        End Function

        Private Shared Function SplitFields(text As String) As List(Of String)
            Dim result As New List(Of String)
            Dim current As New System.Text.StringBuilder()
            Dim i = 0
            Do While i < text.Length
                Dim c = text(i)
                If c = "\"c AndAlso i + 1 < text.Length Then
                    i += 1
                    current.Append(If(text(i) = "n"c, vbLf, text(i).ToString()))
                ElseIf c = ","c Then
                    result.Add(current.ToString())
                    current.Clear()
                Else
                    current.Append(c)
                End If
                i += 1
            Loop
            If text <> "" Then result.Add(current.ToString())
            Return result
        End Function

#End Region

    End Class

    Public Class EditWindow

        Public Property Visible As Boolean = True

        ''' <summary>Switches the edit window to command mode; nothing to show here.</summary>
        Public Sub CommandMode()
        End Sub

    End Class

    Public Class PartProgramSettings
        Public Property MinusTolerancesShowNegative As Boolean
    End Class

    ''' <summary>Counts the dimensions whose measured value lies outside nominal + plustol / - minustol.</summary>
    Public Class OldBasic

        Private ReadOnly _pp As PartProgram

        Friend Sub New(pp As PartProgram)
            _pp = pp
        End Sub

        Public Function GetDimOutTol() As Integer
            Dim count = 0
            Dim ci = Globalization.CultureInfo.InvariantCulture
            For Each cmd In _pp.Commands.List.ToArray()
                If Not cmd.IsDimension Then Continue For
                Dim nominal, measured, plus, minus As Double
                If Double.TryParse(cmd.Field("NOMINAL"), Globalization.NumberStyles.Float, ci, nominal) AndAlso
                   Double.TryParse(cmd.Field("MEASURED"), Globalization.NumberStyles.Float, ci, measured) Then
                    Double.TryParse(cmd.Field("PLUSTOL"), Globalization.NumberStyles.Float, ci, plus)
                    Double.TryParse(cmd.Field("MINUSTOL"), Globalization.NumberStyles.Float, ci, minus)
                    If measured > nominal + plus OrElse measured < nominal - Math.Abs(minus) Then count += 1
                End If
            Next
            Return count
        End Function

    End Class

End Namespace
