' Stand-in for the measuring host's automation API (PCDLRN): the commands of a part program.
' A command is a type, an ID and named fields (field name, or name[n] for index n > 0) holding text.
Namespace PCDLRN

    Public Class Commands

        Friend ReadOnly List As New List(Of Command)
        Private ReadOnly _owner As PartProgram
        Private _insertAfter As Command
        Friend Executing As Command

        Friend Sub New(owner As PartProgram)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                SyncLock List
                    Return List.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>By 1-based index, or by ID (Nothing when no command has it).</summary>
        Public ReadOnly Property Item(index As Object) As Command
            Get
                SyncLock List
                    If TypeOf index Is String Then
                        Dim key = CStr(index)
                        Return List.Find(Function(c) String.Equals(c.ID, key, StringComparison.OrdinalIgnoreCase))
                    End If
                    Dim i = CInt(index)
                    If i < 1 OrElse i > List.Count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                    Return List(i - 1)
                End SyncLock
            End Get
        End Property

        Public ReadOnly Property LastCommand As Command
            Get
                SyncLock List
                    Return If(List.Count > 0, List(List.Count - 1), Nothing)
                End SyncLock
            End Get
        End Property

        ''' <summary>The command executing; outside a run, the one at the insertion point.</summary>
        Public ReadOnly Property CurrentCommand As Command
            Get
                If Executing IsNot Nothing Then Return Executing
                Return If(_insertAfter, LastCommand)
            End Get
        End Property

        Public Function InsertionPointAfter(cmd As Command) As Boolean
            _insertAfter = cmd
            Return True
        End Function

        ''' <summary>Inserts a new command after the insertion point, which then moves behind it.</summary>
        Public Function Add(type As OBTYPE, AutoTimeStamp As Boolean) As Command
            Dim cmd As New Command(Me, type)
            SyncLock List
                Dim at = If(_insertAfter Is Nothing, List.Count, List.IndexOf(_insertAfter) + 1)
                If at <= 0 Then at = List.Count
                List.Insert(at, cmd)
            End SyncLock
            _insertAfter = cmd
            Return cmd
        End Function

        Friend Sub Append(cmd As Command)
            SyncLock List
                List.Add(cmd)
            End SyncLock
        End Sub

        Friend ReadOnly Property Owner As PartProgram
            Get
                Return _owner
            End Get
        End Property

    End Class

    Public Class Command

        Private ReadOnly _commands As Commands
        Friend ReadOnly TypeCode As Integer
        Friend ReadOnly Fields As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(commands As Commands, type As Integer)
            _commands = commands
            TypeCode = type
            Marked = True
        End Sub

        Public ReadOnly Property Type As OBTYPE
            Get
                Return CType(TypeCode, OBTYPE)
            End Get
        End Property

        Public ReadOnly Property ID As String
            Get
                Return Field("ID")
            End Get
        End Property

        Public Property Marked As Boolean

        Public ReadOnly Property IsFlowControl As Boolean
            Get
                Select Case Type
                    ' Only these three types count as flow control in the stub; the host's other
                    ' flow-control commands, such as IF, WHILE or LOOP blocks, give False here and
                    ' so get no FlowControlCommand view.
                    Case OBTYPE.ASSIGNMENT, OBTYPE.GOTO_COMMAND, OBTYPE.LABEL_CMD
                        Return True
                End Select
                Return False
            End Get
        End Property

        Public ReadOnly Property IsDimension As Boolean
            Get
                Return TypeCode = PartProgram.DimensionType
            End Get
        End Property

        Public ReadOnly Property IsFCFCommand As Boolean
            Get
                ' Always False: the stub never reports a feature control frame dimension, whereas
                ' the host returns True for one.
                Return False
            End Get
        End Property

        Public ReadOnly Property IsConstructedFeature As Boolean
            Get
                ' Only the offset-point construction counts as constructed here; the host returns
                ' True for its other constructed features too.
                Return Type = OBTYPE.CONST_OFF_POINT
            End Get
        End Property

        Public ReadOnly Property FlowControlCommand As FlowControlCmd
            Get
                Return If(IsFlowControl, New FlowControlCmd(Me), Nothing)
            End Get
        End Property

        Public ReadOnly Property CommentCommand As Comment
            Get
                Return If(Type = OBTYPE.SET_COMMENT, New Comment(Me), Nothing)
            End Get
        End Property

        Public ReadOnly Property TraceFieldCommand As TRACEFIELD
            Get
                Return If(TypeCode = PartProgram.TraceFieldType, New TRACEFIELD(Field("NAME")), Nothing)
            End Get
        End Property

        ''' <summary>A field's value: an Integer when the text is a whole number, else the text.</summary>
        Default Public ReadOnly Property Item(fieldType As ENUM_FIELD_TYPES, index As Integer) As Object
            Get
                Dim text = Field(Key(fieldType, index))
                Dim number As Integer
                If Integer.TryParse(text, number) Then Return number
                ' An empty or missing field gives the Integer 0, not an empty string, so a caller
                ' can't tell it from a field holding "0".
                Return If(text = "", CObj(0), text)
            End Get
        End Property

        Public Function GetText(fieldType As ENUM_FIELD_TYPES, Optional index As Integer = 0) As String
            Return Field(Key(fieldType, index))
        End Function

        Public Function PutText(text As String, fieldType As ENUM_FIELD_TYPES, index As Integer) As Boolean
            SetField(Key(fieldType, index), text)
            Return True
        End Function

        Public Function SetExpression(expression As String, fieldType As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
            ' The expression is stored as plain text without being parsed or checked, so an
            ' invalid expression still returns True.
            SetField(Key(fieldType, index), expression)
            Return True
        End Function

        ''' <summary>A toggle field takes the number of its state (or its text).</summary>
        Public Function SetToggleString(value As Object, fieldType As ENUM_FIELD_TYPES, Optional index As Integer = 0) As Boolean
            SetField(Key(fieldType, index), CStr(value))
            Return True
        End Function

        ''' <summary>Nothing is drawn here.</summary>
        Public Sub ReDraw()
        End Sub

        ''' <summary>GETSETTING("LANGSTR(n)") gives the host's text n (a plain stand-in text); a
        ''' variable gives its last assigned value; a literal gives itself.</summary>
        Public Function SolveExpression(expression As String) As ExpressionValue
            Dim e = If(expression, "").Trim()
            Dim m = System.Text.RegularExpressions.Regex.Match(e, "^GETSETTING\(""LANGSTR\((\d+)\)""\)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If m.Success Then Return New ExpressionValue(PartProgram.LanguageString(CInt(m.Groups(1).Value)))
            Dim value As String = Nothing
            ' One variable lookup is the only evaluation: arithmetic and functions other than
            ' GETSETTING with LANGSTR are not computed, so "1+2" comes back as the text "1+2"
            ' where the host gives 3, and a variable holding another variable's name gives that
            ' name.
            If _commands.Owner.Variables.TryGetValue(e, value) Then e = value
            If e.Length >= 2 AndAlso e.StartsWith("""") AndAlso e.EndsWith("""") Then e = e.Substring(1, e.Length - 2)
            Return New ExpressionValue(e)
        End Function

        Friend Shared Function Key(fieldType As ENUM_FIELD_TYPES, index As Integer) As String
            Return If(index = 0, fieldType.ToString(), $"{fieldType}[{index}]")
        End Function

        Friend Function Field(name As String) As String
            SyncLock Fields
                Dim value As String = Nothing
                Return If(Fields.TryGetValue(name, value), value, "")
            End SyncLock
        End Function

        Friend Sub SetField(name As String, value As String)
            SyncLock Fields
                Fields(name) = If(value, "")
            End SyncLock
        End Sub

    End Class

    ''' <summary>The assignment view of a flow-control command.</summary>
    Public Class FlowControlCmd

        Private ReadOnly _cmd As Command

        Friend Sub New(cmd As Command)
            _cmd = cmd
        End Sub

        Public Function GetLeftSideOfExpression() As String
            Return If(_cmd.Type = OBTYPE.ASSIGNMENT, _cmd.Field("DEST_EXPR"), "")
        End Function

        Public Function GetRightSideOfExpression() As String
            Return If(_cmd.Type = OBTYPE.ASSIGNMENT, _cmd.Field("SRC_EXPR"), "")
        End Function

        Public Function SetRightSideOfAssignment(expression As String) As Boolean
            If _cmd.Type <> OBTYPE.ASSIGNMENT Then Return False
            _cmd.SetField("SRC_EXPR", expression)
            Return True
        End Function

    End Class

    ''' <summary>The comment view of a comment command; Input is the operator's entry.</summary>
    Public Class Comment

        Private ReadOnly _cmd As Command

        Friend Sub New(cmd As Command)
            _cmd = cmd
        End Sub

        Public ReadOnly Property Input As String
            Get
                Return _cmd.Field("INPUT")
            End Get
        End Property

    End Class

    Public Class TRACEFIELD

        Friend Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

    End Class

    ''' <summary>Declared by the program; the stand-in gives none out.</summary>
    Public Class DimensionCmd
    End Class

    Public Class ExpressionValue

        Friend Sub New(value As String)
            StringValue = value
        End Sub

        Public ReadOnly Property StringValue As String

    End Class

End Namespace
