''' <summary>
''' Scans the active part program, then rewrites it so it can run once per pallet place.
''' AlleParameterGefunden must run first and succeed: it fills the module-level pcdCommand with
''' alignments, manual/DCC mode switches, the first active tip and the saved group states.
''' StrukturInsProgrammSchreiben reads pcdCommand to insert a label and a goto, a marked block of
''' assignments, an offset point and an alignment between two marker comments, and it stores the
''' block bounds in pcdCommand.OIPart. PalettenVariablenImProgrammErsetzen then walks only that
''' block for each run and hands new values to DoIt, while VariablenImProgrammErsetzen does a
''' similar pass over the whole program. The shared arrays BereichGefunden and VariableGefunden are
''' set by Variablennummer and read by AlleVariablenGefunden, and the HP2 helpers move dX, dY and dZ
''' in and out of the program.
''' </summary>
Module MdlPreparePallet
    ''' <summary>
    ''' StrukturInsProgrammSchreiben writes this label ID. PalettenVariablenImProgrammErsetzen
    ''' compares against the same text to recognise the inserted goto, so both places must keep
    ''' using this one constant.
    ''' </summary>
    Private Const GotoLabelName = "VORRICHTUNG"
    ''' <summary>
    ''' WKSExtern sets this to the command count before it appends anything. WKSInternMitVariablen
    ''' later uses Startanzahl - 2 to move the insertion point back. Until WKSExtern has run, it
    ''' holds its initial value of 1.
    ''' </summary>
    Private Startanzahl As Integer = 1
    ''' <summary>
    ''' Receives the return value of each PutText, SetToggleString and SetExpression call in this
    ''' module; nothing here reads it afterwards.
    ''' </summary>
    Private retval As String
    ''' <summary>
    ''' Holds one flag per declared range and is resized at the start of each replacement pass.
    ''' Variablennummer sets a flag when a name matches, and AlleVariablenGefunden reads the array
    ''' to end the whole-program pass early.
    ''' </summary>
    Private BereichGefunden() As Boolean
    Private VariableGefunden() As Boolean
    ''' <summary>
    ''' AlleParameterGefunden rebuilds this and StrukturInsProgrammSchreiben and
    ''' PalettenVariablenImProgrammErsetzen consume it. It stays Nothing until AlleParameterGefunden
    ''' has run.
    ''' </summary>
    Private pcdCommand As PcDmisCommands.PcdCommand

    ''' <summary>
    ''' Walks the commands once in program order and records positions as 1-based command indexes.
    ''' It returns True only if the program has a manual mode, a DCC mode and an alignment flagged
    ''' LastBeforeDCC; otherwise it shows the matching notice and returns False. Any exception is
    ''' logged and also gives False.
    ''' </summary>
    Public Function AlleParameterGefunden() As Boolean
        Dim strFuncName As String = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name
        Try
            ' Starts from empty lists on every call, so a repeated scan does not add its records
            ' to those of an earlier one.
            pcdCommand = New PcDmisCommands.PcdCommand With {
                .ALIGNMENT = New List(Of PcDmisCommands.Alignment),
                .MODE = New List(Of PcDmisCommands.Mode),
                .FIRSTTIP = New PcDmisCommands.Tip,
                .OIPart = New PcDmisCommands.OiPart,
                .Group = New List(Of PcDmisCommands.PcdGroup)
            }

            ' The null-conditional yields Nothing when no part program is loaded, and the scan
            ' then ends with False before anything is recorded.
            PCD.Cmds = PCD.Part?.Commands
            If PCD.Cmds Is Nothing Then Return False

            For i As Integer = 1 To PCD.Cmds.Count
                PCD.Cmd = PCD.Cmds.Item(i)

                Select Case PCD.Cmd.Type
                    Case PCDLRN.OBTYPE.EW_GROUP_START
                        ' The group's current SHOW_DETAILS value is saved before it may be toggled
                        ' to "2". StrukturInsProgrammSchreiben restores this saved state after it
                        ' has inserted its commands.
                        Dim val As String = PCD.Cmd(PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
                        pcdCommand.Group.Add(New PcDmisCommands.PcdGroup With {.ID = PCD.Cmd.ID, .State = val})
                        If (val = 1) Then
                            retval = PCD.Cmd.SetToggleString("2", PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
                        End If
                    Case PCDLRN.OBTYPE.START_ALIGN
                        ' Each START_ALIGN opens a new record whose Start is its command index;
                        ' the matching END_ALIGN later fills End. The DCC flag is copied from the
                        ' most recent mode command seen so far, so an alignment that comes before
                        ' any mode command keeps the default.
                        pcdCommand.ALIGNMENT.Add(New PcDmisCommands.Alignment With {
                                   .ID = PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0),
                                   .MeasureAll = PCD.Cmd(PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0),
                                   .Start = i
                               })
                        If pcdCommand.MODE.Count > 0 Then
                            pcdCommand.ALIGNMENT.ToList.Last().DCC = pcdCommand.MODE.ToList.Last().IsDCC
                            If pcdCommand.MODE.ToList.Last().IsDCC Then
                                ' The first DCC alignment that follows an alignment already
                                ' flagged LastBeforeDCC becomes FirstAfterDCC.
                                ' StrukturInsProgrammSchreiben later re-references this alignment
                                ' to HA.
                                Dim exist = pcdCommand.ALIGNMENT.ToList.Any(Function(x) x.LastBeforeDCC)
                                If (exist) Then pcdCommand.ALIGNMENT.ToList.Last().FirstAfterDCC = True
                            End If
                        End If

                    Case PCDLRN.OBTYPE.ITER_ALIGN
                        ' Relies on a preceding START_ALIGN. With an empty ALIGNMENT list, Last()
                        ' throws, the outer Catch logs the exception, and the function returns
                        ' False.
                        pcdCommand.ALIGNMENT.ToList.Last().IsIterativ = True
                        If LearnHitsManualyOnFirstPlace = False Then
                            ' When hits are not learned manually on the first place, a manual-mode
                            ' iterative alignment whose MEASURE_ALL_FEATURES value is non-zero has
                            ' that field toggled to "1".
                            If pcdCommand.ALIGNMENT.ToList.Last().DCC = False AndAlso pcdCommand.ALIGNMENT.ToList.Last().MeasureAll <> 0 Then
                                retval = PCD.Cmd.SetToggleString("1", PCDLRN.ENUM_FIELD_TYPES.MEASURE_ALL_FEATURES, 0)
                            End If
                        End If
                    Case PCDLRN.OBTYPE.END_ALIGN
                        ' The scan stops at the END_ALIGN of the FirstAfterDCC alignment. Tips,
                        ' groups and modes after it are not recorded, so later steps only restore
                        ' or use what came before this point.
                        pcdCommand.ALIGNMENT.ToList.Last().End = i
                        If pcdCommand.ALIGNMENT.ToList.Last().FirstAfterDCC Then

                            Exit For
                        End If
                    Case PCDLRN.OBTYPE.MAN_DCC_MODE
                        ' IsDCC is True when MODE_TYPE equals 1. The next check needs at least two
                        ' mode commands, so a DCC mode as the very first mode command never flags
                        ' an alignment.
                        pcdCommand.MODE.Add(New PcDmisCommands.Mode With {.IsDCC = PCD.Cmd(PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE, 0) = 1, .Position = i})
                        If pcdCommand.MODE.Count > 1 AndAlso pcdCommand.MODE.ToList.Last().IsDCC Then
                            Dim exist = pcdCommand.ALIGNMENT.ToList.Any(Function(x) x.LastBeforeDCC)
                            ' Only the first manual-to-DCC switch that passes this check marks the
                            ' newest alignment as LastBeforeDCC. If no alignment has been seen
                            ' yet, Last() throws and the scan returns False.
                            If Not exist Then pcdCommand.ALIGNMENT.ToList.Last().LastBeforeDCC = True
                        End If
                    Case PCDLRN.OBTYPE.SET_ACTIVE_TIP
                        ' Only the first SET_ACTIVE_TIP is kept, because FIRSTTIP starts out with
                        ' an ID of Nothing and is replaced only once.
                        If pcdCommand.FIRSTTIP.ID Is Nothing Then
                            pcdCommand.FIRSTTIP = New PcDmisCommands.Tip With {
                                  .ID = PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.ID, 0),
                                  .Position = i
                            }

                        End If
                End Select
            Next

                ' The checks run in a fixed order: manual mode, then DCC mode, then the alignment.
                ' For example, a program with only DCC mode commands stops at ModeManIsMissing,
                ' and the later checks never run.
                Dim existMan = pcdCommand.MODE.ToList.Any(Function(x) Not x.IsDCC)
                If Not existMan Then
                    ModeManIsMissing()
                    Return False
                End If

                Dim exist2 = pcdCommand.MODE.ToList.Any(Function(x) x.IsDCC)
                If Not exist2 Then
                    ModeDccIsMissing()
                    Return False
                End If

                Dim existAln = pcdCommand.ALIGNMENT.ToList.Any(Function(x) x.LastBeforeDCC)
                If Not existAln Then
                    AlnBeforeDccNeeded()
                    Return False
                End If

                Return True
            Catch ex As Exception
                WriteError(ex.StackTrace, True, False)
            End Try
            Return False
    End Function

    ''' <summary>
    ''' Expects a successful AlleParameterGefunden call in the same session; otherwise lastAlign or
    ''' mode can be Nothing, the exception is logged and the function returns False. Cnt counts
    ''' every command inserted so far. A command recorded at index p is found at p + Cnt once Cnt
    ''' commands have been inserted before it.
    ''' </summary>
    Public Function StrukturInsProgrammSchreiben() As Boolean
        Dim strFuncName As String = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim ci As Char = Chr(34)
            Dim Cnt As Integer
            Dim lastAlign = (pcdCommand.ALIGNMENT.FirstOrDefault(Function(x) x.LastBeforeDCC))
            Dim firstAlign = (pcdCommand.ALIGNMENT.FirstOrDefault(Function(x) x.FirstAfterDCC))
            Dim mode = (pcdCommand.MODE.FirstOrDefault(Function(x) x.IsDCC))

            ' Picks the command just before the LastBeforeDCC alignment, or the one before the DCC
            ' mode if that alignment is command 1. Example: lastAlign.Start = 12 gives anchor 11,
            ' so the label lands directly in front of the alignment. If the result is 0, neither
            ' the label nor the goto is inserted.
            Dim anchor = If(lastAlign.Start > 1,
                lastAlign.Start - 1,
                mode.Position - 1)

            ' Resets the row counters that the replacement pass later writes into CURROWNUMBER and
            ' PARTNUMBERINROW.
            APPSetting.CurRow = 1
            APPSetting.PartNumberInRow = 0
            PCD.Part = PCD.App.ActivePartProgram
            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = PCD.Cmds.Item(1)

            If anchor > 0 Then
                PCD.Cmd = PCD.Cmds.Item(anchor)
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                ' The new label shifts every later command down by one, which is why Cnt is
                ' incremented straight after each Add.
                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.LABEL_CMD, Insert:=True)
                Cnt += 1
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.PutText(GotoLabelName, PCDLRN.ENUM_FIELD_TYPES.ID)

                ' The goto is inserted right after the first tip, so this index points at it. The
                ' index is correct when the tip lies at or before anchor, because the label
                ' insertion then does not move the tip.
                IndexLABELCMDForPalRun = pcdCommand.FIRSTTIP.Position + 1

                PCD.Cmd = PCD.Cmds.Item(pcdCommand.FIRSTTIP.Position)
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)

                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.GOTO_COMMAND, Insert:=True)
                Cnt += 1

                ' The goto is active unless hits are learned manually on the first place.
                ' PalettenVariablenImProgrammErsetzen sets this flag again for every run.
                PCD.Cmd.Marked = Not LearnHitsManualyOnFirstPlace
                retval = PCD.Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE)
                retval = PCD.Cmd.PutText(GotoLabelName, PCDLRN.ENUM_FIELD_TYPES.LABEL_ID)
            End If

            ' Insert Program After Current Position
            PCD.Cmd = PCD.Cmds.Item(mode.Position + Cnt)
            ' mode.Position + Cnt is where the first DCC mode command now sits after the label and
            ' goto insertions. Example: mode at 20 with Cnt 2 is found at 22.
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.SET_COMMENT, Insert:=True)
            Cnt += 1
            ' After the increment, this is the begin comment's own index. Example: mode 20 and Cnt
            ' 3 give Start 23, the slot right after the mode command now at 22.
            pcdCommand.OIPart.Start = mode.Position + Cnt
            retval = PCD.Cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.ID)
            retval = PCD.Cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.COMMENT_TYPE)
            retval = PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE)
            retval = PCD.Cmd.SetExpression("------------------------- OI PART BEGIN ------------------------", PCDLRN.ENUM_FIELD_TYPES.COMMENT_FIELD, 1)


            Dim Variablen As Dictionary(Of String, String)
            Dim i As Integer

            ' Bereiche
            If (Not PalettenDeklarierteBereiche Is Nothing) Then
                ' Inserts one marked assignment per declared range, each set to 1. The destination
                ' name is what Variablennummer later matches against the left side of the
                ' expression.
                For i = 0 To PalettenDeklarierteBereiche.Length - 1
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                    PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, Insert:=True) ' oder EXE
                    Cnt += 1

                    PCD.Cmd.Marked = True

                    retval = PCD.Cmd.SetExpression(PalettenDeklarierteBereiche(i).Name, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR)
                    retval = PCD.Cmd.SetExpression("1", PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR)
                Next
            End If

            ' Variable
            If (Not PalettenDeklarierteVariablen Is Nothing) Then
                ' Declared variables start as an empty string literal built from two Chr(34)
                ' characters. Cnt grows by one per insertion here as well, even though it is
                ' incremented after the field settings.
                For i = 0 To PalettenDeklarierteVariablen.Length - 1
                    PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                    PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, Insert:=True) ' oder EXE

                    PCD.Cmd.Marked = True

                    retval = PCD.Cmd.SetExpression(PalettenDeklarierteVariablen(i).Name, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR)
                    retval = PCD.Cmd.SetExpression(String.Format("{0}{1}", ci, ci), PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR)

                    Cnt += 1
                Next
            End If

            ' These assignments are inserted in the order listed. The replacement pass rewrites
            ' VX, VY, VZ, CURRUN, PARTNUMBERINROW, CURROWNUMBER, FIRSTFIXTUREPLACE and
            ' LASTFIXTUREPLACE by name, while NX to NK keep these defaults. LASTFIXTUREPLACE must
            ' stay last, because that pass exits once it reaches it.
            Variablen = New Dictionary(Of String, String) From {
                {"VX", 0},
                {"VY", 0},
                {"VZ", 0},
                {"NX", 0},
                {"NY", 0},
                {"NZ", 0},
                {"NI", 0},
                {"NJ", 0},
                {"NK", 1},
                {"CURRUN", 1},
                {"PARTNUMBERINROW", 1},
                {"CURROWNUMBER", 0},
                {"FIRSTFIXTUREPLACE", String.Format("{0}False{1}", ci, ci)},
                {"LASTFIXTUREPLACE", String.Format("{0}False{1}", ci, ci)}
            }

            For Each kvp In Variablen
                PCD.Cmds.InsertionPointAfter(PCD.Cmd)
                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, Insert:=True) ' oder EXE
                PCD.Cmd.Marked = True

                retval = PCD.Cmd.SetExpression(kvp.Key, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR)
                retval = PCD.Cmd.SetExpression(kvp.Value, PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR)

                Cnt += 1
            Next

            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
            ' The HP offset point takes its offsets from the VX, VY and VZ expressions and its
            ' theoretical values from NX to NK. The literal "0" offsets written first are
            ' overwritten by those expressions.
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.CONST_OFF_POINT, Insert:=True)
            Cnt += 1
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText("HP", PCDLRN.ENUM_FIELD_TYPES.ID)
            retval = PCD.Cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.REF_ID)
            retval = PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.COORD_TYPE)
            retval = PCD.Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 1)
            retval = PCD.Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 2)
            retval = PCD.Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 3)
            retval = PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.USER_DEFINED_THEOS)
            retval = PCD.Cmd.SetExpression("VX", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 1)
            retval = PCD.Cmd.SetExpression("VY", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 2)
            retval = PCD.Cmd.SetExpression("VZ", PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 3)
            retval = PCD.Cmd.SetExpression("NX", PCDLRN.ENUM_FIELD_TYPES.THEO_X)
            retval = PCD.Cmd.SetExpression("NY", PCDLRN.ENUM_FIELD_TYPES.THEO_Y)
            retval = PCD.Cmd.SetExpression("NZ", PCDLRN.ENUM_FIELD_TYPES.THEO_Z)
            retval = PCD.Cmd.SetExpression("NI", PCDLRN.ENUM_FIELD_TYPES.THEO_I)
            retval = PCD.Cmd.SetExpression("NJ", PCDLRN.ENUM_FIELD_TYPES.THEO_J)
            retval = PCD.Cmd.SetExpression("NK", PCDLRN.ENUM_FIELD_TYPES.THEO_K)

            'START_ALIGN

            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
            ' The HA alignment refers to the LastBeforeDCC alignment and then gets three
            ' TRANS_ALIGN commands, on axis toggles 1 to 3, that each reference HP. With END_ALIGN
            ' this adds five commands, all counted in Cnt.
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.START_ALIGN, Insert:=True)
            Cnt += 1
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText("HA", PCDLRN.ENUM_FIELD_TYPES.ID)
            If lastAlign?.ID IsNot Nothing Then retval = PCD.Cmd.PutText(lastAlign.ID, PCDLRN.ENUM_FIELD_TYPES.REF_ID, 1)
            retval = PCD.Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.ALIGN_LIST)
            For i = 1 To 3
                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.TRANS_ALIGN, Insert:=True)
                Cnt += 1
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.SetToggleString(i, PCDLRN.ENUM_FIELD_TYPES.AXIS)
                retval = PCD.Cmd.SetExpression("HP", PCDLRN.ENUM_FIELD_TYPES.REF_ID)
            Next
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.END_ALIGN, Insert:=True)
            Cnt += 1
            PCD.Cmd.Marked = True

            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.SET_COMMENT, Insert:=True)
            Cnt += 1
            retval = PCD.Cmd.PutText("", PCDLRN.ENUM_FIELD_TYPES.ID)
            retval = PCD.Cmd.SetToggleString(4, PCDLRN.ENUM_FIELD_TYPES.COMMENT_TYPE)
            retval = PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.OUTPUT_TYPE)
            retval = PCD.Cmd.SetExpression("------------------------- OI PART END --------------------------", PCDLRN.ENUM_FIELD_TYPES.COMMENT_FIELD, 1)

            ' This is the end comment's index, so the replacement pass covers the range from the
            ' begin comment to the end comment inclusive.
            pcdCommand.OIPart.End = mode.Position + Cnt

            If (Not firstAlign Is Nothing) Then
                ' All insertions lie before the FirstAfterDCC alignment, so its index moves by
                ' exactly Cnt. The ID comparison guards against editing another command, and
                ' REF_ID is set to HA so that alignment builds on the inserted one.
                PCD.Cmd = PCD.Cmds.Item(firstAlign.Start + Cnt)

                If PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.ID) = firstAlign.ID Then
                    PCD.Cmd.PutText("HA", PCDLRN.ENUM_FIELD_TYPES.REF_ID)
                End If
            End If

            ' Restores the SHOW_DETAILS state saved during the scan, using each group's ID as the
            ' command index. Setting Group to Nothing makes a repeated call skip this restore.
            If (pcdCommand.Group?.Count > 0) Then
                For Each item In pcdCommand.Group
                    PCD.Cmd = PCD.Cmds.Item(item.ID)
                    Dim toggleValue = PCD.Cmd(PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
                    If toggleValue <> item.State Then
                        retval = PCD.Cmd.SetToggleString(item.State.ToString(), PCDLRN.ENUM_FIELD_TYPES.SHOW_DETAILS, 0)
                        PCD.Cmd.ReDraw()
                    End If
                Next
                pcdCommand.Group = Nothing
            End If

            ' These steps run only when a file name is configured, and their order matters.
            ' WKSExtern sets Startanzahl and appends at the end, PunktSchreiben places HP2 ahead
            ' of the last command, and WKSInternMitVariablen uses lastAlign.ID.
            If (Not String.IsNullOrEmpty(WKSFileFuerPalettenVersatz)) Then
                WKSExtern()
                PunktSchreiben()
                WKSInternMitVariablen(lastAlign.ID)

            End If

            Return True

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs once per pallet run and visits only commands from OIPart.Start to OIPart.End. It needs
    ''' pcdCommand and IndexLABELCMDForPalRun from StrukturInsProgrammSchreiben in the same session.
    ''' </summary>
    Public Sub PalettenVariablenImProgrammErsetzen()

        Dim strFkt As String = New Diagnostics.StackTrace().GetFrame(0).GetMethod().Name

        Try
            Dim GesuchteVariable As String = ""
            Dim ErsetzeDurch As String = "0"
            Dim BereichNummer As Integer = -1
            Dim ci As Char
            ci = Chr(34)
            ' Fresh flag arrays are created on every pass, with one slot for each declared entry.
            If Not IsNothing(PalettenDeklarierteBereiche) Then
                ReDim BereichGefunden(PalettenDeklarierteBereiche.Length - 1)
            End If
            If Not IsNothing(PalettenDeklarierteVariablen) Then
                ReDim VariableGefunden(PalettenDeklarierteVariablen.Length - 1)
            End If
            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = Nothing
            PCD.Cmd = PCD.Cmds.Item(IndexLABELCMDForPalRun)

            ' The flag is changed only if the command at the stored index is still a goto to the
            ' VORRICHTUNG label. With manual learning, the goto is inactive on the first fixture
            ' place and active otherwise; without it, the goto is always active.
            If PCD.Cmd.Type = PCDLRN.OBTYPE.GOTO_COMMAND Then
                If PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.LABEL_ID) = GotoLabelName Then
                    If LearnHitsManualyOnFirstPlace Then
                        PCD.Cmd.Marked = Not APPSetting.FirstFicturePlace
                    Else
                        PCD.Cmd.Marked = True
                    End If
                End If
            End If

            For Index = pcdCommand.OIPart.Start To pcdCommand.OIPart.End
                PCD.Cmd = PCD.Cmds.Item(Index)

                ' Only flow-control commands have a left-side name to match; all other commands in
                ' the block are skipped.
                If PCD.Cmd.IsFlowControl Then
                    GesuchteVariable = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                    If AuflistungDerAuswahlDerChckBoxen.Length > 0 Then
                        If Not IsNothing(PalettenDeklarierteBereiche) Then
                            BereichNummer = Variablennummer(PalettenDeklarierteBereiche, GesuchteVariable, "Bereich")
                            If BereichNummer <> -1 Then
                                Try
                                    ' The range value comes from the checkbox list at the same
                                    ' index. If that index is out of range, the value falls back
                                    ' to "0".
                                    ErsetzeDurch = AuflistungDerAuswahlDerChckBoxen(BereichNummer)
                                Catch ex As Exception
                                    ErsetzeDurch = "0"
                                End Try
                                DoIt(GesuchteVariable, ErsetzeDurch)
                            End If
                        End If
                    End If

                    If LaufvariablenPalettenlauf.Length > 0 Then
                        If Not IsNothing(PalettenDeklarierteVariablen) Then
                            BereichNummer = Variablennummer(PalettenDeklarierteVariablen, GesuchteVariable, "Variable")
                            If BereichNummer <> -1 Then
                                Try
                                    ' The run number is 1-based and the array rows are 0-based.
                                    ' Example: run 3 and variable 2 read element (2, 2); a missing
                                    ' element gives an empty string literal.
                                    ErsetzeDurch = LaufvariablenPalettenlauf(APPSetting.AktuellerLaufPalette - 1, BereichNummer)
                                Catch ex As Exception
                                    ErsetzeDurch = String.Format("{0}{1}", ci, ci)
                                End Try
                                DoIt(GesuchteVariable, ErsetzeDurch)
                            End If
                        End If
                    End If

                    ' VX, VY and VZ call AchsenErmitteln again each time, then round to two places
                    ' and format with the invariant culture, so the decimal separator is always a
                    ' point. Example: 3.14159 becomes "3.14".
                    Select Case GesuchteVariable
                        Case "VX"
                            AchsenErmitteln()
                            ErsetzeDurch = Math.Round(ImPP_dX, 2).ToString(Globalization.CultureInfo.InvariantCulture)
                            DoIt(GesuchteVariable, ErsetzeDurch)
                        Case "VY"
                            AchsenErmitteln()
                            ErsetzeDurch = Math.Round(ImPP_dY, 2).ToString(Globalization.CultureInfo.InvariantCulture)
                            DoIt(GesuchteVariable, ErsetzeDurch)
                        Case "VZ"
                            AchsenErmitteln()
                            ErsetzeDurch = Math.Round(ImPP_dZ, 2).ToString(Globalization.CultureInfo.InvariantCulture)
                            DoIt(GesuchteVariable, ErsetzeDurch)
                        Case "CURRUN"
                            ErsetzeDurch = APPSetting.AktuellerLaufPalette
                            DoIt(GesuchteVariable, ErsetzeDurch)
                            If DebugMode Then WriteLogFile($"PRC: {strFkt}; CURRUN = {ErsetzeDurch}", "PalettenVariablenImProgrammErsetzen")
                        Case "PARTNUMBERINROW"
                            ErsetzeDurch = APPSetting.PartNumberInRow
                            DoIt(GesuchteVariable, ErsetzeDurch)
                            If DebugMode Then WriteLogFile($"PRC: {strFkt}; PARTNUMBERINROW = {ErsetzeDurch}", "PalettenVariablenImProgrammErsetzen")
                        Case "CURROWNUMBER"
                            ErsetzeDurch = APPSetting.CurRow
                            DoIt(GesuchteVariable, ErsetzeDurch)
                            If DebugMode Then WriteLogFile($"PRC: {strFkt}; CURROWNUMBER = {ErsetzeDurch}", "PalettenVariablenImProgrammErsetzen")
                        Case "FIRSTFIXTUREPLACE"
                            ErsetzeDurch = APPSetting.FirstFicturePlace
                            DoIt(GesuchteVariable, ErsetzeDurch)
                            If DebugMode Then WriteLogFile($"PRC: {strFkt}; FIRSTFIXTUREPLACE = {ErsetzeDurch}", "PalettenVariablenImProgrammErsetzen")
                        Case "LASTFIXTUREPLACE"
                            Dim eq As Boolean = False
                            ' True when there is exactly one place, or when there are several and
                            ' the entry at index 1 is -1. If PalletPlaces is Nothing, both
                            ' conditions evaluate to Nothing, so the value stays False.
                            If PalletPlaces?.Count = 1 Then
                                eq = True
                            ElseIf PalletPlaces?.Count > 1 AndAlso PalletPlaces?(1) = -1 Then
                                eq = True
                            End If

                            ErsetzeDurch = eq
                            DoIt(GesuchteVariable, ErsetzeDurch)
                            ' Ends the pass here. Because LASTFIXTUREPLACE is the last inserted
                            ' assignment, the HP and HA commands after it are not visited.
                            Exit For
                        Case Else
                    End Select
                End If
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Whole-program variant using the first run's values (row 0). It stops once every declared
    ''' range and variable has been found.
    ''' </summary>
    Public Sub VariablenImProgrammErsetzen()
        Try
            Dim GesuchteVariable As String = ""
            Dim ErsetzeDurch As String = ""

            Dim BereichNummer As Integer = -1
            If Not IsNothing(PalettenDeklarierteBereiche) Then
                ReDim BereichGefunden(PalettenDeklarierteBereiche.Length - 1)
            End If
            If Not IsNothing(PalettenDeklarierteVariablen) Then
                ReDim VariableGefunden(PalettenDeklarierteVariablen.Length - 1)
            End If
            PCD.Cmds = PCD.Part.Commands

            ' Compared with the pallet variant, this pass covers the whole program, has no
            ' fixed-name cases and always reads row 0. An out-of-range index here is not caught
            ' locally, so it ends the pass through the outer Catch.
            For cmdNumber = 1 To PCD.Cmds.Count
                PCD.Cmd = PCD.Cmds.Item(cmdNumber)
                If PCD.Cmd.IsFlowControl Then
                    GesuchteVariable = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression
                    If AuflistungDerAuswahlDerChckBoxen?.Length > 0 Then
                        If Not IsNothing(PalettenDeklarierteBereiche) Then
                            BereichNummer = Variablennummer(PalettenDeklarierteBereiche, GesuchteVariable, "Bereich")
                            If BereichNummer <> -1 Then
                                Try
                                    ErsetzeDurch = AuflistungDerAuswahlDerChckBoxen(BereichNummer)
                                Catch ex As Exception
                                    ErsetzeDurch = "0"
                                End Try
                                DoIt(GesuchteVariable, ErsetzeDurch)
                            End If
                        End If
                    End If

                    If LaufvariablenPalettenlauf?.Length > 0 Then
                        If Not IsNothing(PalettenDeklarierteVariablen) Then
                            BereichNummer = Variablennummer(PalettenDeklarierteVariablen, GesuchteVariable, "Variable")
                            If BereichNummer <> -1 Then
                                ErsetzeDurch = LaufvariablenPalettenlauf(0, BereichNummer)
                                DoIt(GesuchteVariable, ErsetzeDurch)
                            End If
                        End If
                    End If
                End If

                ' Checked after every command. If neither list is declared and the flag arrays
                ' were never sized, this is True after the first command and the loop stops there.
                If (AlleVariablenGefunden(BereichGefunden, VariableGefunden)) Then Exit For
            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' The parameters hide the module fields of the same names. A Nothing array counts as empty,
    ''' because its loop bound becomes -1 and the loop runs zero times. An exception is logged and
    ''' also ends in True.
    ''' </summary>
    Private Function AlleVariablenGefunden(ByVal BereichGefunden As Array, ByVal VariableGefunden As Array) As Boolean
        Try
            For Index = 0 To If(BereichGefunden Is Nothing, 0, BereichGefunden.Length) - 1
                If BereichGefunden(Index) = False Then
                    Return False
                End If
            Next
            For Index = 0 To If(VariableGefunden Is Nothing, 0, VariableGefunden.Length) - 1
                If VariableGefunden(Index) = False Then
                    Return False
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Compares names case-insensitively through ToUpper, and the first match wins. On a match it
    ''' sets the found flag for the given Typ; any other Typ only returns the index. It gives -1 on
    ''' no match or on an exception, for example when Variable is Nothing.
    ''' </summary>
    Private Function Variablennummer(ByVal Variablen As Array, ByVal Variable As String, ByVal Typ As String) As Integer
        Try
            Dim Index As Integer

            For Index = 0 To Variablen.Length - 1
                If Variablen(Index).Name.ToString.ToUpper = Variable.ToString.ToUpper Then
                    Select Case Typ
                        Case "Bereich"
                            BereichGefunden(Index) = True
                        Case "Variable"
                            VariableGefunden(Index) = True
                        Case Else
                    End Select
                    Return Index
                End If
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Maps dX, dY and dZ onto ImPP_dX, ImPP_dY and ImPP_dZ according to the two joined label
    ''' texts. Example: "XZ" sends dY to Z and dZ to Y. Any combination not listed leaves the
    ''' previous ImPP values unchanged.
    ''' </summary>
    Private Sub AchsenErmitteln()
        Try
            Select Case FrmHaupt.Lbl_SpannplatzRichtung.Text & FrmHaupt.Lbl_ReihenRichtung.Text
                Case "XY"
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
                Case Else
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the command with ID HP2 and checks its type and ID again. It then writes dX, dY and
    ''' dZ into both the offset and the measured fields and redraws the command.
    ''' </summary>
    Public Sub VariablenInHP2Schreiben()
        Try
            PCD.Cmds = PCD.Part.Commands
            PCD.Cmd = PCD.Cmds.Item("HP2")
            If PCD.Cmd IsNot Nothing Then
                Select PCD.Cmd.Type
                    Case PCDLRN.OBTYPE.CONST_OFF_POINT
                        Select Case PCD.Cmd.ID.ToString.ToUpper
                            Case "HP2"
                                PCD.Cmd.PutText(dX, PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 1)
                                PCD.Cmd.PutText(dY, PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 2)
                                PCD.Cmd.PutText(dZ, PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 3)

                                PCD.Cmd.PutText(dX, PCDLRN.ENUM_FIELD_TYPES.MEAS_X)
                                PCD.Cmd.PutText(dY, PCDLRN.ENUM_FIELD_TYPES.MEAS_Y)
                                PCD.Cmd.PutText(dZ, PCDLRN.ENUM_FIELD_TYPES.MEAS_Z)
                                PCD.Cmd.ReDraw()
                            Case Else
                        End Select
                    Case Else
                End Select
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the insertion point to the end of the program, then reads HP2's measured X, Y and Z
    ''' into dX, dY and dZ. VariablenInHP2Schreiben writes these values back into HP2.
    ''' </summary>
    Public Sub ElementKoordinatenUmrechnen()
        Try
            PCD.Cmd = PCD.Cmds.LastCommand
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
            PCD.Cmd = PCD.Cmds.Item("HP2")
            If PCD.Cmd IsNot Nothing Then
                Select PCD.Cmd.Type
                    Case PCDLRN.OBTYPE.CONST_OFF_POINT
                        Select Case PCD.Cmd.ID.ToString.ToUpper
                            Case "HP2"
                                dX = PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_X)
                                dY = PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_Y)
                                dZ = PCD.Cmd.GetText(PCDLRN.ENUM_FIELD_TYPES.MEAS_Z)
                            Case Else
                        End Select
                    Case Else
                End Select
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub WKSExtern()
        Dim ThreadInvoke As Boolean = True

        Try
            Startanzahl = PCD.Cmds.Count
            PCD.Cmd = PCD.Cmds.LastCommand
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            ' The OIOFFSETWERTE label is appended after the last command, at index Startanzahl +
            ' 1.
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.LABEL_CMD, Insert:=True)
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText(("OIOFFSETWERTE"), PCDLRN.ENUM_FIELD_TYPES.ID)

            ' Count - 1 is the old last command, so the goto is inserted ahead of the label it
            ' points to.
            PCD.Cmd = PCD.Cmds.Item(PCD.Cmds.Count - 1)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.GOTO_COMMAND, Insert:=True)
            PCD.Cmd.Marked = True
            retval = PCD.Cmd.PutText("0", PCDLRN.ENUM_FIELD_TYPES.MODE_TYPE)
            retval = PCD.Cmd.PutText("OIOFFSETWERTE", PCDLRN.ENUM_FIELD_TYPES.LABEL_ID)
            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.RECALL_ALIGN, Insert:=True)
            ' Toggle 2 selects the external form of the recall, and the file reference joins the
            ' upper-cased file name and the lower-cased alignment name with a colon.
            retval = PCD.Cmd.SetToggleString(2, PCDLRN.ENUM_FIELD_TYPES.INTERNAL_EXTERNAL)
            retval = PCD.Cmd.PutText((WKSFuerPalettenVersatz.ToLower), PCDLRN.ENUM_FIELD_TYPES.REF_ID)
            retval = PCD.Cmd.PutText(WKSFileFuerPalettenVersatz.ToUpper & ":" & WKSFuerPalettenVersatz.ToLower, PCDLRN.ENUM_FIELD_TYPES.FILE_NAME)
            PCD.Cmd.ReDraw()

            ' Moves the insertion point back before the two trailing commands. The pause after it
            ' runs on the form's thread when the call comes from another thread.
            PCD.Cmd = PCD.Cmds.Item(PCD.Cmds.Count - 2)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            If FrmHaupt.InvokeRequired() = ThreadInvoke Then
                FrmHaupt.Invoke(Sub()
                                    Sleep(500)
                                End Sub)
            Else
                Sleep(500)
            End If

            PCD.Cmd = PCD.Cmds.LastCommand
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub PunktSchreiben()
        Try
            ' Count - 1 places HP2 ahead of the last command, inside the block WKSExtern added.
            ' All three offsets and all three theoretical values start at 0.
            PCD.Cmd = PCD.Cmds.Item(PCD.Cmds.Count - 1)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.CONST_OFF_POINT, Insert:=True)

            PCD.Cmd.PutText(("HP2"), PCDLRN.ENUM_FIELD_TYPES.ID)
            PCD.Cmd.PutText((""), PCDLRN.ENUM_FIELD_TYPES.REF_ID)
            PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.COORD_TYPE)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 1)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 2)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.F_OFFSET, 3)
            PCD.Cmd.PutText((1), PCDLRN.ENUM_FIELD_TYPES.USER_DEFINED_THEOS)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.THEO_X)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.THEO_Y)
            PCD.Cmd.PutText(("0"), PCDLRN.ENUM_FIELD_TYPES.THEO_Z)
            PCD.Cmd.ReDraw()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub WKSInternMitVariablen(ByVal curWKS As String)
        Dim ThreadInvoke As Boolean = True
        Try
            ' The internal recall of curWKS and the three assignments go ahead of the last
            ' command. They copy HP2.X, HP2.Y and HP2.Z into CUROFFSETX, CUROFFSETY and
            ' CUROFFSETZ.
            PCD.Cmd = PCD.Cmds.Item(PCD.Cmds.Count - 1)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.RECALL_ALIGN, Insert:=True)
            retval = PCD.Cmd.SetToggleString(1, PCDLRN.ENUM_FIELD_TYPES.INTERNAL_EXTERNAL)
            retval = PCD.Cmd.PutText(curWKS, PCDLRN.ENUM_FIELD_TYPES.REF_ID)

            Dim Variablen As New Dictionary(Of String, String) From {
            {"CUROFFSETX", "HP2.X"},
            {"CUROFFSETY", "HP2.Y"},
            {"CUROFFSETZ", "HP2.Z"}
        }

            For Each kvp In Variablen
                PCD.Cmd = PCD.Cmds.Add(PCDLRN.OBTYPE.ASSIGNMENT, Insert:=True)
                PCD.Cmd.Marked = True
                retval = PCD.Cmd.SetExpression(kvp.Key, PCDLRN.ENUM_FIELD_TYPES.DEST_EXPR)
                retval = PCD.Cmd.SetExpression(kvp.Value, PCDLRN.ENUM_FIELD_TYPES.SRC_EXPR)
            Next

            PCD.Cmd.ReDraw()
            ' Uses the count saved by WKSExtern. Example: Startanzahl 50 moves the insertion point
            ' to after command 48, in front of everything appended since.
            PCD.Cmd = PCD.Cmds.Item(Startanzahl - 2)
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

            If FrmHaupt.InvokeRequired() = ThreadInvoke Then
                FrmHaupt.Invoke(Sub()
                                    Sleep(200)
                                End Sub)
            Else
                Sleep(200)
            End If

            PCD.Cmd = PCD.Cmds.LastCommand
            PCD.Cmds.InsertionPointAfter(PCD.Cmd)

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
End Module
