' Stand-in for the measuring host's automation API (PCDLRN): the application, its part program
' list, its events and the small objects the events hand over. No measuring, no host dialogs.
Namespace PCDLRN

    <ProgId("PCDLRN.Application")>
    <ComVisible(True)>
    Public Class Application

        Private ReadOnly _partPrograms As PartPrograms
        Private ReadOnly _events As New ApplicationObjectEvents(Threading.SynchronizationContext.Current)
        Friend ReadOnly Machine As New Machine()

        ''' <summary>Creating the application makes it the running instance GetObject finds.</summary>
        Public Sub New()
            _partPrograms = New PartPrograms(Me)
            HostObjects.Register(Me)
        End Sub

        Public Property Visible As Boolean = True

        Public ReadOnly Property PartPrograms As PartPrograms
            Get
                Return _partPrograms
            End Get
        End Property

        Public ReadOnly Property ActivePartProgram As PartProgram
            Get
                Return _partPrograms.Active
            End Get
        End Property

        Public ReadOnly Property ApplicationEvents As ApplicationObjectEvents
            Get
                Return _events
            End Get
        End Property

        ''' <summary>
        ''' Returns True at once and ignores timeout; the host's method waits until the application
        ''' is ready or the timeout runs out.
        ''' </summary>
        Public Function WaitUntilReady(timeout As Integer) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Only sets Visible here; no window is resized.
        ''' </summary>
        Public Sub Maximize()
            Visible = True
        End Sub

        ''' <summary>
        ''' Empty body: nothing is minimized here, whereas the host minimizes its window.
        ''' </summary>
        Public Sub Minimize()
        End Sub

        ''' <summary>The host's settings are not here: the default given is returned.</summary>
        Public Function GetRegistryInt(section As String, entry As String, defaultValue As Integer) As Integer
            Return defaultValue
        End Function

        ''' <summary>
        ''' Like GetRegistryInt, the host's settings are not read, so the default comes back for
        ''' every section and entry.
        ''' </summary>
        Public Function GetRegistryString(section As String, entry As String, defaultValue As String) As String
            Return defaultValue
        End Function

    End Class

    Public Class PartPrograms

        Private ReadOnly _app As Application
        Private ReadOnly _list As New List(Of PartProgram)
        Friend Active As PartProgram

        Friend Sub New(app As Application)
            _app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                SyncLock _list
                    Return _list.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>By 1-based index, by name or by full name. Nothing when there is none.</summary>
        Public ReadOnly Property Item(index As Object) As PartProgram
            Get
                SyncLock _list
                    If TypeOf index Is String Then
                        Dim key = CStr(index)
                        Return _list.Find(Function(p) String.Equals(p.Name, key, StringComparison.OrdinalIgnoreCase) OrElse
                                                      String.Equals(p.FullName, key, StringComparison.OrdinalIgnoreCase))
                    End If
                    Dim i = CInt(index)
                    Return If(i >= 1 AndAlso i <= _list.Count, _list(i - 1), Nothing)
                End SyncLock
            End Get
        End Property

        ''' <summary>Reads a part program file (format: see PartProgram.vb).</summary>
        Public Function Open(fileName As String, machineName As String) As PartProgram
            ' machineName is ignored: no machine is attached to the part program in this stub,
            ' whereas the host opens the program for the named machine.
            Dim pp = PartProgram.Load(_app, fileName)
            Attach(pp)
            Return pp
        End Function

        ''' <summary>A new, empty part program; its file is written on save.</summary>
        Public Function Add(fileName As String, units As UNITTYPE, machineName As String, probeName As String) As PartProgram
            ' units, machineName and probeName are ignored here; the new part program keeps none
            ' of them, whereas the host creates it with those units, that machine and that probe.
            Dim pp As New PartProgram(_app, fileName)
            Attach(pp)
            Return pp
        End Function

        Public Sub CloseAll()
            Dim all As PartProgram()
            SyncLock _list
                all = _list.ToArray()
            End SyncLock
            For Each pp In all
                pp.Quit()
            Next
        End Sub

        Private Sub Attach(pp As PartProgram)
            SyncLock _list
                _list.Add(pp)
                Active = pp
            End SyncLock
            _app.ApplicationEvents.RaiseOpenPartProgram(pp)
        End Sub

        Friend Sub Detach(pp As PartProgram)
            SyncLock _list
                _list.Remove(pp)
                If Active Is pp Then Active = If(_list.Count > 0, _list(_list.Count - 1), Nothing)
            End SyncLock
        End Sub

    End Class

    ''' <summary>The host's application events, with the signatures the program's sinks use. As an
    ''' out-of-process server's events reach the subscriber's window thread, each is raised on the
    ''' thread that created the application (through its synchronization context, the host going on
    ''' when the handler returns); without a context, on the host's own thread.</summary>
    Public Class ApplicationObjectEvents

        Private ReadOnly _context As Threading.SynchronizationContext

        Friend Sub New(context As Threading.SynchronizationContext)
            _context = context
        End Sub

        Private Sub Deliver(raise As Action)
            If _context Is Nothing Then raise() Else _context.Send(Sub(state) raise(), Nothing)
        End Sub

        Public Event OnOpenPartProgram(PartProg As PartProgram)
        Public Event OnStartExecution(PartProg As PartProgram)
        Public Event OnEndExecution(PartProg As PartProgram, TerminationType As Integer)
        Public Event OnObjectAboutToExecute(PartProg As PartProgram, Cmd As Command)
        Public Event OnObjectAboutToExecute2(PartProg As PartProgram, Cmd As Command, Arm As Integer)
        Public Event OnObjectExecuted(PartProg As PartProgram, Cmd As Command)
        Public Event OnObjectExecuted2(PartProg As PartProgram, Cmd As Command, Arm As Integer)
        Public Event OnPCDMessageBoxOpen(PCDMessageBox As PCDMessageBox)
        Public Event OnPCDMessageBoxClose(PCDMessageBox As PCDMessageBox, PushedBtnID As Integer)
        Public Event OnCommentInputDialogOpen(CommentInputDialog As CommentInputDialog)
        Public Event OnCommentInputDialogClose(CommentInputDialog As CommentInputDialog, PushedBtnID As Integer)
        Public Event OnUpdateStatusMessage(Msg As String)
        ''' <summary>
        ''' No method of this class raises the remote-panel events or OnDialogOpen, and RaiseEvent
        ''' works only inside the declaring class, so in this stub these handlers never run.
        ''' </summary>
        Public Event OnOpenRemotePanelDialog(PartProg As PartProgram, DialogId As Integer, hWnd As Integer, Message As String, BtnId1 As Integer, BtnId2 As Integer, BtnId3 As Integer, BtnId4 As Integer, DefaultBtn As Integer)
        Public Event OnOpenRemotePanelDialog2(PartProg As PartProgram, DialogId As Integer, hWnd As Integer, Message As String, BtnId1 As Integer, BtnId2 As Integer, BtnId3 As Integer, BtnId4 As Integer, BtnId5 As Integer, DefaultBtn As Integer)
        Public Event OnCloseRemotePanelDialog(PartProg As PartProgram, DialogId As Integer, hClosedWnd As Integer, Message As String, PushedBtnID As Integer)
        Public Event OnCloseExecutionDialog(ExecutionWindow As ExecutionWindow)
        Public Event OnDialogOpen(Dialog As DmisDialog)

        Friend Sub RaiseOpenPartProgram(pp As PartProgram)
            Deliver(Sub() RaiseEvent OnOpenPartProgram(pp))
        End Sub

        Friend Sub RaiseStartExecution(pp As PartProgram)
            Deliver(Sub() RaiseEvent OnStartExecution(pp))
        End Sub

        Friend Sub RaiseEndExecution(pp As PartProgram, terminationType As Integer)
            Deliver(Sub() RaiseEvent OnEndExecution(pp, terminationType))
        End Sub

        Friend Sub RaiseAboutToExecute(pp As PartProgram, cmd As Command)
            Deliver(Sub() RaiseEvent OnObjectAboutToExecute(pp, cmd))
            ' Arm is always 1 here, while the host passes the arm that executes the command on a
            ' multi-arm machine.
            Deliver(Sub() RaiseEvent OnObjectAboutToExecute2(pp, cmd, 1))
        End Sub

        Friend Sub RaiseExecuted(pp As PartProgram, cmd As Command)
            Deliver(Sub() RaiseEvent OnObjectExecuted(pp, cmd))
            ' As in RaiseAboutToExecute, the arm number handed to OnObjectExecuted2 is fixed at 1.
            Deliver(Sub() RaiseEvent OnObjectExecuted2(pp, cmd, 1))
        End Sub

        Friend Sub RaiseMessageBoxOpen(box As PCDMessageBox)
            Deliver(Sub() RaiseEvent OnPCDMessageBoxOpen(box))
        End Sub

        Friend Sub RaiseMessageBoxClose(box As PCDMessageBox, pushedBtnID As Integer)
            Deliver(Sub() RaiseEvent OnPCDMessageBoxClose(box, pushedBtnID))
        End Sub

        Friend Sub RaiseInputDialogOpen(dlg As CommentInputDialog)
            Deliver(Sub() RaiseEvent OnCommentInputDialogOpen(dlg))
        End Sub

        Friend Sub RaiseInputDialogClose(dlg As CommentInputDialog, pushedBtnID As Integer)
            Deliver(Sub() RaiseEvent OnCommentInputDialogClose(dlg, pushedBtnID))
        End Sub

        Friend Sub RaiseStatusMessage(msg As String)
            Deliver(Sub() RaiseEvent OnUpdateStatusMessage(msg))
        End Sub

        Friend Sub RaiseCloseExecutionDialog(win As ExecutionWindow)
            Deliver(Sub() RaiseEvent OnCloseExecutionDialog(win))
        End Sub

    End Class

    ''' <summary>The machine; the stand-in never reports a machine error.</summary>
    Public Class Machine
        Public Event ErrorMsg(Msg As String, ErrorType As Integer)
    End Class

    ''' <summary>The execution window of a running part program.</summary>
    Public Class ExecutionWindow

        Private ReadOnly _commands As Commands
        Friend Paused As Boolean
        Friend Cancelled As Boolean
        Friend Running As Boolean

        Friend Sub New(commands As Commands)
            _commands = commands
        End Sub

        Public Property Visible As Boolean

        Public ReadOnly Property Available As Boolean
            Get
                Return Running
            End Get
        End Property

        Public Sub CancelExecution()
            Cancelled = True
        End Sub

        Public Sub [Continue]()
            Paused = False
        End Sub

        Public Sub [Stop]()
            Paused = True
        End Sub

        ''' <summary>Erases the last hit of the executing command: its hit count (field N_HITS)
        ''' goes down by one while it has any.</summary>
        Public Sub EraseHit()
            Dim cmd = _commands.Executing
            Dim hits As Integer
            If cmd IsNot Nothing AndAlso Integer.TryParse(cmd.GetText(ENUM_FIELD_TYPES.N_HITS), hits) AndAlso hits > 0 Then
                cmd.PutText(CStr(hits - 1), ENUM_FIELD_TYPES.N_HITS, 0)
            End If
        End Sub

    End Class

    ''' <summary>A message box of an operator comment. It waits until a button is pressed.</summary>
    Public Class PCDMessageBox

        Private ReadOnly _buttons As ENUM_BUTTON_TYPE()
        Friend Pressed As Integer

        Friend Sub New(message As String, caption As String, ParamArray buttons As ENUM_BUTTON_TYPE())
            Me.Message = message
            Me.Caption = caption
            _buttons = buttons
        End Sub

        Public ReadOnly Property Message As String
        Public ReadOnly Property Caption As String

        Public Function HasButton(button As ENUM_BUTTON_TYPE) As Boolean
            Return Array.IndexOf(_buttons, button) >= 0
        End Function

        Public Function PressButton(button As ENUM_BUTTON_TYPE) As ENUM_PRESS_BUTTON_RESULTS
            If Not HasButton(button) Then Return ENUM_PRESS_BUTTON_RESULTS.PRESS_BUTTON_NOT_FOUND
            Pressed = button
            Return ENUM_PRESS_BUTTON_RESULTS.PRESS_BUTTON_SUCCESS
        End Function

        ''' <summary>
        ''' Empty body: the box's window is not moved in the z-order here, unlike the host's box.
        ''' </summary>
        Public Sub BringToZPosition(mode As BringToZPositionMode)
        End Sub

        Public Overrides Function ToString() As String
            Return Message
        End Function

    End Class

    ''' <summary>The input dialog of an input comment. It waits until OK or Cancel is pressed.</summary>
    Public Class CommentInputDialog

        Friend Pressed As Integer
        Friend InputText As String

        Friend Sub New(message As String, text As String)
            Me.Message = message
            InputText = text
        End Sub

        Public ReadOnly Property Message As String

        Public Sub SetInputText(text As String)
            InputText = text
        End Sub

        Public Sub PressOKButton()
            Pressed = ENUM_BUTTON_TYPE.BUTTON_TYPE_OK
        End Sub

        Public Sub PressCancelButton()
            Pressed = ENUM_BUTTON_TYPE.BUTTON_TYPE_CANCEL
        End Sub

    End Class

    ''' <summary>A host dialog; the stand-in opens none.</summary>
    Public Class DmisDialog

        Public ReadOnly Property Handle As Integer
        Public ReadOnly Property IsReady As Boolean = True

        ''' <summary>
        ''' Empty body, as for PCDMessageBox: no window is moved.
        ''' </summary>
        Public Sub BringToZPosition(mode As BringToZPositionMode)
        End Sub

    End Class

End Namespace
