Imports System.Globalization.CultureInfo
Imports PCDLRN
Imports PCDMIS_OI.PcDmisCommands

''' <summary>
''' Shares state across its public calls, so their order matters. AlleParameterGefunden fills
''' pcdStruktur from the part program. StrukturInsProgrammSchreiben inserts the pallet block. While
''' doing so it counts insertions in Startanzahl and records OIPart.Start/End and
''' IndexLABELCMDForPalRun. PalettenVariablenImProgrammErsetzen reads those values before each run.
''' Calling the writer or the per-run replacement without a successful scan first leaves pcdStruktur
''' Nothing or stale.
''' </summary>
Partial Module MdlPreparePallet
    ''' <summary>
    ''' Written both as the ID of the inserted label and as the target of the inserted GOTO.
    ''' PalettenVariablenImProgrammErsetzen compares against it to confirm it found that GOTO, so
    ''' all three uses must stay equal.
    ''' </summary>
    Private Const GotoLabelName As String = "VORRICHTUNG"
    ''' <summary>
    ''' Text of the comment command that opens the inserted block. Its index becomes
    ''' pcdStruktur.OIPart.Start, the first command the per-run replacement scans.
    ''' </summary>
    Private Const OiPartBeginComment As String = "------------------------- OI PART BEGIN ------------------------"
    ''' <summary>
    ''' Text of the comment command that closes the inserted block. Its index becomes
    ''' pcdStruktur.OIPart.End.
    ''' </summary>
    Private Const OiPartEndComment As String = "------------------------- OI PART END --------------------------"

    Dim retval As String            ' Pcdlrn.Cmd.PutText() methods returns a string
    ''' <summary>
    ''' One flag per declared area variable, set by Variablennummer when its name is met in the
    ''' program. ReDim gives a fresh all-False array at the start of each replacement pass.
    ''' </summary>
    Dim BereichGefunden As Boolean()
    ''' <summary>
    ''' One flag per declared run variable, set by Variablennummer. AlleVariablenGefunden reads both
    ''' flag arrays to end VariablenImProgrammErsetzen early.
    ''' </summary>
    Dim VariableGefunden As Boolean()
    ''' <summary>
    ''' Program structure collected by AlleParameterGefunden: alignments, mode switches, first tip,
    ''' groups and, after writing, the OI part range. It is replaced on every scan, and its Group
    ''' list is set to Nothing once the group states are restored.
    ''' </summary>
    Dim pcdStruktur As PcdCommand
    ''' <summary>
    ''' Offset added to scan-time command indices to find the same commands after insertions. It
    ''' starts at 1 and grows by one per inserted command. The only other assignment is in
    ''' WKSExtern, which sets it to the command count for use in WKSInternMitVariablen.
    ''' </summary>
    Dim Startanzahl As Integer = 1

    ''' <summary>
    ''' Destination names and start expressions of the assignments written into the block, in
    ''' program order. VX..NK feed the HP offset point created right after them. The per-run pass
    ''' overwrites CURRUN..LASTFIXTUREPLACE, and it stops at LASTFIXTUREPLACE, so that entry must
    ''' stay last.
    ''' </summary>
    Private ReadOnly FixedAssignments As KeyValuePair(Of String, String)() = {
        New KeyValuePair(Of String, String)(key:="VX", value:="0"),
        New KeyValuePair(Of String, String)("VY", "0"),
        New KeyValuePair(Of String, String)("VZ", "0"),
        New KeyValuePair(Of String, String)("NX", "0"),
        New KeyValuePair(Of String, String)("NY", "0"),
        New KeyValuePair(Of String, String)("NZ", "0"),
        New KeyValuePair(Of String, String)("NI", "0"),
        New KeyValuePair(Of String, String)("NJ", "0"),
        New KeyValuePair(Of String, String)("NK", "1"),
        New KeyValuePair(Of String, String)("CURRUN", "1"),
        New KeyValuePair(Of String, String)("PARTNUMBERINROW", "1"),
        New KeyValuePair(Of String, String)("CURROWNUMBER", "0"),
        New KeyValuePair(Of String, String)("FIRSTFIXTUREPLACE", """False"""),
        New KeyValuePair(Of String, String)("LASTFIXTUREPLACE", """False""")
    }

    ''' <summary>
    ''' Assignments appended after the recalled alignment in WKSInternMitVariablen. They copy the
    ''' X/Y/Z of the HP2 point, written by PunktSchreiben, into the CUROFFSET variables.
    ''' </summary>
    Private ReadOnly OffsetAssignments As KeyValuePair(Of String, String)() = {
        New KeyValuePair(Of String, String)(key:="CUROFFSETX", value:="HP2.X"),
        New KeyValuePair(Of String, String)("CUROFFSETY", "HP2.Y"),
        New KeyValuePair(Of String, String)("CUROFFSETZ", "HP2.Z")
    }

    ''' <summary>
    ''' Builds a name-to-index lookup over the late-bound Name of each array element, ignoring case.
    ''' On duplicate names the first index wins. For example, names {"A", "b", "a"} give A→0 and
    ''' b→1, and "a" is skipped because it matches "A". A Nothing array yields an empty map, so
    ''' every lookup misses.
    ''' </summary>
    Private Function CreateVariableIndexMap(Variablen As Array) As Dictionary(Of String, Integer)
        Dim map As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        If Variablen Is Nothing Then Return map

        For i As Integer = 0 To Variablen.Length - 1
            Dim varName As String = CStr(Variablen(i).Name)
            If Not map.ContainsKey(varName) Then
                map.Add(varName, i)
            End If
        Next

        Return map
    End Function

    ''' <summary>
    ''' Blocks for the given time. When called off the UI thread, Invoke runs Sleep on the main
    ''' form's thread and waits for it. In both cases the UI and the caller are held for the whole
    ''' pause.
    ''' </summary>
    Private Sub PauseForCommandRefresh(milliseconds As Integer)
        Try
            If My.Forms.FrmHaupt.InvokeRequired Then
                My.Forms.FrmHaupt.Invoke(New Action(Of Integer)(AddressOf Threading.Thread.Sleep), milliseconds)
            Else
                Threading.Thread.Sleep(milliseconds)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Scans the part program from its first command. It collects groups, alignments, mode switches
    ''' and the first active tip. It marks the last alignment before DCC mode and the first
    ''' alignment after it. It returns True only when a DCC mode exists and an alignment before it
    ''' was marked; otherwise the matching message routine is called. Any exception is logged and
    ''' yields False.
    ''' </summary>
    Public Function AlleParameterGefunden() As Boolean
        Try
            ' A new structure per call, so a repeated scan never adds to the lists of an earlier
            ' one.
            pcdStruktur = New PcdCommand() With {
                .ALIGNMENT = New List(Of PcDmisCommands.Alignment),
                .MODE = New List(Of PcDmisCommands.Mode),
                .FIRSTTIP = New PcDmisCommands.Tip,
                .OIPart = New PcDmisCommands.OiPart,
                .Group = New List(Of PcdGroup)
            }

            ' PCD.Cmds is assigned even when no part program is open, so it is Nothing before the
            ' early False return.
            Dim oCMDs As Commands = PCD.Part?.Commands
            PCD.Cmds = oCMDs
            If oCMDs Is Nothing Then Return False

            With pcdStruktur
                Dim oAligns As List(Of Alignment) = .ALIGNMENT
                Dim oModes As List(Of Mode) = .MODE
                Dim oGroup As List(Of PCDMIS_OI.PcDmisCommands.PcdGroup) = .Group
                ' The Commands collection is indexed from 1, so idx runs 1 to Count and is stored
                ' as each command's scan-time position.
                Dim ilast As Integer = oCMDs.Count
                Dim foundDCC As Boolean = False
                Dim foundAliDcc As Boolean = False
                Dim LastOfDCCBlock As Boolean = False

                For idx As Integer = 1 To ilast
                    Dim cmd As Command = oCMDs.Item(idx)
                    With cmd
                        Select Case .Type
                            Case OBTYPE.EW_GROUP_START
                                ' The group's current SHOW_DETAILS value is stored as State.
                                ' StrukturInsProgrammSchreiben later sets each group back to it. A
                                ' non-numeric value makes CInt throw, which ends the scan with
                                ' False.
                                Dim showDetails As String = CStr(.Item(ENUM_FIELD_TYPES.SHOW_DETAILS, 0))
                                oGroup.Add(New PcDmisCommands.PcdGroup With {.ID = cmd.ID, .State = CInt(showDetails)})
                                ' Groups whose value is 1 get toggle 4 during preparation; the
                                ' stored State is what gets restored afterwards.
                                If CDbl(showDetails) = 1 Then retval = cmd.SetToggleString(4, ENUM_FIELD_TYPES.SHOW_DETAILS, 0)

                            Case OBTYPE.START_ALIGN
                                ' Start holds the scan index of the START_ALIGN. The writer uses
                                ' it to place the label and to find the alignment again after
                                ' insertions.
                                Dim startAlign As New Alignment() With {.ID = cmd.GetText(ENUM_FIELD_TYPES.ID, 0),
                                                                        .MeasureAll = cmd.Item(ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0),
                                                                        .Start = idx}
                                ' DCC comes from the most recent mode switch before this
                                ' alignment; with none seen yet it keeps its default.
                                ' FirstAfterDCC is set only once foundAliDcc is True, which means
                                ' an earlier alignment was already marked as last before DCC.
                                If pcdStruktur.MODE.Count > 0 Then
                                    Dim isDcc As Boolean = oModes.Last.IsDCC
                                    startAlign.DCC = isDcc
                                    If isDcc = True Then
                                        If foundAliDcc = True Then startAlign.FirstAfterDCC = True
                                    End If
                                End If
                                oAligns.Add(startAlign)

                            Case OBTYPE.RECALL_ALIGN
                                ' The INTERNAL_EXTERNAL value is kept as Origin.
                                ' WKSInternMitVariablen uses it to choose between REF_ID and
                                ' FILE_NAME when it recalls this alignment again.
                                Dim in_ex As Integer = cmd.Item(ENUM_FIELD_TYPES.INTERNAL_EXTERNAL, 0)
                                ' A recall is a single command, so Start and End are the same
                                ' index.
                                Dim recallAlign As New Alignment() With {.ID = cmd.GetText(ENUM_FIELD_TYPES.FILE_NAME, 0),
                                                                         .Origin = in_ex,
                                                                         .Start = idx,
                                                                         .End = idx}

                                If pcdStruktur.MODE.Count > 0 Then
                                    Dim isDcc As Boolean = oModes.Last.IsDCC
                                    recallAlign.DCC = isDcc
                                    If isDcc = True Then
                                        If foundAliDcc = True Then recallAlign.FirstAfterDCC = True
                                    End If
                                End If

                                oAligns.Add(recallAlign)
                                ' A recall has no END_ALIGN, so being first after DCC ends the
                                ' wanted range right here. A normal alignment only reaches that
                                ' point at its END_ALIGN.
                                If recallAlign.FirstAfterDCC = True Then LastOfDCCBlock = True

                            Case OBTYPE.ITER_ALIGN
                                ' An ITER_ALIGN belongs to the latest START_ALIGN. Without any
                                ' alignment recorded it is ignored.
                                If pcdStruktur.ALIGNMENT.Count > 0 Then
                                    With oAligns.Last
                                        .IsIterativ = True
                                        If LearnHitsManualyOnFirstPlace = False Then
                                            ' Only manual alignments with MEASURE_ALL_FEATURES 0
                                            ' are changed, and only when hits are not learned
                                            ' manually on the first place.
                                            If .DCC = False AndAlso .MeasureAll = 0 Then
                                                retval = cmd.SetToggleString(1, ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                                            End If
                                        End If
                                    End With
                                End If

                            Case OBTYPE.END_ALIGN
                                If pcdStruktur.ALIGNMENT.Count > 0 Then
                                    With oAligns.Last
                                        ' End closes the range of the latest alignment. Recorded
                                        ' ends are not read again later in this module.
                                        .End = idx
                                        If .FirstAfterDCC = True Then LastOfDCCBlock = True
                                    End With
                                End If

                            Case OBTYPE.MAN_DCC_MODE
                                ' Any non-zero MODE_TYPE is recorded as a DCC mode switch,
                                ' together with its scan index.
                                Dim b As Boolean = Not DirectCast(.Item(ENUM_FIELD_TYPES.MODE_TYPE, 0), Integer) = 0
                                oModes.Add(New Mode() With {.IsDCC = b, .Position = idx})
                                If b = True Then foundDCC = True
                                ' Only the first DCC switch seen while an alignment exists marks
                                ' that latest alignment. After that foundAliDcc blocks any further
                                ' marking.
                                If b = True AndAlso foundAliDcc = False AndAlso pcdStruktur.ALIGNMENT.Count > 0 Then
                                    oAligns.Last.LastBeforeDCC = True
                                    foundAliDcc = True
                                End If

                            Case OBTYPE.SET_ACTIVE_TIP
                                ' Only the first SET_ACTIVE_TIP is kept. Its position is where the
                                ' writer inserts the GOTO back to the label.
                                If String.IsNullOrWhiteSpace(pcdStruktur.FIRSTTIP.ID) = True Then
                                    pcdStruktur.FIRSTTIP = New PcDmisCommands.Tip() With {.ID = cmd.GetText(ENUM_FIELD_TYPES.ID, 0),
                                                                                         .Position = idx}
                                End If

                        End Select

                        ' The scan ends early once the first post-DCC alignment is complete and a
                        ' tip is known. Later commands are then not scanned, so their groups are
                        ' neither collapsed nor restored.
                        If LastOfDCCBlock = True AndAlso Not String.IsNullOrWhiteSpace(pcdStruktur.FIRSTTIP.ID) = True Then Exit For
                    End With
                Next

                If foundAliDcc = False Then
                    ' Fallback: Wenn es einen DCC-Modus gibt, aber keinen ALI-Block davor, nimm als "FirstAlign" den letzten DCC-Modus
                    If foundDCC = True Then
                        ' With foundDCC True, First below always finds a DCC mode, so it cannot
                        ' throw here.
                        Dim oAlign As Alignment = Nothing
                        If oAligns.Count > 0 Then
                            Dim firstDccModus = oModes.First(Function(m) m.IsDCC).Position
                            ' Picks the alignment starting closest before the first DCC switch.
                            ' Example: aligns at 4 and 9, first DCC at 7 → the one at 4.
                            oAlign = oAligns.LastOrDefault(Function(a) a.Start < firstDccModus)
                        End If

                        If oAlign IsNot Nothing Then
                            oAlign.LastBeforeDCC = True
                            foundAliDcc = True
                        End If
                    End If
                End If

                If foundAliDcc = True Then
                    With oAligns
                        ' If no alignment was flagged during the scan, the first DCC alignment
                        ' starting after the first DCC switch is used instead. A DCC mode is
                        ' certain to exist whenever foundAliDcc is True.
                        If .Any(Function(a) a.FirstAfterDCC = True) = False Then
                            Dim firstDccModus = oModes.First(Function(m) m.IsDCC).Position
                            Dim oAlign As Alignment = .FirstOrDefault(Function(a) a.DCC = True AndAlso a.Start > firstDccModus)
                            If oAlign IsNot Nothing Then oAlign.FirstAfterDCC = True
                        End If
                    End With
                End If

                ' A missing DCC mode is reported first. The missing alignment before DCC is only
                ' reported once a DCC mode exists.
                If foundDCC = False Then
                    ModeDccIsMissing()
                    Return False
                ElseIf foundAliDcc = False Then
                    AlnBeforeDccNeeded()
                    Return False
                End If

                Return True
            End With
        Catch ex As ArgumentException
            ' Argumentausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try

        ' Reached only after one of the handlers above has logged an exception.
        Return False
    End Function

    ''' <summary>
    ''' Requires a prior True from AlleParameterGefunden, because Mode must be found in pcdStruktur.
    ''' It inserts the label before the pre-DCC alignment and the GOTO after the first tip. It then
    ''' writes the OI part block after the DCC mode: begin comment, area and run variables, fixed
    ''' assignments, offset point HP, alignment HA and end comment. Finally it re-bases the first
    ''' post-DCC alignment on HA, restores group states and, when configured, appends the external
    ''' alignment section. It returns False on any exception, possibly after a partial insert.
    ''' </summary>
    Public Function StrukturInsProgrammSchreiben() As Boolean
        Try
            Dim ch As Char = ControlChars.Quote
            Dim iPos As Integer
            Dim aln As Alignment = pcdStruktur.ALIGNMENT.FirstOrDefault(Function(x) x.LastBeforeDCC = True)
            Dim First_AfterDCC As Alignment = pcdStruktur.ALIGNMENT.FirstOrDefault(Function(x) x.FirstAfterDCC = True)
            Dim Mode As Mode = pcdStruktur.MODE.FirstOrDefault(Function(x) x.IsDCC = True)
            Startanzahl = 0

            ' The label goes directly before the alignment marked last before DCC. Example: Start
            ' 12 → iPos 11, insert after command 11. Without such an alignment, or when it starts
            ' at 1, the command before the DCC mode is used. An iPos of 0 skips label and GOTO.
            iPos = If(aln Is Nothing OrElse aln.Start <= 1, Mode.Position - 1, aln.Start - 1)

            ' Row and part-in-row counters are reset here. The per-run pass then writes them into
            ' CURROWNUMBER and PARTNUMBERINROW.
            APPSetting.CurRow = 1       ' erste Reihe
            APPSetting.PartNumberInRow = 0     ' erstes Bauteil in der Reihe

            ' Re-reads the active part program and rebinds PCD.Cmds, so all following indices
            ' refer to it.
            PCD.Part = PCD.App.ActivePartProgram
            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = PCD.Cmds.Item(1)

            ' GoTo (neue Zeile im Programm)
            If iPos > 0 Then
                PCD.Cmd = PCD.Cmds.Item(iPos)
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)

                ' LabelCmd
                PCD.Cmd = PCD.Cmds.Add(OBTYPE.LABEL_CMD, True)
                ' Each insertion is counted so that scan-time indices such as Mode.Position still
                ' find their command afterwards.
                Startanzahl += 1
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.PutText(GotoLabelName, ENUM_FIELD_TYPES.ID, 0)
                Dim iGoToPosition As Integer = pcdStruktur.FIRSTTIP.Position
                ' The GOTO is inserted right after the command at this index, so it lands at the
                ' next index, which is stored for the per-run pass. That pass checks type and
                ' label there before touching anything.
                IndexLABELCMDForPalRun = iGoToPosition + 1

                PCD.Cmd = PCD.Cmds.Item(iGoToPosition)
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)

                PCD.Cmd = PCD.Cmds.Add(OBTYPE.GOTO_COMMAND, True)
                Startanzahl += 1
                ' While hits are learned manually the GOTO stays unmarked here.
                ' PalettenVariablenImProgrammErsetzen sets its Marked state again before every
                ' run.
                PCD.Cmd.Marked = Not LearnHitsManualyOnFirstPlace
                retval = PCD.Cmd.PutText("0", ENUM_FIELD_TYPES.MODE_TYPE, 0)
                retval = PCD.Cmd.PutText(GotoLabelName, ENUM_FIELD_TYPES.LABEL_ID, 0)
            End If

            '------------------------------------------------------------------------------------------------------------
            PCD.Cmd = PCD.Cmds.Item(Mode.Position + Startanzahl)
            ' The block's anchor is the DCC mode's scan index shifted by the current Startanzahl.
            ' It must be read before the next increment.
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            ' *************************************************************************
            ' Setzen vom OI_PART_BEGIN COMMENT
            PCD.Cmd = PCD.Cmds.Add(OBTYPE.SET_COMMENT, True)
            Startanzahl += 1

            ' Computed after the increment, this is the index the begin comment is counted at. The
            ' per-run scan starts here.
            pcdStruktur.OIPart.Start = Mode.Position + Startanzahl

            ' The comment gets an empty ID; only the centered text is set below.
            retval = PCD.Cmd.PutText("", ENUM_FIELD_TYPES.ID, 0)
            ' zentriertes Kommentar, Popup angezeigt, Anzeige in Speicherdialog (* - ja)
            retval = PCD.Cmd.SetToggleString(4, ENUM_FIELD_TYPES.COMMENT_TYPE, 0)
            retval = PCD.Cmd.SetToggleString(1, ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
            retval = PCD.Cmd.SetExpression(OiPartBeginComment, ENUM_FIELD_TYPES.COMMENT_FIELD, 1)

            ' *************************************************************************

            ' *************************************************************************
            ' Setzen der Bereichsvariablen
            If PalettenDeklarierteBereiche IsNot Nothing Then
                ' Each declared area variable is initialised to 1. Before every run its value is
                ' replaced by the matching checkbox selection.
                For idx As Integer = 0 To PalettenDeklarierteBereiche.Length - 1
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    Startanzahl += 1
                    PCD.Cmd.Marked = True
                    retval = PCD.Cmd.SetExpression(PalettenDeklarierteBereiche(idx).Name, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    retval = PCD.Cmd.SetExpression("1", ENUM_FIELD_TYPES.SRC_EXPR, 0)
                Next
            End If

            ' *************************************************************************
            ' Initialisieren der Laufvariablen
            If PalettenDeklarierteVariablen IsNot Nothing Then
                ' Each declared run variable starts as an empty string literal, two quote
                ' characters. The per-run pass fills it from the run table.
                For idx As Integer = 0 To PalettenDeklarierteVariablen.Length - 1
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                    PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                    PCD.Cmd.Marked = True
                    retval = PCD.Cmd.SetExpression(PalettenDeklarierteVariablen(idx).Name, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                    retval = PCD.Cmd.SetExpression(String.Format("{0}{1}", ch, ch), ENUM_FIELD_TYPES.SRC_EXPR, 0)
                    Startanzahl += 1
                Next
            End If


            ' *************************************************************************
            ' Assignment-Block loop
            For Each tpl In FixedAssignments
                ' Moving the insertion point to the last added command keeps the assignments in
                ' array order.
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)

                PCD.Cmd = PCD.Cmds.Add(OBTYPE.ASSIGNMENT, True)
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.SetExpression(tpl.Key, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                ' Apostrophes in a template value become quotes. The flag defaults already carry
                ' literal quotes, so they pass through unchanged.
                retval = PCD.Cmd.SetExpression(tpl.Value.Replace("'", ch), ENUM_FIELD_TYPES.SRC_EXPR, 0)
                Startanzahl += 1
            Next

            ' ConstOffsetPoint HP2 anlegen
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            ' Offset point HP. Its offsets are first set to 0 and then bound to VX/VY/VZ, and its
            ' nominals to NX..NK. It therefore follows the assignments inserted just before it,
            ' which the per-run pass rewrites.
            PCD.Cmd = PCD.Cmds.Add(OBTYPE.CONST_OFF_POINT, True)
            Startanzahl += 1
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText("HP", ENUM_FIELD_TYPES.ID, 0)
            retval = PCD.Cmd.PutText("", ENUM_FIELD_TYPES.REF_ID, 0)
            retval = PCD.Cmd.SetToggleString(1, ENUM_FIELD_TYPES.COORD_TYPE, 0)
            retval = PCD.Cmd.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 1)
            retval = PCD.Cmd.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 2)
            retval = PCD.Cmd.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 3)
            ' Extern User Defined THEO's verwenden. Key-Value-Pairs = 1, [-1 zum anwenden ohne aufrundung]
            retval = PCD.Cmd.SetToggleString(1, ENUM_FIELD_TYPES.USER_DEFINED_THEOS, 0)
            retval = PCD.Cmd.SetExpression("VX", ENUM_FIELD_TYPES.F_OFFSET, 1)
            retval = PCD.Cmd.SetExpression("VY", ENUM_FIELD_TYPES.F_OFFSET, 2)
            retval = PCD.Cmd.SetExpression("VZ", ENUM_FIELD_TYPES.F_OFFSET, 3)
            ' Koordinaten und Achsen setzen
            retval = PCD.Cmd.SetExpression("NX", ENUM_FIELD_TYPES.THEO_X, 0)
            retval = PCD.Cmd.SetExpression("NY", ENUM_FIELD_TYPES.THEO_Y, 0)
            retval = PCD.Cmd.SetExpression("NZ", ENUM_FIELD_TYPES.THEO_Z, 0)
            retval = PCD.Cmd.SetExpression("NI", ENUM_FIELD_TYPES.THEO_I, 0)
            retval = PCD.Cmd.SetExpression("NJ", ENUM_FIELD_TYPES.THEO_J, 0)
            retval = PCD.Cmd.SetExpression("NK", ENUM_FIELD_TYPES.THEO_K, 0)

            ' START_ALIGN anlegen
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            ' Alignment schreiben
            PCD.Cmd = PCD.Cmds.Add(OBTYPE.START_ALIGN, True)
            ' Alignment HA. When an alignment was marked last before DCC, its ID becomes HA's
            ' start reference, so HA builds on it.
            Startanzahl += 1
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText("HA", ENUM_FIELD_TYPES.ID, 0)
            If aln?.ID IsNot Nothing Then
                retval = PCD.Cmd.PutText(aln.ID, ENUM_FIELD_TYPES.REF_ID, 1)
            End If

            ' "2" -> Perform Three Level Strategy
            retval = PCD.Cmd.SetToggleString(2, ENUM_FIELD_TYPES.ALIGN_LIST, 0)

            ' Achsen 1 bis 3 alignen
            For Line = 1 To 3
                PCD.Cmd = PCD.Cmds.Add(OBTYPE.TRANS_ALIGN, True)
                Startanzahl += 1
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.SetToggleString(Line, ENUM_FIELD_TYPES.AXIS, 0)
                retval = PCD.Cmd.SetExpression("HP", ENUM_FIELD_TYPES.REF_ID, 0)
            Next

            ' END_ALIGN anlegen
            PCD.Cmd = PCD.Cmds.Add(OBTYPE.END_ALIGN, True)
            Startanzahl += 1
            PCD.Cmd.Marked = True

            ' Moves the insertion point past END_ALIGN so the end comment follows the alignment.
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)


            ' *************************************************************************
            ' Setzen vom OI_PART_END COMMENT
            PCD.Cmd = PCD.Cmds.Add(OBTYPE.SET_COMMENT, True)
            Startanzahl += 1
            retval = PCD.Cmd.PutText("", ENUM_FIELD_TYPES.ID, 0)
            ' zentriertes Kommentar, Popup angezeigt, Anzeige in Speicherdialog (* - ja)
            retval = PCD.Cmd.SetToggleString(4, ENUM_FIELD_TYPES.COMMENT_TYPE, 0)
            retval = PCD.Cmd.SetToggleString(1, ENUM_FIELD_TYPES.OUTPUT_TYPE, 0)
            retval = PCD.Cmd.SetExpression(OiPartEndComment, ENUM_FIELD_TYPES.COMMENT_FIELD, 1)

            ' Index of the end comment under the same offset rule as OIPart.Start. The per-run
            ' scan stops here at the latest.
            pcdStruktur.OIPart.End = Mode.Position + Startanzahl
            ' *************************************************************************


            'Wenn sich die Position des Alignments verschoben hat, wird dieses auf HA überschrieben
            If First_AfterDCC IsNot Nothing Then
                ' The first post-DCC alignment's scan index plus every insertion made before it.
                ' Its reference is switched to HA only if the ID at that index still matches, so a
                ' wrong index changes nothing.
                PCD.Cmd = PCD.Cmds.Item(First_AfterDCC.Start + Startanzahl)
                If PCD.Cmd.GetText(ENUM_FIELD_TYPES.ID, 0) = First_AfterDCC.ID Then
                    PCD.Cmd.PutText("HA", ENUM_FIELD_TYPES.REF_ID, 0)
                End If
            End If

            ' *************************************************************************
            ' Eklappen der Elemente
            ' *************************************************************************
            If pcdStruktur.Group?.Count > 0 Then
                ' Sets each recorded group back to the SHOW_DETAILS value it had before scanning,
                ' and redraws only those that differ.
                For Each Grp As PcdGroup In pcdStruktur.Group
                    PCD.Cmd = PCD.Cmds.Item(Grp.ID)
                    If Not PCD.Cmd.Item(ENUM_FIELD_TYPES.SHOW_DETAILS, 0) = Grp.State Then
                        retval = PCD.Cmd.SetToggleString(CInt(Grp.State.ToString), ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
                        PCD.Cmd.ReDraw()
                    End If
                Next
                ' Clearing the list makes the null-conditional check above false on any later call
                ' until a new scan.
                pcdStruktur.Group = Nothing
            End If
            ' *************************************************************************

            If Not String.IsNullOrEmpty(WKSFileFuerPalettenVersatz) Then
                If First_AfterDCC Is Nothing Then Return False
                ' WKS - Datei extern anwenden
                WKSExtern()

                ' WKS - HP2 Punkt als Grundlage für die WKS
                PunktSchreiben()

                ' WKS - Transformierung
                WKSInternMitVariablen(First_AfterDCC)
            End If

            ' WKSExtern, PunktSchreiben and WKSInternMitVariablen run in this order because each
            ' positions its insertions from the commands the previous one appended.
            Return True
        Catch ex As ArgumentException
            ' Argumentausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs before each pallet run. It sets the GOTO's Marked state and walks only the inserted OI
    ''' part block. There it replaces the right side of matching assignments: areas from the
    ''' checkbox selection and run variables from the current run's row. The offsets VX/VY/VZ come
    ''' from the axis mapping, followed by run, part, row and first-place values. It ends at
    ''' LASTFIXTUREPLACE.
    ''' </summary>
    Public Sub PalettenVariablenImProgrammErsetzen()
        Try
            Dim teststring As String = ""
            Dim strNew As String = "0"

            ' Zähler
            Dim iStep As Integer = -1
            Dim ch As Char = ControlChars.Quote

            Dim bMesswerteUebernehmen As Boolean = False
            Dim Cmd As FlowControlCmd
            ' A missing place list counts as zero places, which later makes LASTFIXTUREPLACE
            ' False.
            Dim placeCount As Integer = If(PalletPlaces?.Count, 0)
            ' Zero-based row of the run table. Example: run 3 → row 2.
            Dim current As Integer = APPSetting.AktuellerLaufPalette - 1
            ' Area replacement needs both declared areas and a non-empty checkbox selection; run
            ' variables need both declarations and a non-empty run table.
            Dim hasCheckboxen As Boolean = If(PalettenDeklarierteBereiche Is Nothing, False, AuflistungDerAuswahlDerChckBoxen?.Length > 0)
            Dim hasVariables As Boolean = If(PalettenDeklarierteVariablen Is Nothing, False, LaufvariablenPalettenlauf?.Length > 0)

            Dim Bereiche As Dictionary(Of String, Integer) = Nothing
            Dim Variablen As Dictionary(Of String, Integer) = Nothing

            If PalettenDeklarierteBereiche IsNot Nothing Then
                ' ReDim gives a new all-False flag array sized to the declared areas, so flags
                ' from an earlier pass are dropped.
                ReDim BereichGefunden(PalettenDeklarierteBereiche.Length - 1)
                Bereiche = CreateVariableIndexMap(PalettenDeklarierteBereiche)
            End If
            If PalettenDeklarierteVariablen IsNot Nothing Then
                ReDim VariableGefunden(PalettenDeklarierteVariablen.Length - 1)
                Variablen = CreateVariableIndexMap(PalettenDeklarierteVariablen)
            End If

            Dim oCMDs As Commands = PCD.Part.Commands
            PCD.Cmds = oCMDs
            ' ******************************************************
            ' Variablen in der GoTo Zeile auf TRUE setzen
            With oCMDs.Item(IndexLABELCMDForPalRun)
                ' The index comes from StrukturInsProgrammSchreiben. The command is touched only
                ' if it is a GOTO to the prepared label.
                If .Type = OBTYPE.GOTO_COMMAND Then
                    If .GetText(ENUM_FIELD_TYPES.LABEL_ID, 0) = GotoLabelName Then
                        ' With manual learning the jump is inactive on the first fixture place and
                        ' active on every later one. Otherwise it is always active.
                        If LearnHitsManualyOnFirstPlace = True Then
                            .Marked = Not APPSetting.FirstFicturePlace
                        Else
                            .Marked = True
                        End If
                    End If
                End If
            End With
            ' *****************************************************

            For idx As Integer = pcdStruktur.OIPart.Start To pcdStruktur.OIPart.End
                ' OIPart.Start and End are inclusive scan limits set when the block was written.
                Dim Cmd2 As Command = oCMDs.Item(idx)
                If Cmd2.IsFlowControl Then
                    ' If this is a FlowControl line, test it for the special value
                    Cmd = Cmd2.FlowControlCommand
                    ' The left side of an assignment is the variable name, which selects the
                    ' replacement below.
                    teststring = Cmd.GetLeftSideOfExpression()

                    ' Bereichswerte
                    If hasCheckboxen Then
                        iStep = Variablennummer(Bereiche, teststring, "Bereich")
                        If iStep <> -1 Then
                            ' A selection shorter than the declared areas gives "0" for the
                            ' missing ones. Example: 3 areas, 2 checkboxes → area index 2 exceeds
                            ' upper bound 1 → "0".
                            If iStep <= AuflistungDerAuswahlDerChckBoxen.GetUpperBound(0) Then
                                strNew = CStr(AuflistungDerAuswahlDerChckBoxen(iStep))
                            Else
                                strNew = "0"
                            End If
                            DoIt(Cmd, teststring, strNew)
                        End If
                    End If

                    ' Variablen
                    If hasVariables Then
                        iStep = Variablennummer(Variablen, teststring, "Variable")
                        If iStep <> -1 Then
                            ' Both the run row and the variable column are checked against the
                            ' table bounds. Outside them the variable gets an empty string
                            ' literal.
                            If current >= LaufvariablenPalettenlauf.GetLowerBound(0) AndAlso
                                current <= LaufvariablenPalettenlauf.GetUpperBound(0) AndAlso
                                iStep >= LaufvariablenPalettenlauf.GetLowerBound(1) AndAlso
                                iStep <= LaufvariablenPalettenlauf.GetUpperBound(1) Then

                                strNew = LaufvariablenPalettenlauf(current, iStep)
                            Else
                                strNew = String.Format("{0}{1}", ch, ch)
                            End If
                            DoIt(Cmd, teststring, strNew)
                        End If
                    End If

                    Select Case teststring
                        Case "VX"
                            ' The axis mapping is computed once per pass, by whichever of VX, VY
                            ' or VZ comes first.
                            If Not bMesswerteUebernehmen Then
                                AchsenErmitteln()
                                bMesswerteUebernehmen = True
                            End If
                            ' Math.Round uses banker's rounding by default, so 1.005 can give 1.
                            ' The value is formatted with the invariant culture, so the decimal
                            ' separator is always a point.
                            strNew = Math.Round(ImPP_dX, 2).ToString(InvariantCulture)
                            DoIt(Cmd, teststring, strNew)
                        Case "VY"
                            If Not bMesswerteUebernehmen Then
                                AchsenErmitteln()
                                bMesswerteUebernehmen = True
                            End If
                            strNew = Math.Round(ImPP_dY, 2).ToString(InvariantCulture)
                            DoIt(Cmd, teststring, strNew)
                        Case "VZ"
                            If Not bMesswerteUebernehmen Then
                                AchsenErmitteln()
                                bMesswerteUebernehmen = True
                            End If
                            strNew = Math.Round(ImPP_dZ, 2).ToString(InvariantCulture)
                            DoIt(Cmd, teststring, strNew)
                        Case "CURRUN"
                            ' The 1-based run number, the same value that gave row current.
                            strNew = CStr(APPSetting.AktuellerLaufPalette)
                            DoIt(Cmd, teststring, strNew)
                            If DebugMode Then WriteLogFile($"PRC: {NameOf(PalettenVariablenImProgrammErsetzen)}; CURRUN = {strNew}", NameOf(PalettenVariablenImProgrammErsetzen))
                        Case "PARTNUMBERINROW"
                            strNew = CStr(APPSetting.PartNumberInRow)
                            DoIt(Cmd, teststring, strNew)
                            If DebugMode Then WriteLogFile($"PRC: {NameOf(PalettenVariablenImProgrammErsetzen)}; PARTNUMBERINROW = {strNew}", NameOf(PalettenVariablenImProgrammErsetzen))

                            ' wenn die Anzahl der Spannplätze Differiert werden immer die Koordinatem
                            ' der bottomleft ermittelt, was dort gespannt wird spielt keine Rolle
                            ' somit ist bottomleft immer nummer no. 0

                        Case "CURROWNUMBER"
                            strNew = CStr(APPSetting.CurRow)
                            DoIt(Cmd, teststring, strNew)
                            If DebugMode Then WriteLogFile($"PRC: {NameOf(PalettenVariablenImProgrammErsetzen)}; CURROWNUMBER = {strNew}", NameOf(PalettenVariablenImProgrammErsetzen))

                            ' wenn die Anzahl der Spannplätze Differiert werden immer die Koordinatem
                            ' der bottomleft ermittelt, was dort gespannt wird spielt keine Rolle
                            ' somit ist bottomleft immer nummer no. 0

                        Case "FIRSTFIXTUREPLACE"
                            ' CStr of a Boolean gives "True" or "False". DoIt wraps it in quotes,
                            ' matching the quoted default from FixedAssignments.
                            strNew = CStr(APPSetting.FirstFicturePlace)
                            DoIt(Cmd, teststring, strNew)
                            If DebugMode Then WriteLogFile($"PRC: {NameOf(PalettenVariablenImProgrammErsetzen)}; FIRSTFIXTUREPLACE = {strNew}", NameOf(PalettenVariablenImProgrammErsetzen))
                        Case "LASTFIXTUREPLACE"
                            ' Bearbeiter darf in der PCL keine GoTo-Zeile einfügen, die Variable
                            '  LastFixturePlace für Branching nutzen oder seinen Aufruf der Routine ändern, wenn er die Parameter genau wie gelernt eingehalten hat
                            Dim isLastFixturePlace As Boolean = False
                            ' One place is always the last. With more places, the run is last when
                            ' PalletPlaces(1) is -1. Example: {5, -1} → True. With zero places it
                            ' stays False.
                            Select Case placeCount
                                Case 1
                                    isLastFixturePlace = True
                                Case Is > 1
                                    If PalletPlaces(1) = -1 Then isLastFixturePlace = True
                            End Select

                            strNew = CStr(isLastFixturePlace)
                            DoIt(Cmd, teststring, strNew)
                            ' LASTFIXTUREPLACE is the final entry of FixedAssignments, so nothing
                            ' after it in the block needs replacing.
                            Exit For
                    End Select    ' Case Switch
                End If
            Next
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the pallet pass, this walks the whole program from its first command. It replaces
    ''' only areas and run variables, taking row 0 of the run table. It stops once every declared
    ''' name has been found.
    ''' </summary>
    Public Sub VariablenImProgrammErsetzen()
        Try
            Dim teststring As String = ""
            Dim strNew As String = ""

            ' Zähler
            Dim iStep As Integer = -1

            Dim hasCheckboxen As Boolean = If(PalettenDeklarierteBereiche Is Nothing, False, AuflistungDerAuswahlDerChckBoxen?.Length > 0)
            Dim hasVariables As Boolean = If(PalettenDeklarierteVariablen Is Nothing, False, LaufvariablenPalettenlauf?.Length > 0)

            Dim Bereiche As Dictionary(Of String, Integer) = Nothing
            Dim Variablen As Dictionary(Of String, Integer) = Nothing

            If PalettenDeklarierteBereiche IsNot Nothing Then
                ReDim BereichGefunden(PalettenDeklarierteBereiche.Length - 1)
                Bereiche = CreateVariableIndexMap(PalettenDeklarierteBereiche)
            End If
            If PalettenDeklarierteVariablen IsNot Nothing Then
                ReDim VariableGefunden(PalettenDeklarierteVariablen.Length - 1)
                Variablen = CreateVariableIndexMap(PalettenDeklarierteVariablen)
            End If

            Dim oCMDs As Commands = PCD.Part.Commands
            PCD.Cmds = oCMDs
            For idx As Integer = 1 To oCMDs.Count
                ' get the current step
                Dim Cmd2 As Command = oCMDs.Item(idx)
                If Cmd2.IsFlowControl Then
                    ' If this is a FlowControl line, test it for the special value
                    Dim Cmd As FlowControlCmd = Cmd2.FlowControlCommand
                    teststring = Cmd.GetLeftSideOfExpression()

                    ' Bereichswerte
                    If hasCheckboxen Then
                        iStep = Variablennummer(Bereiche, teststring, "Bereich")
                        If iStep <> -1 Then
                            ' A selection shorter than the declared areas gives "0" for the
                            ' missing ones, as in the pallet pass.
                            If iStep <= AuflistungDerAuswahlDerChckBoxen.GetUpperBound(0) Then
                                strNew = CStr(AuflistungDerAuswahlDerChckBoxen(iStep))
                            Else
                                strNew = "0"
                            End If
                            DoIt(Cmd, teststring, strNew)
                        End If
                    End If

                    ' Variablen
                    If hasVariables Then
                        iStep = Variablennummer(Variablen, teststring, "Variable")
                        If iStep <> -1 Then
                            ' Row 0 is always used here, regardless of the current pallet run.
                            strNew = LaufvariablenPalettenlauf(0, iStep)
                            DoIt(Cmd, teststring, strNew)
                        End If
                    End If
                End If

                ' Stops after the command that supplied the last missing name. A Nothing flag
                ' array counts as complete.
                If AlleVariablenGefunden(BereichGefunden, VariableGefunden) Then Exit For
            Next
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False at the first unset flag. Nothing or empty arrays count as fully found, and so
    ''' does any exception.
    ''' </summary>
    Private Function AlleVariablenGefunden(BereichGefunden As Boolean(), VariableGefunden As Boolean()) As Boolean
        Try
            If BereichGefunden IsNot Nothing Then
                For idx As Integer = 0 To BereichGefunden.Length - 1
                    If Not BereichGefunden(idx) Then Return False
                Next
            End If

            If VariableGefunden IsNot Nothing Then
                For idx As Integer = 0 To VariableGefunden.Length - 1
                    If Not VariableGefunden(idx) Then Return False
                Next
            End If
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Case-insensitive lookup through the index map. On a hit it sets the flag in BereichGefunden
    ''' or VariableGefunden according to Typ and returns the index. A miss or a Nothing map gives
    ''' -1.
    ''' </summary>
    Private Function Variablennummer(IndexMap As Dictionary(Of String, Integer), Variable As String, Typ As String) As Integer
        Try
            If IndexMap Is Nothing Then Return -1

            Dim variableIdx As Integer
            If IndexMap.TryGetValue(Variable, variableIdx) Then
                Select Case Typ
                    Case "Bereich"
                        ' For "Bereich" type search
                        BereichGefunden(variableIdx) = True
                    Case "Variable"
                        ' For "Variable" type search
                        VariableGefunden(variableIdx) = True
                End Select
                Return variableIdx
            End If
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Maps the measured offsets dX/dY/dZ onto the program axes. The key is formed from the two
    ''' direction label texts. Example "XZ": dX→X, dY→Z, dZ→Y. Any other combination leaves the ImPP
    ''' values from before.
    ''' </summary>
    Private Sub AchsenErmitteln()
        Try
            Select Case My.Forms.FrmHaupt.Lbl_SpannplatzRichtung.Text & My.Forms.FrmHaupt.Lbl_ReihenRichtung.Text
                Case "XY" ' Achsen musss gedreht werden wenn bottomToTop (Reihe geht nach oben) >> Aufbau der Transfomation ist PC und nicht Software abhängig
                    ImPP_dX = dX
                    ImPP_dY = dY
                    ImPP_dZ = dZ
                Case "XZ"
                    ImPP_dX = dX
                    ImPP_dZ = dY
                    ImPP_dY = dZ
                Case "YZ"
                    ImPP_dY = dX
                    ImPP_dZ = dY
                    ImPP_dX = dZ
                Case "YX"
                    ImPP_dY = dX
                    ImPP_dX = dY
                    ImPP_dZ = dZ
                Case "ZX"
                    ImPP_dZ = dX
                    ImPP_dX = dY
                    ImPP_dY = dZ
                Case "ZY"
                    ImPP_dZ = dX
                    ImPP_dY = dY
                    ImPP_dX = dZ
            End Select
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the value as a quoted string. A value already enclosed in quotes goes in as is, for
    ''' example an empty literal. Otherwise it is wrapped, so 12.5 becomes "12.5".
    ''' </summary>
    Public Sub DoIt(flowCmd As FlowControlCmd, assignmentName As String, assignmentValue As String)
        Try
            If flowCmd Is Nothing Then Return

            ' Lade alle Assignment-Werte
            If assignmentValue.StartsWith(ControlChars.Quote) AndAlso
                assignmentValue.EndsWith(ControlChars.Quote) Then
                flowCmd.SetRightSideOfAssignment(assignmentValue)
            Else
                flowCmd.SetRightSideOfAssignment(String.Format("{0}{1}{2}", ControlChars.Quote, assignmentValue, ControlChars.Quote))
            End If
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            Debugger.Break()
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the right side of the assignment in PCD.Cmd, which the caller must have set. A value
    ''' already enclosed in double quotes is kept as is; anything else is wrapped, so 1.24 is
    ''' written as "1.24".
    ''' </summary>
    Public Sub DoIt(ByVal GesuchteVariable As String, ByVal ErsetzeDurch As String)
        Try
            Dim ci As Char
            ci = Chr(34)
            If ErsetzeDurch.StartsWith(ci) AndAlso ErsetzeDurch.EndsWith(ci) Then
                PCD.Cmd.FlowControlCommand.SetRightSideOfAssignment(ErsetzeDurch)
            Else
                PCD.Cmd.FlowControlCommand.SetRightSideOfAssignment(String.Format("{0}{1}{2}", ci, ErsetzeDurch, ci))
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the stored dX/dY/dZ into both the offsets and the measured values of the HP2 point.
    ''' This is the reverse of ElementKoordinatenUmrechnen.
    ''' </summary>
    Public Sub VariablenInHP2Schreiben()
        Try
            Dim oCMDs As Commands = PCD.Part.Commands
            PCD.Cmds = oCMDs
            ' HP2 is found by its ID. The type and a case-insensitive ID check guard against a
            ' different command with that name.
            Dim pt = oCMDs.Item("HP2")
            If pt IsNot Nothing AndAlso pt.Type = OBTYPE.CONST_OFF_POINT Then
                If String.Equals(pt.ID, "HP2", StringComparison.OrdinalIgnoreCase) Then
                    ' Offset "effektiv" setzen (Formelgrundlage bleibt key=value + V/N)
                    pt.PutText(CStr(dX), ENUM_FIELD_TYPES.F_OFFSET, 1)
                    pt.PutText(CStr(dY), ENUM_FIELD_TYPES.F_OFFSET, 2)
                    pt.PutText(CStr(dZ), ENUM_FIELD_TYPES.F_OFFSET, 3)
                    pt.PutText(CStr(dX), ENUM_FIELD_TYPES.MEAS_X, 0)
                    pt.PutText(CStr(dY), ENUM_FIELD_TYPES.MEAS_Y, 0)
                    pt.PutText(CStr(dZ), ENUM_FIELD_TYPES.MEAS_Z, 0)
                    pt.ReDraw()
                End If
            End If
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the insertion point to the program end, then reads HP2's measured X/Y/Z into dX/dY/dZ.
    ''' CDbl parses with the current culture, and a failed parse leaves the values read before it
    ''' already assigned.
    ''' </summary>
    Public Sub ElementKoordinatenUmrechnen()
        Try
            Dim oCMDs As Commands = PCD.Cmds
            Dim lastCmd As Command = oCMDs.LastCommand
            oCMDs.InsertionPointAfter(lastCmd)
            Dim pt = oCMDs.Item("HP2")
            If pt IsNot Nothing AndAlso pt.Type = OBTYPE.CONST_OFF_POINT Then
                If String.Equals(pt.ID, "HP2", StringComparison.OrdinalIgnoreCase) Then
                    ' Gelernte Punktkoordinaten zwischenspeichern
                    dX = CDbl(pt.GetText(ENUM_FIELD_TYPES.MEAS_X, 0))
                    dY = CDbl(pt.GetText(ENUM_FIELD_TYPES.MEAS_Y, 0))
                    dZ = CDbl(pt.GetText(ENUM_FIELD_TYPES.MEAS_Z, 0))
                End If
            End If
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Appends at the program end the label OIOFFSETWERTE, a GOTO to it and an external alignment
    ''' recall. Its reference is the lower-case table name and its file field is "WKS:table" with
    ''' the file in upper case. Example: file Pal, table Tab1 → PAL:tab1.
    ''' </summary>
    Private Sub WKSExtern()
        Try
            Dim oCMDs As Commands = PCD.Cmds
            ' The command count before these insertions is kept, so WKSInternMitVariablen can move
            ' its insertion point back relative to it.
            Startanzahl = oCMDs.Count

            ' Pfad zur Tabelle aus INI-File
            Dim tbl As String = WKSFuerPalettenVersatz.ToLowerInvariant()
            Dim wks As String = WKSFileFuerPalettenVersatz.ToUpperInvariant()
            Dim Cmd As Command

            Cmd = oCMDs.LastCommand
            oCMDs.InsertionPointAfter(Cmd)

            Cmd = oCMDs.Add(OBTYPE.LABEL_CMD, True)
            Cmd.Marked = True
            retval = Cmd.PutText("OIOFFSETWERTE", ENUM_FIELD_TYPES.ID, 0)

            ' The GOTO is anchored on the command before the last one rather than on the new
            ' label.
            Cmd = oCMDs.Item(oCMDs.Count - 1)
            oCMDs.InsertionPointAfter(Cmd)
            Cmd = oCMDs.Add(OBTYPE.GOTO_COMMAND, True)
            Cmd.Marked = True
            retval = Cmd.PutText("0", ENUM_FIELD_TYPES.MODE_TYPE, 0)
            retval = Cmd.PutText("OIOFFSETWERTE", ENUM_FIELD_TYPES.LABEL_ID, 0)

            Cmd = oCMDs.Item(oCMDs.Count - 1)
            oCMDs.InsertionPointAfter(Cmd)
            Cmd = oCMDs.Add(OBTYPE.RECALL_ALIGN, True)
            ' Name in Tab Internal/External + *(Stern) in der Variable öffnen 
            retval = Cmd.SetToggleString(2, ENUM_FIELD_TYPES.INTERNAL_EXTERNAL, 0)
            retval = Cmd.PutText(tbl, ENUM_FIELD_TYPES.REF_ID, 0)
            retval = Cmd.PutText(wks & ":" & tbl, ENUM_FIELD_TYPES.FILE_NAME, 0)
            Cmd.ReDraw()

            ' The insertion point moves back two commands, and the pause gives the program view
            ' time to refresh before the point goes to the end.
            oCMDs.InsertionPointAfter(oCMDs.Item(oCMDs.Count - 2))

            PauseForCommandRefresh(500)

            oCMDs.InsertionPointAfter(oCMDs.LastCommand)
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the HP2 offset point with zero offsets and zero nominals next to the end of the
    ''' program. VariablenInHP2Schreiben and ElementKoordinatenUmrechnen find it by this ID, and
    ''' OffsetAssignments read its X/Y/Z.
    ''' </summary>
    Private Sub PunktSchreiben()
        Try
            Dim oCMDs As Commands = PCD.Cmds
            Dim oCMD As Command = oCMDs.Item(oCMDs.Count - 1)
            oCMDs.InsertionPointAfter(oCMD)

            oCMD = oCMDs.Add(OBTYPE.CONST_OFF_POINT, True)
            oCMD.PutText("HP2", ENUM_FIELD_TYPES.ID, 0)
            oCMD.PutText("", ENUM_FIELD_TYPES.REF_ID, 0)
            oCMD.SetToggleString(1, ENUM_FIELD_TYPES.COORD_TYPE, 0)
            oCMD.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 1)
            oCMD.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 2)
            oCMD.PutText("0", ENUM_FIELD_TYPES.F_OFFSET, 3)
            ' Extern User Defined THEO's verwenden. Key-Value-Pairs = 1, [-1 zum anwenden ohne aufrundung]
            oCMD.PutText(CStr(1), ENUM_FIELD_TYPES.USER_DEFINED_THEOS, 0)
            ' Koordinaten und Achsen setzen
            oCMD.PutText("0", ENUM_FIELD_TYPES.THEO_X, 0)
            oCMD.PutText("0", ENUM_FIELD_TYPES.THEO_Y, 0)
            oCMD.PutText("0", ENUM_FIELD_TYPES.THEO_Z, 0)
            oCMD.ReDraw()
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Recalls the given alignment by its recorded origin, then adds the CUROFFSET assignments from
    ''' HP2. The passed alignment must not be Nothing, or the handler below ends the call.
    ''' </summary>
    Private Sub WKSInternMitVariablen(aln As Alignment)
        Try
            Dim oCMDs As Commands = PCD.Cmds
            Dim oCMD As Command = oCMDs.Item(oCMDs.Count - 1)
            oCMDs.InsertionPointAfter(oCMD)

            oCMD = oCMDs.Add(OBTYPE.RECALL_ALIGN, True)
            ' Name in Tab Internal/External + *(Stern) in der Variable öffnen 
            retval = oCMD.SetToggleString(CInt(aln.Origin), ENUM_FIELD_TYPES.INTERNAL_EXTERNAL, 0)
            ' Internal alignments are recalled by REF_ID, any other origin by FILE_NAME.
            If aln.Origin = Alignment.AlignmentOrigin.INTERNAL Then
                retval = oCMD.PutText(aln.ID, ENUM_FIELD_TYPES.REF_ID, 0)
            Else
                retval = oCMD.PutText(aln.ID, ENUM_FIELD_TYPES.FILE_NAME, 0)
            End If

            For Each tpl In OffsetAssignments
                oCMD = oCMDs.Add(OBTYPE.ASSIGNMENT, True)
                oCMD.Marked = True
                retval = oCMD.SetExpression(tpl.Key, ENUM_FIELD_TYPES.DEST_EXPR, 0)
                retval = oCMD.SetExpression(tpl.Value, ENUM_FIELD_TYPES.SRC_EXPR, 0)
            Next
            oCMD.ReDraw()

            ' Uses the count saved by WKSExtern. Example: 100 commands before WKSExtern → the
            ' insertion point goes after command 98.
            oCMDs.InsertionPointAfter(oCMDs.Item(Startanzahl - 2))

            PauseForCommandRefresh(200)

            oCMDs.InsertionPointAfter(oCMDs.LastCommand)
        Catch ex As Exception
            ' Ansonsten allgemeine Ausnahme dokumentieren, Dialog anzeigen
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

End Module
