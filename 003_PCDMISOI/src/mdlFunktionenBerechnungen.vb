Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Imaging
Imports Engine
Imports Engine_PCDLRN
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports PCDMIS_OI.PalletRun

Partial Module mdlFunktionenBerechnungen


#Region "Declarations"

#Region "WinAPI"

    ''' <summary>
    ''' Win32 window-enumeration entry points, declared with 32-bit Integer handles and the ANSI (A)
    ''' variants, so window titles come back as ANSI text; FensterInDenVordergrund and GetWindowInfo
    ''' use them to walk the top-level windows.
    ''' </summary>
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal wIndx As Integer) As Integer
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hWnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function DeleteObject Lib "gdi32" (ByVal hObject As IntPtr) As Boolean
#End Region

    Public LicenseValid As Engine_PCDLRN.License.LicenseInfos

    ''' <summary>
    ''' Running place counter for CurMeasurePlaceRowCol, reset to 0 at the start of every call;
    ''' after a call it holds the matched place number, or the total place count when nothing
    ''' matched.
    ''' </summary>
    Private curPlace As Integer
    ''' <summary>
    ''' Selects which .val file VariablenUndEinstellungenEinfachlauf reads in a multiple run:
    ''' "Anlegen" takes the file next to the source program and "Uebernehmen" the per-run copy; any
    ''' other value reads no .val there.
    ''' </summary>
    Public LesenUm As String

    ''' <summary>
    ''' Command codes for GetWindow and GetWindowLong: GW_HWNDFIRST jumps to the first window at the
    ''' same z-order level, GW_HWNDNEXT steps to the next one below it, and GWL_STYLE selects the
    ''' window style word.
    ''' </summary>
    Const GW_HWNDFIRST = 0
    Const GW_HWNDNEXT = 2
    Const GWL_STYLE = (-16)
    Const WS_VISIBLE = &H10000000
    Const WS_BORDER = &H800000

#End Region

#Region "Funktionen"

#Region "File Access Rights Check"

    ''' <summary>
    ''' Asks UserAccessRights whether the current user holds permissiontype on fileOrPath, passing
    ''' the all-users settings folder and a timeout in milliseconds. CopyMyFile uses "FileCopy" here
    ''' and exits the application on False. An exception is logged and the function ends without a
    ''' Return, so the caller gets False.
    ''' </summary>
    Public Function UserPermission(fileOrPath As String, permissiontype As String, Optional timeout As Integer = 5000) As Boolean
        Try
            Return New UserAccessRights().DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, fileOrPath, permissiontype, Nothing, timeout)
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Finds a top-level window by its exact title, restores it if minimized and brings it to the
    ''' foreground. With no match, FindWindow yields 0 and the two calls have no window to act on.
    ''' Unlike AufProcessFocusSetzen, nothing here catches exceptions.
    ''' </summary>
    Public Sub AktiviereFenster(cutTitel)

        Dim aWndHandle As Integer
        aWndHandle = FindWindow(vbNullString, cutTitel)
        OpenIcon(aWndHandle)
        SetForegroundWindow(aWndHandle)
    End Sub

    ''' <summary>
    ''' Maps a 1-based place number to the row and column of a serpentine pallet grid whose size
    ''' comes from ForTestReleasedList.ini (missing keys default to one row and one column). Rows
    ''' are walked from the highest index down: the first row runs left to right, the next right to
    ''' left, and so on. With 2 rows and 3 columns, places 1–3 sit in row 1 at columns 0–2 and
    ''' places 4–6 in row 0 at columns 2–0, so place 5 gives Row 0, Col 1. A number outside
    ''' 1..rows×columns, or any error, returns Nothing.
    ''' </summary>
    Public Function CurMeasurePlaceRowCol(PlaceNumber As Integer) As mdlPalettenLauf.RowCol

        Try

            Dim arrayPositionen As mdlPalettenLauf.RowCol = Nothing

            curPlace = 0

            Dim RowCount As Integer = IniRead("Settings", "RowCount", "1", APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")
            Dim ColumnCount As Integer = IniRead("Settings", "ColumnCount", "1", APPSetting.FolderAlleUserEinstellungen & "ForTestReleasedList.ini")

            Dim curIteration As String = "Plus"
            ' colCoord starts one step left of the grid so that the first "Plus" step lands on
            ' column 0.
            Dim colCoord As Integer = -1
            Dim rowCoord As Integer = RowCount - 1

            For iRows As Integer = RowCount - 1 To 0 Step -1

                For iCol As Integer = 0 To ColumnCount - 1

                    curPlace += 1

                    Select Case curIteration
                        Case "Plus"
                            colCoord += 1
                        Case "Minus"
                            colCoord -= 1
                    End Select

                    If PlaceNumber = curPlace Then

                        arrayPositionen.Row = rowCoord
                        arrayPositionen.Col = colCoord
                        Return arrayPositionen
                    End If

                Next

                ' After each row the direction flips, and colCoord is parked one step outside the
                ' grid (ColumnCount for "Minus", -1 for "Plus") so that the first step of the next
                ' row lands on the edge column.
                rowCoord -= 1
                Select Case curIteration
                    Case "Plus"
                        curIteration = "Minus"
                        colCoord = ColumnCount
                    Case "Minus"
                        curIteration = "Plus"
                        colCoord = -1
                End Select

            Next

        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns False and warns only when the image exists and its size in whole KiB (bytes
    ''' integer-divided by 1024) is 500 or more. A 511999-byte file gives 499 and passes; 512000
    ''' bytes gives 500 and fails. A missing file or an exception counts as acceptable and returns
    ''' True.
    ''' </summary>
    Public Function GroesseNichtUeberschritten(BildFile As String) As Boolean

        Try

            If System.IO.File.Exists(BildFile) = True Then

                Dim fil As New IO.FileInfo(BildFile)
                Dim FileSize As Long = fil.Length \ 1024

                If FileSize < 500 Then
                    Return True
                Else
                    InfoBildZuGross()
                    Return False
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return True

    End Function
#Region "Clamping Numbers"

    ''' <summary>
    '''  Writes the Number on the Thumbnail
    ''' </summary>
    Public Sub WriteClampNum(ByVal dgv As DataGridView, ByVal iRow As Integer, ByVal iCol As Integer, Optional ByVal copyImage As Boolean = False, Optional ByVal curImage As Image = Nothing)

        Try

            ' The label comes from the grid position through CurClamping's serpentine order, so it
            ' depends on the offset counts currently typed into the main form.
            Dim CurClamp As String = CurClamping(iRow, iCol).ToString()

            Dim cell As DataGridViewImageCell = TryCast(dgv(iCol, iRow), DataGridViewImageCell)

            If cell Is Nothing Then Exit Sub

            ' With copyImage True, the number is drawn onto the cell's own current image.
            ' Otherwise curImage is the base, and the cell is left alone when curImage is Nothing.
            ' Any exception is swallowed and the cell keeps what it had.
            Select Case copyImage

                Case True

                    If cell IsNot Nothing AndAlso cell.Value IsNot Nothing Then
                        ' Round-tripping the cell bitmap through a PNG stream hands TextOnImage an
                        ' independent image instead of the one the cell still holds.
                        Dim memoryStream As New System.IO.MemoryStream()
                        TryCast(cell.Value, Bitmap).Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png)

                        cell.Value = TextOnImage(Image.FromStream(memoryStream), CurClamp)
                    End If

                Case Else

                    If curImage IsNot Nothing Then
                        cell.Value = TextOnImage(curImage, CurClamp)
                    End If

            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    '''  Rechnet die Nummer für das Spannmuster aus.
    ''' </summary>
    Public Function CurClamping(ByVal iRow As Integer, ByVal iCol As Integer) As Integer

        ' Counts places in serpentine order and returns the 1-based number of the place at (iRow,
        ' iCol). The row count comes from tbx_ReihenRichtungAnzahlDerVersaetze and the column
        ' count from tbx_SpannplatzRichtungAnzahlDerVersaetze, and rows are walked from the
        ' highest index down. With 2 rows and 3 columns, row 1 gives 1,2,3 for columns 0,1,2 and
        ' row 0 gives 4,5,6 for columns 2,1,0, so (0,0) is 6. Non-numeric text or a position
        ' outside the grid yields 1.
        Try

            Dim ClampCounter As Integer = 0
            Dim VertElemCount As Integer = FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text
            Dim horiElemCount As Integer = FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text

            For iRow_Counter As Integer = horiElemCount - 1 To 0 Step -1

                ' With an even row count the highest row index is odd, so odd rows ascend and even
                ' rows descend; with an odd count the roles swap. In both cases the row walked
                ' first runs upward from column 0, matching CurMeasurePlaceRowCol.
                If (horiElemCount Mod 2 = 0) = True Then

                    If (iRow_Counter Mod 2 = 0) = True Then

                        For iCol_Counter As Integer = VertElemCount - 1 To 0 Step -1
                            ClampCounter += 1
                            If iRow_Counter = iRow AndAlso iCol_Counter = iCol Then
                                Return ClampCounter
                            End If
                        Next

                    Else
                        For iCol_Counter As Integer = 0 To VertElemCount - 1
                            ClampCounter += 1
                            If iRow_Counter = iRow AndAlso iCol_Counter = iCol Then
                                Return ClampCounter
                            End If
                        Next
                    End If

                Else

                    If (iRow_Counter Mod 2 = 0) = True Then

                        For iCol_Counter As Integer = 0 To VertElemCount - 1
                            ClampCounter += 1
                            If iRow_Counter = iRow AndAlso iCol_Counter = iCol Then
                                Return ClampCounter
                            End If
                        Next

                    Else

                        For iCol_Counter As Integer = VertElemCount - 1 To 0 Step -1
                            ClampCounter += 1
                            If iRow_Counter = iRow AndAlso iCol_Counter = iCol Then
                                Return ClampCounter
                            End If
                        Next
                    End If


                End If

            Next
        Catch
        End Try

        Return 1

    End Function

    ''' <summary>
    '''  Dies zeichnet die Spannplatz Nummer auf dem Spannplatz Thumbnail.
    ''' </summary>
    Public Function TextOnImage(ByVal curBmp As Image, txt As String) As Image

        ' Draws txt in white at the top-left corner of a copy of curBmp and returns that copy, so
        ' the caller's image stays unpainted. APPSetting.ClampingNumSize is used as a pixel font
        ' height only within 32–160; anything outside that range, including 0, falls back to 52.
        ' curBmp must be a Bitmap; otherwise the cast fails and curBmp itself is returned without
        ' a number.
        Try

            Dim myBrush As New SolidBrush(Color.White)
            Dim BoxSize As Double = 52
            Dim fontSize As Double = APPSetting.ClampingNumSize

            If fontSize < 32 Then

                fontSize = BoxSize

            ElseIf fontSize > 160 Then

                fontSize = BoxSize

            End If

            Dim curPosition As New Point(0, 0)
            Dim curFont As New Font("Open Sans", fontSize, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim cloneBitmap As Bitmap = CType(CType(curBmp, Bitmap).Clone, Bitmap)
            Dim waitBitmap As New Bitmap(cloneBitmap)
            cloneBitmap.Dispose()

            Using g As Graphics = Graphics.FromImage(waitBitmap)
                g.DrawString(txt, curFont, myBrush, curPosition)
            End Using

            curFont.Dispose()
            myBrush.Dispose()

            Return waitBitmap

        Catch
            Return curBmp

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Returns a recolored copy of bmp_in by adding a fixed offset to each channel through a GDI+
    ''' ColorMatrix. Offsets are fractions of full intensity: adj_red 0.5 raises every pixel's red
    ''' by about 128, -1 removes it, and results are clipped to 0..255. Red, green or blue offsets
    ''' beyond ±1 are reset to 0 rather than clamped, while alpha is passed through unchecked. Null
    ''' input or any failure returns Nothing.
    ''' </summary>
    Public Function BildMitGeaenderteFarbe(ByVal bmp_in As Bitmap,
                                            Optional ByVal adj_alpha As Single = 0,
                                            Optional ByVal adj_red As Single = 0,
                                            Optional ByVal adj_green As Single = 0,
                                            Optional ByVal adj_blue As Single = 0, Optional Version As Integer = 1) As Bitmap
        Try
            If IsNothing(bmp_in) = True Then Return Nothing

            ' Keep adjustments in the range -1 to +1.
            If Math.Abs(adj_red) > 1 Then adj_red = 0
            If Math.Abs(adj_green) > 1 Then adj_green = 0
            If Math.Abs(adj_blue) > 1 Then adj_blue = 0

            ' Make the ColorMatrix.
            Dim matrixRows()() As Single = {Nothing}
            ' Color_Matrix rebuilds matrixRows as a full 5×5 array through its ByRef parameter
            ' before ColorMatrix reads it.
            Color_Matrix(adj_alpha, adj_red, adj_green, adj_blue, matrixRows)

            Dim cm As New Imaging.ColorMatrix(matrixRows)

            ' Make the ImageAttributes.
            Dim ia As New Imaging.ImageAttributes
            ia.SetColorMatrix(cm, Imaging.ColorMatrixFlag.Default, Imaging.ColorAdjustType.Bitmap)

            ' Draw the result onto the output Bitmap.
            Dim bm_out As New Bitmap(bmp_in)

            ' Drawing onto bm_out, a same-size copy of the input, through ia applies the matrix to
            ' every pixel. The Graphics and attributes are disposed here; the returned bitmap
            ' belongs to the caller.
            Dim gr_out As Graphics = Graphics.FromImage(bm_out)
            Dim rect As New Rectangle(0, 0, bm_out.Width, bm_out.Height)


            gr_out.DrawImage(bmp_in, rect,
                0, 0, bmp_in.Width, bmp_in.Height,
                GraphicsUnit.Pixel, ia)
            gr_out.Dispose()
            ia.Dispose()

            Return bm_out

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Builds a 5×5 identity matrix and writes the offsets into its fifth row, which GDI+ adds to
    ''' red, green, blue and alpha in column order; zero offsets leave the image unchanged.
    ''' </summary>
    Private Sub Color_Matrix(ByVal adj_alpha As Single, ByVal adj_red As Single, ByVal adj_green As Single, ByVal adj_blue As Single, ByRef cm()() As Single)
        Try
            ReDim cm(4)
            For i As Integer = 0 To 4
                ReDim cm(i)(4)
                ' ReDim zero-fills each row, so only the diagonal needs setting.
                cm(i)(i) = 1
            Next i

            '' Set the alpha and RGB adjustments.
            cm(4)(0) = adj_red
            cm(4)(1) = adj_green
            cm(4)(2) = adj_blue
            cm(4)(3) = adj_alpha
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Locks or unlocks the pallet-run parameter controls. When
    ''' APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren is True, all of them are
    ''' disabled whatever Parameter says. Otherwise they follow Parameter, with two exceptions: the
    ''' external-alignment list changes only while the program-settings view is selected, and the
    ''' pallet configuration button depends solely on a selected program name longer than three
    ''' characters.
    ''' </summary>
    Public Sub EingabemoeglichkeitParameterPalettenlauf(Parameter As Boolean)

        Try

            With FrmHaupt

                Select Case APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren
                    Case True
                        .cbx_ListeDerExtAusrichtungen.Enabled = False
                        .butConfigPallet.Enabled = False
                        .PanStartOffsets.Enabled = False
                        .tbx_SpannplatzRichtungAnzahlDerVersaetze.Enabled = False
                        .tbx_SpannplatzRichtungOffset.Enabled = False
                        .tbx_ReihenRichtungAnzahlDerVersaetze.Enabled = False
                        .tbx_ReihenRichtungOffset.Enabled = False
                        .PbSelectAllPlaces.Enabled = False
                        .PbDeselectAllPlaces.Enabled = False
                    Case False
                        If .rbtAnsichtProgrammeinstellungen.Checked = True Then
                            .cbx_ListeDerExtAusrichtungen.Enabled = Parameter
                        End If
                        .butConfigPallet.Enabled = .lbl_AusgewaehltesProgramm.Text.Length > 3
                        .PanStartOffsets.Enabled = Parameter
                        .tbx_SpannplatzRichtungAnzahlDerVersaetze.Enabled = Parameter
                        .tbx_SpannplatzRichtungOffset.Enabled = Parameter
                        .tbx_ReihenRichtungAnzahlDerVersaetze.Enabled = Parameter
                        .tbx_ReihenRichtungOffset.Enabled = Parameter
                        .PbSelectAllPlaces.Enabled = Parameter
                        .PbDeselectAllPlaces.Enabled = Parameter
                End Select

                ' The button image is taken from the final Enabled state, so it stays in step with
                ' both branches above.
                If .butConfigPallet.Enabled = True Then
                    .butConfigPallet.BackgroundImage = My.Resources.PalletOn
                Else
                    .butConfigPallet.BackgroundImage = My.Resources.PalletOff
                End If

            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub
    Public Sub UserUndRechnerLesen()

        Try
            Dim userPrincipal As New WindowsPrincipal(WindowsIdentity.GetCurrent)
            RechnerName = Split(userPrincipal.Identity.Name(), "\")(0)
            BenutzerName = Split(userPrincipal.Identity.Name(), "\").Last

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Pads with trailing spaces up to ValueLange characters: "AB" with 5 gives "AB   ". A string
    ''' already that long or longer comes back unchanged because the loop runs zero times; Nothing
    ''' fails on .Length and returns "".
    ''' </summary>
    Public Function StringErgaenzen(EingangsdatenValue As String, ValueLange As Integer) As String

        Dim Eingangsdaten As String

        Try

            Eingangsdaten = EingangsdatenValue

            For i As Integer = 1 To ValueLange - Eingangsdaten.Length

                Eingangsdaten &= " "

            Next

            Return Eingangsdaten

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Brings the window whose exact title is curProcess to the front, restoring it if minimized,
    ''' then also tries AppActivate on the same title and ignores its failure when no such window
    ''' exists.
    ''' </summary>
    Public Sub AufProcessFocusSetzen(curProcess As String)


        Try

            Dim WndTitel As String
            Dim aWndHandle As Long

            WndTitel = Nothing
            ' FindWindow with a null class matches on the title alone.
            aWndHandle = FindWindow(WndTitel, curProcess)

            OpenIcon(aWndHandle)
            SetForegroundWindow(aWndHandle)

            Try
                AppActivate(curProcess)
            Catch ex As Exception

            End Try

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try


    End Sub

    ''' <summary>
    ''' curProcess carries a numeric window handle as text, not a process name; non-numeric text
    ''' makes CLng throw, which is logged. The window is restored first, and a failure to bring it
    ''' forward is ignored.
    ''' </summary>
    Public Sub AufPCDProcessFocusSetzen(curProcess As String)

        Try
            Dim aWndHandle = CLng(curProcess)
            OpenIcon(aWndHandle)

            Try
                SetForegroundWindow(aWndHandle)
            Catch ex As Exception

            End Try

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub
    ''' <summary>
    '''  Prüft einen Text auf die angegebenen Sonderzeichen
    ''' </summary>
    Public Sub PruefenAufSonderzeichen(e As Object)

        ' e is late-bound and must expose Text, SelectionStart and Focus, as a TextBox does. Only
        ' the last character is checked, so earlier umlauts stay. Umlauts and ß become two-letter
        ' spellings ("ü" → "ue", "ß" → "ss") while the text is shorter than 50 characters; from 50
        ' on a single letter is used, so the length does not grow. Accented e always becomes a
        ' plain e. The caret then moves to the end and the box takes focus.
        Try

            Dim LaengeBarCodeReader As Integer = e.Text.ToString().Length
            Select Case Right(e.Text.ToString(), 1)

                Case "ä"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "a"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "ae"
                    End If
                Case "Ä"

                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "A"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "Ae"
                    End If

                Case "è"
                    e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "e"
                Case "È"
                    e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "E"
                Case "é"
                    e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "e"
                Case "É"
                    e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "E"
                Case "ö"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "o"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "oe"
                    End If
                Case "Ö"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "O"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "Oe"
                    End If
                Case "ü"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "u"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "ue"
                    End If
                Case "Ü"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "U"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "Ue"
                    End If
                Case "ß"
                    If LaengeBarCodeReader > 49 Then
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "s"
                    Else
                        e.Text = Left(e.Text.ToString(), LaengeBarCodeReader - 1) & "ss"
                    End If
            End Select

            e.SelectionStart = e.Text.Length
            e.Focus()

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Colors the menu bar and its items by Freigabe, with one color when released and another when
    ''' not. The item MenueBarcodeFileReadingActivate keeps its own color. On Error Resume Next lets
    ''' the loop carry on past any item that fails.
    ''' </summary>
    Public Sub MenuLeisteCollor()

        On Error Resume Next


        Dim BackgroundColor As Color

        Select Case Freigabe

            Case False
                BackgroundColor = Color.FromArgb(43, 109, 125)
            Case True
                BackgroundColor = Color.FromArgb(193, 122, 70)
        End Select


        With FrmHaupt.MenuLeiste

            For Each mnu As ToolStripMenuItem In .Items

                If mnu.Name <> "MenueBarcodeFileReadingActivate" Then
                    mnu.BackColor = BackgroundColor
                End If

            Next

            .BackColor = BackgroundColor

        End With

        On Error GoTo 0

    End Sub

#Region "User Permission"

    ''' <summary>
    ''' Applies the released or locked state. The close-at-end checkbox and the lock menu are
    ''' enabled when Freigabe is True or no settings password exists, so without a password they are
    ''' never locked. Row deletion and the configuration, settings and save menus follow Freigabe
    ''' alone. UseDragDrop is then rerun for the four job grids.
    ''' </summary>
    Public Sub EnableDisableFunctions()

        Try

            With FrmHaupt

                If (Freigabe Or APPSetting.EinstellungenPasswort = "") Then
                    .cbx_ProgrammAmEndeSchliessen.Enabled = True
                    .ProgrammSperrenEndsperrenMenu.Enabled = True
                Else
                    .cbx_ProgrammAmEndeSchliessen.Enabled = False
                    .ProgrammSperrenEndsperrenMenu.Enabled = False
                End If

                .dgvMessauftragEinzell.AllowUserToDeleteRows = Freigabe
                .dgvMessauftragListen.AllowUserToDeleteRows = Freigabe
                .KonfigurierenMenu.Enabled = Freigabe
                .EinstellungenMenu.Enabled = Freigabe
                .ListeSpeichernMenu.Enabled = Freigabe
                .ListenSpeichernMenu.Enabled = Freigabe
                .SpeichernMenu.Enabled = Freigabe


                UseDragDrop(New DataGridView() {.dgvMessauftragEinzell, .dgvMessauftragListen, .dgvMessauftragMehrfachlauf, .dgvMessauftragListenPalettenlauf})

            End With

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' True when at least one process with this name (given without ".exe") is running; the same
    ''' test as ProzesGestartet.
    ''' </summary>
    Public Function EigenesProzesGestartet(ProzesID As String) As Boolean

        Try
            Return Process.GetProcessesByName(ProzesID).Length > 0

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function
    ''' <summary>
    '''  Closes All PartPrograms
    ''' </summary>
    Public Function CloseAllPartPrograms(PCDAPPVisibiliti As Boolean, Optional lbl As Label = Nothing) As Boolean

        ' Acts only while a PCDLRN process exists and part programs are open. A program whose run
        ' was cancelled is quit first, then all programs are closed and the cached command,
        ' commands, communication and parts references in PCD are cleared; PCD.Part and PCD.App
        ' stay set. The 200 ms pause before reading the active program and the 1 s pause after
        ' CloseAll are fixed waits with no readiness check. Returns True unless an exception
        ' occurs, in which case Nothing converts to False.
        Try

            If ProzesGestartet("PCDLRN") = True Then

                PCD.Parts = PCD.App.PartPrograms

                If PCD.Parts.Count() > 0 Then

                    Thread.Sleep(200)

                    PCD.Part = PCD.App.ActivePartProgram


                    If PCD.Part.ExecutionWasCancelled Then
                        PCD.App.ActivePartProgram.Quit()
                    End If

                    PCD.Parts.CloseAll()
                    Thread.Sleep(1000)
                    PCD.Com = Nothing
                    PCD.Cmd = Nothing
                    PCD.Cmds = Nothing
                    PCD.Parts = Nothing

                    Try

                        ' The label is updated through Invoke so this can run off the UI thread. A
                        ' Nothing label or an empty language table skips the update, and no
                        ' failure here changes the result.
                        If Lng.Registerkarten?.Length > 0 Then

                            lbl?.Invoke(Sub() lbl.Text = $"{Lng.Registerkarten(53)} {""}")

                        End If

                    Catch

                    End Try


                End If

            End If
            Return True

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Returns the window handle of a running PC-DMIS instance
    ''' </summary>
    Public Function WindowPcd() As Integer
        ' Looks up the PC-DMIS main window by its window class alone and returns 0 when none
        ' exists.
        Dim PcdClass As String = "WilcoxAssociatesIncPC-DMISWndClass"

        Dim WinTitle As String = Nothing

        Return FindWindow(PcdClass, WinTitle)
    End Function

    Public Function RunningPCDMIS() As Boolean
        Try
            ' Three paths: window and process present means attach to the running instance. Either
            ' one missing means try to start PC-DMIS.
            If WindowPcd() > 0 Then    ' Gibt es eine pcdmis Fenster-ID ?
                If ProzesGestartet("PCDLRN") = True Then
                    Try
                        ' Attaching to the running instance fails when the two programs run at
                        ' different elevation levels, which is what the message below tells the
                        ' user.
                        PCD.App = GetObject("", "PCDLRN.Application")   ' Bei Bedarf auch ApplicationVR
                        PCD.App.WaitUntilReady(100)

                        Return True
                    Catch
                        PCD.App = Nothing
                        MessageBox.Show(New Form With {.TopMost = True}, "PC-DMIS can't be detected." & vbCrLf & "Possibly are both applications started with different user rights!" & vbCrLf & "Please start both applications with the same user privileges!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    Return StartPcd()
                End If
            Else
                Return StartPcd()
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    Public Function IsPcdReleased() As Boolean
        Dim processID As String = New StackTrace().GetFrame(0).GetMethod.Name
        Dim prc As Process()

        Try
            prc = Process.GetProcessesByName("PCDLRN")

            ' prc(0) throws when PCDLRN is not running. The empty Catch then turns that into
            ' False.
            Dim curPrcVal As String = prc(0).MainWindowTitle
            ' An instance with no main window title is treated as unusable. Every PCDLRN process
            ' found is killed.
            If curPrcVal.ToString = "" Then

                Dim i As Integer = 0
                ' At most 11 rounds of 100 ms, about 1.1 s, are spent waiting for the processes to
                ' disappear. True is returned even if they are still listed afterwards.
                Do Until Not ProzesGestartet("PCDLRN") Or i > 10
                    Thread.Sleep(100)
                    i += 1
                    For Each task In prc
                        Try
                            task.Kill()
                        Catch
                        End Try
                    Next
                Loop
                If DebugMode Then WriteLogFile($"PRC: {processID}; PCD from Task Manager removed", NameOf(IsPcdReleased))
                Return True
            End If
        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Resolves the PC-DMIS executable through its COM registration. The default value of
    ''' PCDLRN.Application\CLSID gives the class id, and that class's LocalServer32 default value
    ''' gives the command path, with quotes stripped. A 32-bit process looks under Wow6432Node.
    ''' Missing keys return Nothing, which sends StartPcd to its PATH fallback.
    ''' </summary>
    Private Function GetPcdExecutableFromRegistry() As String

        Dim PathStartApp As String = Nothing

        Try

            'Get the shared CLSID, was was used at starting of 32-bit prog by 64-bit OS
            Using registryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("PCDLRN.Application\CLSID\", False)

                If registryKey IsNot Nothing Then

                    Dim curCLSID As String = registryKey.GetValue("").ToString()
                    Dim KeyPath As String = "CLSID\" & curCLSID & "\LocalServer32"

                    If Environment.Is64BitProcess = False Then
                        KeyPath = "Wow6432Node\" & KeyPath
                    End If

                    'Get the exe path
                    Using registryK = My.Computer.Registry.ClassesRoot.OpenSubKey(KeyPath, False)

                        If registryK IsNot Nothing Then
                            PathStartApp = registryK.GetValue("").ToString()
                            PathStartApp = PathStartApp.Replace("""", "")
                        End If

                    End Using

                End If

            End Using

            Return PathStartApp

        Catch
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Starts PC-DMIS only when APPSetting.PCDMIS_AutoStart is set; otherwise it shows the
    ''' must-be-started message and returns False. The registered executable is launched with its
    ''' own folder as working directory, and the call waits up to 60 s for input idle; without a
    ''' usable path, "PCDLRN.exe" is started by name. The COM object is then polled every 500 ms for
    ''' up to 120 s, so this call can block its thread for minutes.
    ''' </summary>
    Private Function StartPcd() As Boolean


        Try

            Dim PCDEnabled As Boolean = False

            If APPSetting.PCDMIS_AutoStart Then

                Try

                    Dim strPath As String = GetPcdExecutableFromRegistry()

                    If CBool(Not String.IsNullOrEmpty(strPath)) Then

                        If CBool(System.IO.File.Exists(strPath)) Then

                            Dim pcdFileInfo = New System.IO.FileInfo(strPath)
                            Dim pcdProcessInfo = New ProcessStartInfo With {
                                .FileName = pcdFileInfo.FullName,
                                .WorkingDirectory = pcdFileInfo.DirectoryName,
                                .UseShellExecute = True
                            }
                            Using pcdProcess = Process.Start(pcdProcessInfo)
                                If pcdProcess IsNot Nothing Then
                                    Try
                                        pcdProcess.WaitForInputIdle(60000)
                                    Catch
                                    End Try
                                End If
                            End Using
                        Else
                            ' Also support if PC-DMIS executable is in Windows PATH
                            Process.Start("PCDLRN.exe")
                        End If
                    Else
                        ' As a fallback let result be discovered by Windows PATH from PC-DMIS
                        Process.Start("PCDLRN.exe")
                    End If
                    ' GetObject without a path attaches only to an instance that is already
                    ' registered and throws until then, so each failure just retries after 500 ms
                    ' until the deadline passes.
                    Dim dwMaxWaitSeconds = 120
                    Dim mstEndTime = DateTime.UtcNow.AddSeconds(dwMaxWaitSeconds)
                    Do
                        Try
                            PCD.App = CType(GetObject(, "PCDLRN.Application"), PCDLRN.Application)
                        Catch
                            '' Ensure we only capture the required exception and obtain control of the PC-DMIS instance, that may be delayed in opening by GUI Prompt.
                            PCD.App = Nothing
                        End Try

                        If PCD.App Is Nothing = False Then Exit Do
                        Thread.Sleep(500)
                    Loop While DateTime.UtcNow < mstEndTime
                    If PCD.App Is Nothing = False Then
                        PCD.App.WaitUntilReady(300)
                        tCount = 0

                        ' The empty loop below spins until TimerPcdAppReady stops the timer. A
                        ' System.Timers.Timer works here because its Elapsed event runs on a pool
                        ' thread; a Windows Forms timer could not tick while this thread spins. As
                        ' long as PCD.App stays set, the first tick stops the timer, so the wait
                        ' lasts about one 200 ms interval.
                        Dim tmrAppReady As New System.Timers.Timer With {.Interval = 200, .AutoReset = True}

                        AddHandler tmrAppReady.Elapsed, AddressOf TimerPcdAppReady

                        tmrAppReady.Enabled = True
                        Do While tmrAppReady.Enabled
                        Loop

                        ' The PC-DMIS window is hidden when APPSetting.PCDMIS_Unsichtbar is set
                        ' and shown otherwise.
                        PCD.App.Visible = Not APPSetting.PCDMIS_Unsichtbar

                    End If

                Catch ex As Exception
                    If Debugger.IsAttached Then Debugger.Break()
                End Try

                ' Success is judged only by whether an App object exists, whatever happened inside
                ' the inner block.
                PCDEnabled = PCD.App IsNot Nothing

            End If

            If PCDEnabled Then
                Return True
            Else
                InfoPCDMISMussGestartetWerden()
            End If


        Catch ex As Exception
            InfoPCDMISMussGestartetWerden()
            WriteError(ex.StackTrace, False, True)

        End Try

        Return False


    End Function

    ''' <summary>
    ''' Tick counter for TimerPcdAppReady; StartPcd resets it to 0 before starting each timer.
    ''' </summary>
    Private tCount As Integer
    Private Sub TimerPcdAppReady(sender As Object, e As System.Timers.ElapsedEventArgs)

        Dim t As System.Timers.Timer = CType(sender, System.Timers.Timer)

        ' maxInterval is the number of ticks in 10 s, 10000 / 200 = 50 at the interval StartPcd
        ' uses. The timer stops as soon as PCD.App is set or once tCount passes 50. Or does not
        ' short-circuit, so both sides are always evaluated.
        Dim maxInterval As Integer = CInt((10 * 1000) / t.Interval)

        If PCD.App IsNot Nothing Or tCount > maxInterval Then t.Stop() : Exit Sub

        tCount += 1

    End Sub


    ''' <summary>
    ''' True when any process with this name, given without ".exe", is running; errors give False.
    ''' </summary>
    Public Function ProzesGestartet(ProcessID As String) As Boolean
        Try

            Return Process.GetProcessesByName(ProcessID).Length > 0

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Shows a warning message, that PC-DMIS is not running and has to be started.
    ''' </summary>
    Public Sub InfoPCDMISMussGestartetWerden()
        ' The box is owned by a new TopMost form so that it appears above PC-DMIS and other
        ' windows.
        Try

            MessageBox.Show(New Form With {.TopMost = True}, "PC-DMIS has to be started!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub
    ''' <summary>
    ''' Checks whether a certain process was opened.
    ''' </summary>
    Public Function ProcessGeoeffnet(ProcessName As String) As Boolean

        ' Accepts a name with or without ".exe": "PCDLRN.exe" is cut to "PCDLRN" before the
        ' lookup. The cut is case-sensitive, so a name ending in ".EXE" keeps that ending and then
        ' matches no process.
        Try

            If Split(ProcessName, ".exe").Length > 1 Then ProcessName = Split(ProcessName, ".exe")(0)

            Dim p() As Process = Process.GetProcessesByName(ProcessName)
            Dim res As Boolean = True

            If p Is Nothing Then
                res = False
                Return res
            ElseIf p.Length = 0 Then
                res = False
                Return res
            Else
                Return res
            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False
    End Function
    ''' <summary>
    ''' Checks whether there is an open part program
    ''' </summary>
    Public Function ProgrammOffenPrueffen() As Boolean

        ' Stores the active part program in PCD.Part for later calls; when none is open it tells
        ' the user and returns False. With PCD.App Nothing the access throws, is logged, and the
        ' function returns False.
        Try

            PCD.Part = PCD.App.ActivePartProgram

            If PCD.Part Is Nothing Then

                NochKeinProgrammOffen()
                Return False

            Else

                Return True

            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Nothing

    End Function
#End Region

    ''' <summary>
    ''' Opens the image viewer for a row of the sending grid when column 2 holds text; otherwise it
    ''' tells the user that no program is set up yet. The main form is hidden and the row index is
    ''' left in intX. Disposing the default FrmBildanzeige instance first makes Show build a fresh
    ''' form instead of reshowing an earlier one.
    ''' </summary>
    Public Sub Bildanzeigen(sender As Object, row As Integer)

        Try

            Dim dgv = TryCast(sender, DataGridView)

            If dgv Is Nothing Then Exit Sub

            If String.IsNullOrEmpty(dgv.Rows(row).Cells(2).Value) = False Then

                FrmHaupt.Hide()
                intX = row

                FrmBildanzeige.Dispose()
                FrmBildanzeige.Show()

            Else

                InfoNochKeinProgrammEingerichtet()

            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    Public Function CfgDateiLesen(cfgFile As String) As Boolean

        ' Reads a pallet .cfg file line by line into PalettenDeklarierteVariablen,
        ' PalettenDeklarierteBereiche, PP_Bild and ExtraFiles. All of them are reset first, so a
        ' missing file leaves them empty and returns False. Section headers must match exactly,
        ' including case, and lines before the first header are ignored. Each header restarts the
        ' index at -1 so that entries count from 0, and that index also names the [Additional
        ' values] keys: the third variable reads ProgrammVariable_AlleGleich_2.
        Dim StrFunctionName As String = (New StackTrace).GetFrame(0).GetMethod().Name

        Try

            PP_Bild = ""

            Dim curSection As String = ""
            Dim curSectIterator As Integer = 0

            ReDim PalettenDeklarierteVariablen(-1)
            ReDim PalettenDeklarierteBereiche(-1)

            ' ExtraFiles is tied to the .PRG with the same base name and starts with an empty
            ' list, so files from an earlier .cfg do not carry over.
            ExtraFiles = New AdditionalFiles(IO.Path.ChangeExtension(cfgFile, ".PRG")) With {
                .Items = New BindingList(Of Item)}

            If System.IO.File.Exists(cfgFile) Then

                Dim AllLoadedData As String() = GetFileContent(StrFunctionName, cfgFile, Nothing)


                For Each Datensatz In AllLoadedData

                    Select Case Datensatz

                        Case "[Variablen]"

                            curSection = "Variablen"
                            curSectIterator = -1

                        Case "[Bereiche]"

                            curSection = "Bereiche"
                            curSectIterator = -1

                        Case "[Bild]"

                            curSection = "Bild"
                            curSectIterator = -1

                        Case "[Additional values]"

                            curSection = "Zusatzparameter"
                            curSectIterator = -1

                        Case "[Additional files]"

                            curSection = "AdditionalFiles"
                            curSectIterator = -1

                        Case Else

                            Select Case curSection

                                Case "Variablen"

                                    curSectIterator += 1
                                    ReDim Preserve PalettenDeklarierteVariablen(curSectIterator)

                                    ' Lines are split on "=", and only the text between the first
                                    ' and second "=" becomes the comment: "X=a=b" gives Name "X"
                                    ' and Kommentar "a". A line without "=" becomes the name as a
                                    ' whole.
                                    Select Case Split(Datensatz, "=").Length > 1

                                        Case True

                                            PalettenDeklarierteVariablen(curSectIterator).Name = Split(Datensatz, "=")(0)
                                            PalettenDeklarierteVariablen(curSectIterator).Kommentar = Split(Datensatz, "=")(1)

                                        Case False

                                            PalettenDeklarierteVariablen(curSectIterator).Name = Datensatz
                                            PalettenDeklarierteVariablen(curSectIterator).Kommentar = String.Empty

                                    End Select


                                    ' The three per-variable settings are looked up in the same
                                    ' file by the entry's index, defaulting to empty text and
                                    ' False.
                                    PalettenDeklarierteVariablen(curSectIterator).VorauswahlString = IniRead("Additional values", "ProgrammVariable_VordefinierteEintraege_" & curSectIterator, "", cfgFile)
                                    PalettenDeklarierteVariablen(curSectIterator).BeimStartNullen = IniRead("Additional values", "ProgrammVariable_EintraegeNullen_" & curSectIterator, CStr(False), cfgFile)
                                    PalettenDeklarierteVariablen(curSectIterator).ForAll = IniRead("Additional values", "ProgrammVariable_AlleGleich_" & curSectIterator, CStr(False), cfgFile)

                                Case "Bereiche"

                                    curSectIterator += 1
                                    ReDim Preserve PalettenDeklarierteBereiche(curSectIterator)

                                    Select Case Split(Datensatz, "=").Length > 1

                                        Case True
                                            PalettenDeklarierteBereiche(curSectIterator).Name = Split(Datensatz, "=")(0)
                                            PalettenDeklarierteBereiche(curSectIterator).Kommentar = Split(Datensatz, "=")(1)

                                        Case False
                                            PalettenDeklarierteBereiche(curSectIterator).Name = Datensatz
                                            PalettenDeklarierteBereiche(curSectIterator).Kommentar = String.Empty

                                    End Select

                                    PalettenDeklarierteBereiche(curSectIterator).BeimStartNullen = IniRead("Additional values", "ProgrammBereiche_EintraegeNullen_" & curSectIterator, CStr(False), cfgFile)

                                Case "Bild"

                                    ' Each line under [Bild] overwrites PP_Bild, so the last one
                                    ' wins.
                                    PP_Bild = Datensatz

                                ' Lines under [Additional values] are not stored here; they are
                                ' read by key through IniRead while the variables and areas are
                                ' filled.
                                Case "Zusatzparameter"

                                Case "AdditionalFiles"

                                    ExtraFiles.Items.Add(New Item With {.Path = Datensatz})

                            End Select

                    End Select
                Next

                Return True

            End If

        Catch ex As UnauthorizedAccessException

            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, StrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function

    Public Sub Programmabbruch()


        ' Restores the screen after an aborted multiple run or pallet run, then clears the running
        ' flags and progress for every run type. The pallet branch can run off the UI thread and
        ' sends its control updates through Invoke. The Mehrfachlauf branch sets controls directly
        ' and so expects the UI thread.
        Try

            PcdWinExecDlghWnd = -1000
            Select Case APPSetting.Lauftyp

                Case "Mehrfachlauf"

                    FrmHaupt.StatusText.Text = MessauftragWurdeUnterbrochen
                    FrmHaupt.StatusText.BackColor = Color.LightCoral
                    FrmHaupt.tooStatus.BackColor = Color.LightCoral

                    FrmHaupt.BereicheNachMessungFreigeben()
                    mdlMehrfacherLauf.LaufStatusFarbeEinschalten()

                    ' The start view returns only when APPSetting.OriginAfterAbortMulti is set;
                    ' StartMitListeMehrfachlauf then chooses between the lists view and the
                    ' single-list view.
                    If APPSetting.OriginAfterAbortMulti Then

                        If APPSetting.StartMitListeMehrfachlauf = True Then
                            FrmHaupt.rbt_AnsichtListen.Checked = True
                        Else
                            FrmHaupt.rbt_AnsichtListe.Checked = True
                        End If

                    End If


                Case "Palettenlauf"

                    FrmHaupt.StatusText.Text = MessauftragWurdeUnterbrochen
                    FrmHaupt.StatusText.BackColor = Color.LightCoral
                    FrmHaupt.tooStatus.BackColor = Color.LightCoral


                    ' CloseRoutine(False) runs first, followed by a pause of
                    ' APPSetting.Zeit_ProgrammEnde milliseconds. If either throws, all cached
                    ' PC-DMIS COM objects, App included, are handed to ReleaseComObjects instead.
                    If PCD.App IsNot Nothing Then
                        Try
                            FrmHaupt.CloseRoutine(False)
                            Threading.Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                        Catch ex As Exception
                            Dim objs As Object() = New Object() {PCD.DimenCMD, PCD.Com, PCD.Cmd, PCD.Cmds, PCD.Part, PCD.Parts, PCD.ExWin, PCD.App}
                            Call New ReleaseComObjects().ReleaseComObjects(objs, APPSetting.FolderAlleUserEinstellungen)
                        End Try
                    End If

                    ' Temporary job data is removed only when no program is left open: for a
                    ' multi-pallet job the current pallet's temp data, otherwise the part program
                    ' and files through DeleteJobFiles.
                    If PCD.App Is Nothing OrElse PCD.App?.ActivePartProgram Is Nothing Then
                        If MultiPallet.Use AndAlso MultiPallet?.CurPallet IsNot Nothing Then
                            Mdl_MultiPalletHelper.RemovePalletTempData(MultiPallet.CurPallet, True)
                        Else
                            DeleteJobFiles()
                        End If
                    End If

                    APPSetting.MessungImPalettenlaufAngehalten = False

                    If FrmHaupt.InvokeRequired Then
                        FrmHaupt.Invoke(Sub()

                                            FrmHaupt.BereicheNachMessungFreigeben()
                                            FrmHaupt.butPause.Visible = False
                                            FrmHaupt.butPause.BackgroundImage = My.Resources.Anhalten

                                        End Sub)
                    Else
                        FrmHaupt.BereicheNachMessungFreigeben()
                        FrmHaupt.butPause.Visible = False
                        FrmHaupt.butPause.BackgroundImage = My.Resources.Anhalten
                    End If

                    ' The start view is restored only for single-pallet jobs, and only when
                    ' APPSetting.OriginAfterAbortPallet is set.
                    If APPSetting.OriginAfterAbortPallet AndAlso MultiPallet.Use = False Then

                        If APPSetting.StartMitListePalettenlauf = True Then

                            If FrmHaupt.InvokeRequired Then
                                FrmHaupt.Invoke(Sub()
                                                    FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                                                End Sub)
                            Else
                                FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                            End If
                        Else
                            If FrmHaupt.InvokeRequired Then
                                FrmHaupt.Invoke(Sub()
                                                    FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                                                End Sub)
                            Else
                                FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                            End If

                        End If
                    End If

                    ' Add-ons registered for the after-closing case run on the UI thread with
                    ' message text 96 of the language table.
                    If FrmHaupt.InvokeRequired Then
                        FrmHaupt.Invoke(Sub() RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                                    APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                                                    Lng.KommentareFuerMSGBOX(96), "After closing part program"))
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use,
                                                    APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod,
                                                    Lng.KommentareFuerMSGBOX(96), "After closing part program")
                    End If

            End Select
            ' From here every run type ends alike: no job running, program count zero, remote
            ' panel off, progress reset, window state restored, and EnableExecuteButtons called
            ' with False.
            MessauftragLaeuft = False
            AnzahlProgramme = 0

            APPSetting.RemotePanelEnabled = False

            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub()

                                    If FrmHaupt.PP_Fortschritt.Value > 0 Then FrmHaupt.PP_Fortschritt.Value = 0

                                    FrmHaupt.WindowState = CType(APPSetting.curAPP_WindowState, FormWindowState)
                                    FrmHaupt.EnableExecuteButtons(False)
                                End Sub)
            Else
                If FrmHaupt.PP_Fortschritt.Value > 0 Then FrmHaupt.PP_Fortschritt.Value = 0

                FrmHaupt.WindowState = CType(APPSetting.curAPP_WindowState, FormWindowState)
                FrmHaupt.EnableExecuteButtons(False)
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Deletes the current part program and its files through the main form, on the UI thread,
    ''' passing Nothing.
    ''' </summary>
    Private Sub DeleteJobFiles()

        Try

            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub() FrmHaupt.DeletePartProgramAndFiles(Nothing))
            Else
                FrmHaupt.DeletePartProgramAndFiles(Nothing)
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Switches the wait cursor on or off for the main form and its job grids and buttons,
    ''' marshalling to the UI thread when called from another thread.
    ''' </summary>
    Public Sub Use_WaitCursor(use As Boolean)


        Try
            With FrmHaupt
                If .InvokeRequired Then
                    .Invoke(Sub()
                                .UseWaitCursor = use
                                .MehrfacheLaufRegister.UseWaitCursor = use
                                .dgvMessauftragMehrfachlauf.UseWaitCursor = use
                                .dgvMessauftragListen.UseWaitCursor = use
                                .but_PPHinzu.UseWaitCursor = use
                                .but_MessungStarten.UseWaitCursor = use
                                .BtLoadRoutine.UseWaitCursor = use
                                .but_Palettenprogramm_Start.UseWaitCursor = use
                                .dgvFictureAssignment.UseWaitCursor = use
                            End Sub)
                Else

                    .UseWaitCursor = use
                    .MehrfacheLaufRegister.UseWaitCursor = use
                    .dgvMessauftragMehrfachlauf.UseWaitCursor = use
                    .dgvMessauftragListen.UseWaitCursor = use
                    .but_PPHinzu.UseWaitCursor = use
                    .but_MessungStarten.UseWaitCursor = use
                    .BtLoadRoutine.UseWaitCursor = use
                    .but_Palettenprogramm_Start.UseWaitCursor = use
                    .dgvFictureAssignment.UseWaitCursor = use
                End If
            End With
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try
    End Sub

    Public Sub NachFensterSuchenUndSchliessen(FensterID As Object)
        ' Asks the first process whose main window title equals FensterID to close that window;
        ' nothing is killed, and the process may refuse. String.Equals(Object) matches only when
        ' FensterID is a String with the same case-sensitive text, so any other type never
        ' matches.
        Try
            Dim myProcess As Process

            ' Return the first process for which 
            ' the lambda expression returns true.
            myProcess = Process.GetProcesses.FirstOrDefault(Function(x) x.MainWindowTitle?.Equals(FensterID))

            myProcess?.CloseMainWindow()

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    Public Sub ValDateiLesen(curFilename As String, Optional collectRunVariables As Boolean = False)


        ' Loads place values from a .val INI file into GesetztBereiche,
        ' AuflistungDerAuswahlDerChckBoxen and GesetztVariablen, and optionally into
        ' LaufvariablenPalettenlauf; missing counts default to 1. Keys are Value{value}_{place},
        ' so 2 places and 3 values read Value0_0 through Value2_1. GesetztVariablen is indexed
        ' (value, place) but LaufvariablenPalettenlauf (place, value) from the same keys.
        Try

            GesetztBereiche.Clear()

            ' The counts are zeroed first so that a failed read cannot leave the previous file's
            ' counts in place.
            AnzahlDerSpannplaetze = 0
            AnzahlDerBereiche = 0
            AnzahlDerVariablen = 0

            AnzahlDerSpannplaetze = IniRead("File settings", "Number of clamping places", "1", curFilename)
            AnzahlDerBereiche = IniRead("File settings", "Number of areas", "1", curFilename)
            AnzahlDerVariablen = IniRead("File settings", "Number of values", "1", curFilename)

            ReDim GesetztVariablen(AnzahlDerVariablen - 1, AnzahlDerSpannplaetze - 1)

            ReDim AuflistungDerAuswahlDerChckBoxen(AnzahlDerBereiche - 1)

            For iterAreas As Integer = 0 To AnzahlDerBereiche - 1

                GesetztBereiche.Add(IniRead("Areas settings", "Area" & iterAreas, "1", curFilename))
                AuflistungDerAuswahlDerChckBoxen(iterAreas) = GesetztBereiche(iterAreas) 'Nicht entfernen

            Next

            For itCol As Integer = 0 To AnzahlDerSpannplaetze - 1

                For iterVariables As Integer = 0 To AnzahlDerVariablen - 1
                    GesetztVariablen(iterVariables, itCol) = IniRead("Values settings", "Value" & iterVariables & "_" & itCol, "", curFilename)
                Next

            Next

            If collectRunVariables = True Then
                ReDim LaufvariablenPalettenlauf(AnzahlDerSpannplaetze - 1, AnzahlDerVariablen - 1)
                For itCol As Integer = 0 To AnzahlDerSpannplaetze - 1
                    For iterVariables As Integer = 0 To AnzahlDerVariablen - 1
                        LaufvariablenPalettenlauf(itCol, iterVariables) = IniRead("Values settings", $"Value{iterVariables}_{itCol}", "", curFilename)
                    Next
                Next
            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Counts the lines reading exactly "New Part" in the result converter's last-run file; case
    ''' and surrounding spaces must match. Without a valid converter licence GetErKoFile returns "",
    ''' and the count is 0, the same as when the file is missing.
    ''' </summary>
    Public Function CounterOutputs() As Integer

        Try

            Dim var As Integer = 0
            Dim ErKoFile As String = GetErKoFile()

            If System.IO.File.Exists(ErKoFile) = True Then

                Dim TextFile As Integer = FreeFile()
                FileOpen(TextFile, ErKoFile, OpenMode.Input)

                While Not EOF(TextFile)

                    If LineInput(TextFile) = "New Part" Then var = var + 1

                End While

                FileClose(TextFile)

            End If

            Return var


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Nothing


    End Function

    Public Sub LaufTypUndBarcodeStringVariableschreiben()
        ' Writes the run type, and when enabled the split barcode values, into assignments of the
        ' active part program. In a pallet run it acts only for the first fixture place. A
        ' flow-control command whose left side is LAUFTYP, RUNTYPE or RUNTYP receives the run type
        ' in upper case. Every write goes through DoIt.
        Dim curValue As String = String.Empty
        Dim strInterim As String = String.Empty

        Try

            If APPSetting.Lauftyp.Equals("Palettenlauf") AndAlso APPSetting.FirstFicturePlace = False Then Exit Sub

            Dim VariablesChanged As Integer = 0

            If PCD.Part IsNot Nothing Then

                PCD.Cmds = PCD.Part.Commands()
                Dim MaxCmdCount = PCD.Cmds.Count()

                ' Only the first 100 commands are searched, so the assignments must sit near the
                ' top of the program.
                If MaxCmdCount > 100 Then MaxCmdCount = 100

                Dim splitPattern As Trennmuster = BarcodeSplitParameter

                ' Splitting needs splitting enabled and at least one split variable. Without
                ' multi-pallet, the job must also have been started by the barcode reader in a
                ' pallet or single run; with multi-pallet, the current pallet needs both a scan
                ' code and a start code.
                Dim ScanCodeSplit As Boolean = True
                If APPSetting.BarcodeNichtSplitten OrElse splitPattern.VariablenAnzahl <= 0 Then
                    ScanCodeSplit = False
                Else
                    If Not MultiPallet.Use Then
                        If Not StartArt.Equals("Barcode Reader") Then
                            ScanCodeSplit = False
                        Else
                            If Not APPSetting.Lauftyp.Equals("Palettenlauf") _
                            AndAlso Not APPSetting.Lauftyp.Equals("Einfachlauf") Then ScanCodeSplit = False
                        End If
                    Else
                        With MultiPallet.CurPallet
                            If String.IsNullOrEmpty(.ScanCode) OrElse String.IsNullOrEmpty(.StartCode) Then ScanCodeSplit = False
                        End With
                    End If
                End If
                ' PC-DMIS command collections are indexed from 1.
                For iCmds As Integer = 1 To MaxCmdCount

                    PCD.Cmd = PCD.Cmds.Item(iCmds)
                    If PCD.Cmd.IsFlowControl Then
                        Dim fancmd As PCDLRN.FlowControlCmd = PCD.Cmd.FlowControlCommand
                        strInterim = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression()
                        If strInterim = "LAUFTYP" Or strInterim = "RUNTYPE" Or strInterim = "RUNTYP" Then
                            curValue = APPSetting.Lauftyp.ToUpper()
                            DoIt(fancmd, strInterim, curValue)
                            ' In a multiple run the search stops at the first run-type assignment,
                            ' so split assignments after it are not written.
                            If APPSetting.Lauftyp.Equals("Mehrfachlauf") Then
                                Exit For
                            End If
                            VariablesChanged += 1
                        ElseIf ScanCodeSplit Then
                            ' A split value is written only when its variable name matches and a
                            ' value exists at the same index; VariablenIDs and VariablenWert are
                            ' paired by position.
                            For i As Integer = 0 To splitPattern.VariablenIDs.Length - 1
                                If Not IsNothing(splitPattern.VariablenIDs(i)) AndAlso
                                    strInterim = splitPattern.VariablenIDs(i) AndAlso
                                    Not IsNothing(splitPattern.VariablenWert) AndAlso
                                    i < splitPattern.VariablenWert.Length Then
                                    DoIt(fancmd, strInterim, splitPattern.VariablenWert(i))
                                    VariablesChanged += 1
                                End If
                            Next
                        End If
                    End If
                    ' The search ends once the run type and every split variable have been
                    ' written; with VariablenAnzahl 2, it stops after the third write. The same
                    ' target applies with splitting off, so a count of 0 stops after the first
                    ' run-type write, and a higher count runs through all searched commands.
                    If VariablesChanged = splitPattern.VariablenAnzahl + 1 Then
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

    End Sub

    Public Sub VariablenUndEinstellungenEinfachlauf(PartProgramName As String, PartProgramQuelle As String)

        ' Picks the .val file for the current run type, then always reads the .cfg next to
        ' PartProgramQuelle. Outside a multiple run, the .val beside the source is used. In a
        ' multiple run, LesenUm decides. "Anlegen" uses the source's .val; "Uebernehmen" uses
        ' PartProgramName minus its last four characters plus "_", AktuellerLauf and ".val", so
        ' "Part.PRG" in run 3 reads "Part_3.val". A missing .val leaves the earlier values in
        ' place.
        Try

            Select Case APPSetting.Lauftyp

                Case "Mehrfachlauf"

                    Select Case LesenUm

                        Case "Anlegen"

                            If System.IO.File.Exists(Path.ChangeExtension(PartProgramQuelle, ".val")) Then

                                ValDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".val"))

                            End If

                        Case "Uebernehmen"

                            If System.IO.File.Exists(Left(PartProgramName, PartProgramName.Length - 4) & "_" & AktuellerLauf & ".val") Then

                                ValDateiLesen(Left(PartProgramName, PartProgramName.Length - 4) & "_" & AktuellerLauf & ".val")

                            End If

                    End Select


                    CfgDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".cfg"))
                Case Else
                    If System.IO.File.Exists(Path.ChangeExtension(PartProgramQuelle, ".val")) Then
                        ValDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".val"))
                    End If
                    CfgDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".cfg"))
            End Select


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    Public Function MaxGroesse(Richtung As String) As Integer


        ' "Breite" returns the sum of all screens' working-area widths and "Hoehe" the smallest
        ' working-area height. Screens of 1920×1040 and 1280×984 give 3200 and 984. Any other text
        ' returns 0.
        Try

            Select Case Richtung

                Case "Breite"

                    Dim Breite As Integer = 0

                    For i As Integer = 0 To System.Windows.Forms.Screen.AllScreens.Count - 1
                        Breite += System.Windows.Forms.Screen.AllScreens(i).WorkingArea.Width
                    Next

                    Return Breite


                Case "Hoehe"

                    Dim Hoehe As Integer = 1000000000

                    For i As Integer = 0 To System.Windows.Forms.Screen.AllScreens.Count - 1
                        If System.Windows.Forms.Screen.AllScreens(i).WorkingArea.Height < Hoehe Then Hoehe = System.Windows.Forms.Screen.AllScreens(i).WorkingArea.Height
                    Next

                    Return Hoehe

            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Nothing

    End Function

    Public Sub CopyAllFiles()

        ' Copies each pallet picture from the program folder into the all-users settings folder
        ' when the copy there is missing or has an older last-write time, overwriting it. The
        ' existence check joins FolderAlleUserEinstellungen and the subfolder without a separator,
        ' so that setting must end with one. Access errors are shown to the user; others are
        ' logged.
        Dim StrFunctionName As String = (New StackTrace).GetFrame(0).GetMethod().Name

        Try

            If Not IO.Directory.Exists(APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures") Then IO.Directory.CreateDirectory(APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures")
            For Each NewAppPath As String In Directory.GetFiles(System.IO.Path.Combine(APPAdresse, "Files\PalletPictures"))

                Dim oldDirectory As String = System.IO.Path.Combine(APPAdresse, "Files\PalletPictures")
                Dim curUserDirectory As String = System.IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "Files\PalletPictures")

                Dim FileName As String = Path.GetFileName(NewAppPath)
                ' The target path is built by swapping the program folder prefix for the user
                ' folder in the file path.
                Dim curUserAppPath As String = NewAppPath.Replace(oldDirectory, curUserDirectory)

                Select Case File.Exists(curUserAppPath)

                    Case True

                        'Die Datei aus dem Programm Pfad ist neuer als die User Datei
                        If New IO.FileInfo(NewAppPath).LastWriteTime > New IO.FileInfo(curUserAppPath).LastWriteTime Then
                            File.Copy(NewAppPath, curUserAppPath, True)
                        End If

                    Case False

                        File.Copy(NewAppPath, curUserAppPath, True)

                End Select
            Next

        Catch ex As UnauthorizedAccessException

            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, StrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    Public Sub CopyMyFile(QuellFile As String, DestFile As String, NewInstallationExists As Boolean, Optional ByRef AlwaysCopyFile As Boolean = False)

        ' With AlwaysCopyFile, the source is copied whenever it exists. Otherwise it is copied
        ' only when the destination is missing or NewInstallationExists is True. If UserPermission
        ' denies "FileCopy" on the destination, the whole application exits instead of copying. A
        ' missing source does nothing.
        Try

            Select Case AlwaysCopyFile

                Case True

                    If System.IO.File.Exists(QuellFile) Then

                        If UserPermission(DestFile, "FileCopy") Then

                            FileCopy(QuellFile, DestFile)

                        Else

                            Application.Exit()

                        End If

                    End If

                Case False

                    If System.IO.File.Exists(DestFile) = False Or NewInstallationExists = True Then

                        If File.Exists(QuellFile) Then

                            If UserPermission(DestFile, "FileCopy") Then

                                FileCopy(QuellFile, DestFile)

                            Else

                                Application.Exit()

                            End If
                        End If

                    End If

            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try


    End Sub

    ''' <summary>
    ''' Inverts red, green and blue of every pixel in a copy and keeps alpha, so (10, 200, 255)
    ''' becomes (245, 55, 0). Per-pixel GetPixel and SetPixel make the cost grow with the pixel
    ''' count. Nothing gives Nothing.
    ''' </summary>
    Public Function InvertImageColors(img As Image) As Image

        If img Is Nothing = False Then

            Dim curImage As Bitmap = New Bitmap(img)

            For i As Integer = 0 To curImage.Height - 1
                For ii As Integer = 0 To curImage.Width - 1
                    Dim original As System.Drawing.Color = curImage.GetPixel(ii, i)
                    Dim inverted As Color = Color.FromArgb(original.A, 255 - original.R, 255 - original.G, 255 - original.B)
                    curImage.SetPixel(ii, i, inverted)
                Next
            Next

            Return curImage

        Else
            Return Nothing
        End If

    End Function

    Public Function RecolorImage(img As Image, baseColor As Color, newColor As Color) As Bitmap

        ' Shifts every pixel, not only those of baseColor, by newColor minus baseColor per
        ' channel, stored as a fraction of 255 in the matrix's translation row and clipped by
        ' GDI+. Base (0,0,0) with new (255,0,0) adds 1.0 to red, so every pixel ends with full
        ' red, and pixels equal to baseColor become exactly newColor. Alpha is unchanged. Nothing
        ' or an error returns Nothing.
        Try

            If img IsNot Nothing Then
                Dim RemapMatrix As ColorMatrix = New ColorMatrix(New Single()() _
                    {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0},
                    New Single() {0, 0, 0, 1, 0},
                    New Single() {(CInt(newColor.R) - baseColor.R) / 255, (CInt(newColor.G) - baseColor.G) / 255, (CInt(newColor.B) - baseColor.B) / 255, 0, 1}})

                Dim CurImageAttributes As ImageAttributes = New ImageAttributes
                CurImageAttributes.SetColorMatrix(RemapMatrix)

                Dim curImage As New Bitmap(img.Width, img.Height)
                Using g As Graphics = Graphics.FromImage(curImage)
                    g.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, CurImageAttributes)
                End Using
                Return curImage
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, False)
        End Try

        Return Nothing

    End Function

    Public Function RecolorImage2(img As Image, baseColor As Color, newColor As Color) As Image

        ' Replaces only pixels exactly equal to baseColor, alpha included, with newColor through a
        ' GDI+ remap table and copies all others as they are. iHight holds the width and iWidth
        ' the height, and both are used in that order below.
        Try

            Dim CurColorMap As ColorMap() = New ColorMap(0) {}
            CurColorMap(0) = New ColorMap With {
                .OldColor = baseColor,
                .NewColor = newColor
            }

            Dim CurImageAttributes As ImageAttributes = New ImageAttributes
            CurImageAttributes.SetRemapTable(CurColorMap)

            Dim iHight As Integer = img.Width
            Dim iWidth As Integer = img.Height

            Dim tmpBitmap As New Bitmap(iHight, iWidth)
            Dim hBitmap As IntPtr = tmpBitmap.GetHbitmap()
            Dim curImage = Image.FromHbitmap(hBitmap)
            DeleteObject(hBitmap)
            tmpBitmap.Dispose()

            Using g As Graphics = Graphics.FromImage(curImage)

                g.DrawImage(img, New Rectangle(0, 0, iHight, iWidth), 0, 0, iHight, iWidth, GraphicsUnit.Pixel, CurImageAttributes)

            End Using

            Return curImage

        Catch ex As Exception

            WriteError(ex.StackTrace)

        End Try

        Return Nothing

    End Function

    Friend Function ConvertDateTimeToCulture(ByVal sDateTime As String, ByVal NameInputCulture As String, ByVal NameOutputCulture As String) As String
        'Sample: DateTime to set: 10/1/2014 10:21:15 AM

        Dim inputCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(NameInputCulture)
        ' Parses sDateTime with the input culture, then formats it with DateTime.ToString under
        ' the output culture; that is why the thread culture is switched between the two steps and
        ' the previous culture is restored at the end. NoCurrentDateDefault makes a time-only
        ' string fall on DateTime's minimum date instead of today.
        Dim OutputCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CreateSpecificCulture(NameOutputCulture)
        Dim oldCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = inputCulture

        Try
            Dim dt As DateTime = DateTime.Parse(sDateTime, inputCulture, System.Globalization.DateTimeStyles.NoCurrentDateDefault)
            System.Threading.Thread.CurrentThread.CurrentCulture = OutputCulture

            ConvertDateTimeToCulture = dt.ToString()
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        End Try

    End Function

    ''' <summary>
    ''' Walks the top-level windows in z-order, starting from the first window at the main form's
    ''' level, and activates the first one whose title contains TitleID, returning True. Matching is
    ''' a case-sensitive substring test. Hidden windows are visited too, and untitled ones never
    ''' match.
    ''' </summary>
    Public Function FensterInDenVordergrund(TitleID As String) As Boolean
        Try
            Dim Found As Boolean = False
            Dim WinHandle As Integer 'hWnd als intger 
            WinHandle = GetDesktopWindow()
            Found = GetWindowInfo(WinHandle)
            WinHandle = GetWindow(FrmHaupt.Handle.ToInt32, GW_HWNDFIRST)
            Do
                Found = GetWindowInfo(WinHandle, TitleID)
                If Found Then Return True
                WinHandle = GetWindow(WinHandle, GW_HWNDNEXT)
            Loop Until WinHandle = 0
            Return Found
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Reads the title into a buffer one character longer than its length, then drops that last
    ''' character. A non-empty title containing myWindowID, meaning Split yields more than one part,
    ''' is activated by title through AppActivate: "Report - Part1" with "Part1" splits into two
    ''' parts and matches. A failing AppActivate returns False.
    ''' </summary>
    Private Function GetWindowInfo(ByVal hWnd As Long, Optional ByVal myWindowID As String = "") As Boolean
        Try
            Dim Buffer As String
            Dim MaxLen As Integer
            Dim MyStyle As Integer

            MyStyle = GetWindowLong(hWnd, GWL_STYLE)

            MaxLen = GetWindowTextLength(hWnd) + 1

            Buffer = Space(MaxLen)

            MaxLen = GetWindowText(hWnd, Buffer, MaxLen)

            Buffer = Left(Buffer, Len(Buffer) - 1)

            If Buffer <> "" Then
                If Split(Buffer, myWindowID).Length > 1 Then

                    Try
                        AppActivate(Buffer)
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try

                End If



            End If
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Tries every 500 ms to open sFile exclusively; once that succeeds the file is free and True
    ''' is returned. After 10 failed tries, about 5 s, the user is told and False is returned. A
    ''' missing file counts as free.
    ''' </summary>
    Public Function WaitUntilFileNotInUse(sFile As String) As Boolean

        Try

            Dim counter As Integer = 0
            If File.Exists(sFile) Then

                Dim stillBusy As Boolean = True

                While stillBusy
                    Try
                        Dim f As Integer = FreeFile()
                        FileOpen(f, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(f)
                        stillBusy = False
                    Catch ex As Exception
                        stillBusy = True
                        Thread.Sleep(500)
                        counter += 1

                        If counter = 10 Then
                            MsgBox("The file do you try to open or delete is busy. Make sure, that the file:" _
                                   & vbNewLine & sFile & vbNewLine _
                                   & "can be use, and start the measurement job again!!!", MsgBoxStyle.Information + MsgBoxStyle.SystemModal, "File busy")
                            Return False
                        End If
                    End Try
                End While

                Return True

            Else
                Return True
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Open the file read,write protection
    ''' </summary>
    Public Function FileInUse(sFile As String) As Boolean

        ' True when an exclusive read-write open fails for any reason, missing rights included; a
        ' missing file gives False. The stream is closed right away.
        Dim inUse As Boolean = False

        If File.Exists(sFile) Then
            Try
                Using fs As New FileStream(sFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                End Using
            Catch
                inUse = True
            End Try
        End If

        Return inUse
    End Function

    ''' <summary>
    ''' Returns DarkColor for a bright input and LightColor for a dark one, defaulting to black and
    ''' white when the arguments are left empty.
    ''' </summary>
    Public Function AdjustColor(ColorValue As Color, Optional DarkColor As Color = Nothing, Optional LightColor As Color = Nothing) As Color

        Try

            If DarkColor = Nothing Then DarkColor = Color.Black
            If LightColor = Nothing Then LightColor = Color.White

            Const LUMA_R As Double = 2
            Const LUMA_G As Double = 5
            Const LUMA_B As Double = 1
            Const LUMA_M As Double = 256
            Const LUMA_D As Double = 1024

            ' VB's RGB packs red lowest and blue highest, so after the unpacking below r holds
            ' blue, g twice the red and b five times the green; the test is 2·R + 5·G + B > 1024.
            ' White gives 2040 and yields DarkColor; a grey of 128 gives exactly 1024 and yields
            ' LightColor.
            Dim Value As Integer = RGB(ColorValue.R, ColorValue.G, ColorValue.B)

            Dim r As Long = Int(Value / (LUMA_M * LUMA_M))
            Dim g As Long = Value - r * (LUMA_M * LUMA_M)
            Dim b As Long = Int(g / LUMA_M)
            g = Int(g - b * LUMA_M) * LUMA_R
            b = b * LUMA_G
            r = r * LUMA_B

            If r + g + b > LUMA_D Then

                Return DarkColor

            Else

                Return LightColor

            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Function

    ''' <summary>
    ''' Deletes LastRunFile.dat from the program folder (a fixed installation path when a debugger
    ''' is attached) and from the all-users settings folder. Returns True when a file was deleted
    ''' from the program folder outside the debugger or from the settings folder; the deletion in
    ''' the debugger branch does not count. An exception ends the function with False.
    ''' </summary>
    Public Function DelErKoFile() As Boolean

        Try

            Dim clearResults As Boolean = False

            With APPSetting
                If Debugger.IsAttached Then
                    If IO.File.Exists("C:\Program Files\Contoso\OI\Files\LastRunFile.dat") Then
                        IO.File.Delete("C:\Program Files\Contoso\OI\Files\LastRunFile.dat")
                    End If
                Else
                    If IO.File.Exists(IO.Path.Combine(APPAdresse, "Files\LastRunFile.dat")) Then
                        IO.File.Delete(IO.Path.Combine(APPAdresse, "Files\LastRunFile.dat"))
                        clearResults = True
                    End If
                End If

                If IO.File.Exists(IO.Path.Combine(.FolderAlleUserEinstellungen, "Files\LastRunFile.dat")) Then
                    IO.File.Delete(IO.Path.Combine(.FolderAlleUserEinstellungen, "Files\LastRunFile.dat"))
                    clearResults = True
                End If
            End With

            Return clearResults

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Path of LastRunFile.dat in the result converter folder, given only while
    ''' License.EKLizenzGueltig is True. Otherwise, or on error, an empty string is returned, which
    ''' File.Exists treats as absent.
    ''' </summary>
    Public Function GetErKoFile() As String

        Try

            If License.EKLizenzGueltig Then Return Path.Combine(APPSetting.FolderForErgebnisKonverterInfos, "LastRunFile.dat")

        Catch ex As Exception
        End Try

        Return String.Empty

    End Function

    ''' <summary>
    ''' Moves source to destination and overwrites an existing destination; a missing source does
    ''' nothing. Access errors are shown to the user; others are logged.
    ''' </summary>
    Public Sub MoveFile(source As String, destination As String)

        Dim StrFunctionName As String = (New StackTrace).GetFrame(0).GetMethod().Name

        Try

            If File.Exists(source) Then

                My.Computer.FileSystem.MoveFile(source, destination, True)

            End If

        Catch ex As UnauthorizedAccessException

            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, StrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try


    End Sub

    ''' <summary>
    ''' Builds "Version" plus the product version, adds " BETA" for BetaVersion, and adds "
    ''' (Administrator)" only when both ShowAdminInfo and AppAsAdmin are set.
    ''' </summary>
    Public Function AktuellerTitel(Optional BetaVersion As Boolean = False, Optional ShowAdminInfo As Boolean = False)


        Try
            Dim AdminZusatz As String = String.Empty
            Dim VersionInfo As String = String.Empty

            If AppAsAdmin Then
                AdminZusatz = " (Administrator)"
            End If

            Select Case BetaVersion

                Case True
                    VersionInfo = "Version " & Application.ProductVersion & " BETA"
                Case False
                    VersionInfo = "Version " & Application.ProductVersion
            End Select

            Select Case ShowAdminInfo

                Case True
                    Return VersionInfo & AdminZusatz
                Case False
                    Return VersionInfo
            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return ""

    End Function

    ''' <summary>
    ''' Builds the title from the product name and the minor and build parts of the executable's
    ''' file version; the major part is left out. It then appends " BETA" when
    ''' APPSetting.IsBETAVersion is set, " (Administrator)" when AppAsAdmin is set, and strExtend
    ''' last. Errors fall back to the bare product name.
    ''' </summary>
    Public Function NewTitle(Optional strExtend As String = "") As String

        Try

            Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            Dim strTitle As String = $"{Application.ProductName} {info.FileMinorPart}.{info.FileBuildPart}"

            Dim strAdmin As String = String.Empty

            If AppAsAdmin Then
                strAdmin = " (Administrator)"
            End If

            Select Case APPSetting.IsBETAVersion

                Case True
                    Return $"{strTitle} BETA{strAdmin}{strExtend}"
                Case False
                    Return $"{strTitle}{strAdmin}{strExtend}"
            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return Application.ProductName

    End Function

    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role; under UAC a
    ''' process that is not elevated reports False.
    ''' </summary>
    Public Function IsAdmin() As Boolean

        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent
        Dim principal As WindowsPrincipal = New WindowsPrincipal(identity)

        Return principal.IsInRole(WindowsBuiltInRole.Administrator)

    End Function

    ''' <summary>
    ''' Tries to open the file for reading while denying others read access. An IOException such as
    ''' a sharing violation means it is open and returns True; other exceptions are not caught and
    ''' reach the caller. A missing file gives False.
    ''' </summary>
    Function IsFileOpen(FilePath As String)

        Try

            If System.IO.File.Exists(FilePath) Then
                Dim TestFile As Integer = FreeFile()
                FileOpen(TestFile, FilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockRead)
                FileClose(TestFile)
            End If

            Return False

        Catch ex As System.IO.IOException

            Return True

        End Try

    End Function

    ''' <summary>
    ''' Restores the idle screen: areas released, waiting status in white on the idle background,
    ''' the wait form closed if it has a window, the main form shown, and barcode focus set when
    ''' configured. Errors are ignored.
    ''' </summary>
    Public Sub ResetJob()

        Try

            FrmHaupt.BereicheNachMessungFreigeben()
            FrmHaupt.StatusText.Text = WartenAufMessauftrag

            FrmHaupt.StatusText.BackColor = Color.FromArgb(19, 46, 53)
            FrmHaupt.tooStatus.BackColor = Color.FromArgb(19, 46, 53)
            FrmHaupt.StatusText.ForeColor = Color.White
            FrmHaupt.tooStatus.ForeColor = Color.White

            If FrmWarten?.IsHandleCreated Then FrmWarten.Close()

            FrmHaupt.Visible = True

            SetBarcodeFocusIfNeeded()


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets the protected DoubleBuffered property through reflection, because it cannot be set from
    ''' outside the control's own class.
    ''' </summary>
    Public Sub DoubleBuffered(ByVal c As Control, Optional setting As Boolean = True)
        c.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(c, setting, Nothing)
    End Sub

    ''' <summary>
    ''' Opens "Benutzerhandbuch.pdf" for a German or Deutsch interface language and "User
    ''' Manual.pdf" otherwise, from the .Docs folder beside the executable, with the default handler
    ''' for the file type. Nothing opens when IsFileOpen finds the file locked, and errors such as a
    ''' missing file are ignored.
    ''' </summary>
    Public Sub OpenManual()
        Try

            Dim manualFile As String = String.Empty

            Select Case Lng.CurLanguage.ToUpper

                Case "GERMAN", "DEUTSCH"
                    manualFile = "Benutzerhandbuch.pdf"
                Case Else
                    manualFile = "User Manual.pdf"

            End Select

            Dim Handbuch As String = Path.Combine(Application.StartupPath, ".Docs", manualFile)

            If IsFileOpen(Handbuch) = False Then
                Process.Start(Handbuch)
            End If

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns every descendant control, lazily: first all direct children, then each child's own
    ''' descendants by recursion. A form with panel A holding button B yields A, then B.
    ''' </summary>
    Public Function ListControls(control As Control) As IEnumerable(Of Control)

        Return control.Controls.Cast(Of Control).Concat(control.Controls.Cast(Of Control).SelectMany(New Func(Of Control, IEnumerable(Of Control))(AddressOf ListControls)))

    End Function

    <System.Diagnostics.DebuggerStepThrough>
    Public Sub ShowErrorMessage(ex As Exception, strFile As String, Optional onlyPath As Boolean = True)
        ' Shows ex.Message followed by the text after the last backslash in the stack trace, which
        ' is the file name and line of the last frame that has a path; line breaks become "; ".
        ' strFile heads the text, and with onlyPath its folder is placed above it.
        Dim stackTrace As String = ex.StackTrace.ToString
        Dim StackInfo As String

        If stackTrace.Contains("\") Then
            StackInfo = (" (" & stackTrace.Remove(0, stackTrace.LastIndexOf("\"c) + 1) & ")").Replace(vbCrLf, "")
        Else
            StackInfo = ""
        End If

        Dim ErrorMessage As String = (ex.Message & StackInfo).Replace(vbCrLf, "; ")
        ErrorMessage = $"{strFile & vbCrLf & vbCrLf}{ErrorMessage}"

        If onlyPath Then
            ErrorMessage = $"{IO.Path.GetDirectoryName(strFile) & vbCrLf & vbCrLf}{ErrorMessage}"
        End If

        MessageBox.Show(New Form With {.TopMost = True}, ErrorMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Function Resizes an image by the width.
    ''' </summary>
    ''' <param name="sourceImage">Image (Location) to scale</param>
    ''' <param name="newWidth">The width, we want to result image has to have.</param>
    ''' <returns>Returns an image object.</returns>
    Public Function PicResizeByWidth(ByVal sourceImage As String, ByVal newWidth As Integer) As Image
        ' Loads the image from an in-memory copy of the file, so the file is not locked, and
        ' shrinks it to newWidth while keeping the aspect ratio: 1600×1200 at 400 gives 400×300.
        ' An image already at most newWidth wide comes back unscaled, and a missing path gives
        ' Nothing.
        Dim img As Image = Nothing
        Try

            If String.IsNullOrEmpty(sourceImage) = False AndAlso System.IO.File.Exists(sourceImage) Then
                img = Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(sourceImage)))

                If img.Size.Width > newWidth Then
                    Dim newHeight As Integer = Convert.ToInt32(CDec(newWidth / img.Width) * img.Height) ' use decimal

                    'Return an image, which has the specified new width.
                    Dim resized As New Bitmap(img, newWidth, newHeight)
                    img.Dispose()
                    Return resized

                End If
            End If
        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return img
    End Function

    ''' <summary>
    ''' Change picturesize.
    ''' </summary>
    Public Function ResizeImage(image As Image, size As Size) As Image

        ' Scales the image to fit inside size, keeping the aspect ratio, by the smaller of the two
        ' factors: 800×600 into 200×200 uses 0.25 and gives 200×150. Images smaller than size are
        ' enlarged. Converting width × factor to Integer rounds.
        Dim width As Integer = image.Width
        Dim height As Integer = image.Height

        Dim widthFactor As Single = size.Width / width
        Dim heightFactor As Single = size.Height / height

        Dim scaleFactor As Single = If(heightFactor < widthFactor, heightFactor, widthFactor)

        Dim newWidth As Integer = width * scaleFactor
        Dim newHeight As Integer = height * scaleFactor

        Dim newImage As Image = New Bitmap(newWidth, newHeight)
        Using g As Graphics = Graphics.FromImage(newImage)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(image, 0, 0, newWidth, newHeight)
        End Using

        Return newImage

    End Function
    ''' <summary>
    ''' Fügt QuickInfos einem Steuerelement hinzu.
    ''' </summary>
    ''' <param name="ctr">Steuerelement dem die QuickInfo hinzugefügt werden soll.</param>
    ''' <param name="txt">QuickInfo Text</param>
    Public Sub AddToolTip(ctr As Control, txt As String)

        ' A tooltip is created only when the shared Tool_Tip is Nothing or inactive; while an
        ' active one exists it is reused, and this control is added to it. Tag keeps the first txt,
        ' and OwnerDraw hands painting to ToolTip_Draw.
        Try

            If Tool_Tip Is Nothing OrElse Tool_Tip.Active = False Then

                Tool_Tip = New ToolTip With {
                        .AutoPopDelay = 10000,
                        .InitialDelay = 50,
                        .ReshowDelay = 10,
                        .OwnerDraw = True,
                        .ShowAlways = True,
                        .UseAnimation = True,
                        .IsBalloon = False,
                        .Tag = txt
                    }

                AddHandler Tool_Tip.Draw, AddressOf ToolTip_Draw
                AddHandler Tool_Tip.Popup, AddressOf ToolTip_Popup

            End If

            Tool_Tip.SetToolTip(ctr, txt)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try


    End Sub

    ''' <summary>
    ''' Paints the owner-drawn tooltip. Colors are set on the ToolTip before DrawBackground, which
    ''' fills with its BackColor, and the text is drawn in white at 14.25 pt. For a grid, cell
    ''' tooltips are switched on.
    ''' </summary>
    Public Sub ToolTip_Draw(sender As Object, e As DrawToolTipEventArgs)

        Dim ToolTp As ToolTip = CType(sender, ToolTip)

        ToolTp.ForeColor = Color.White
        ToolTp.BackColor = Color.FromArgb(0, 151, 186)

        e.DrawBackground()
        e.DrawBorder()

        Using CurFont As New Font("Open Sans", 14.25)
            e.Graphics.DrawString(e.ToolTipText, CurFont, Brushes.White, e.Bounds)
        End Using

        If TypeOf e.AssociatedControl Is DataGridView Then

            With CType(e.AssociatedControl, DataGridView)

                .ShowCellToolTips = True

            End With

        End If

    End Sub

    ''' <summary>
    ''' Sizes the box from the control's own tooltip text with the same font ToolTip_Draw uses, so
    ''' the drawn text fits.
    ''' </summary>
    Public Sub ToolTip_Popup(sender As Object, e As PopupEventArgs)

        Dim ToolTp As ToolTip = CType(sender, ToolTip)
        Using CurFont As New Font("Open Sans", 14.25)
            e.ToolTipSize = TextRenderer.MeasureText(ToolTp.GetToolTip(e.AssociatedControl), CurFont)
        End Using

    End Sub

    ''' <summary>
    ''' Closes the context form and, when APPSetting.AufBarCodeFokusSetzen is set, focuses the
    ''' barcode start box; errors are ignored.
    ''' </summary>
    Public Sub SetBarcodeFocusIfNeeded()

        Try

            CloseForm(FrmContext)

            If APPSetting.AufBarCodeFokusSetzen Then FrmHaupt.tbxBarkodeStart.Focus()

        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Marks the loaded list of the given grid as changed, clears its file name, then refreshes the
    ''' title. Grids are matched by reference, and any other grid leaves everything, title included,
    ''' untouched. The multiple-run job grid only clears its name and sets no change flag.
    ''' </summary>
    Public Sub ResetLoadedList(dgv As DataGridView)

        Try

            Select Case True

                Case dgv Is FrmHaupt.dgvMessauftragEinzell

                    GeladeneListeGeaendert = True
                    APPSetting.GeladeneListe.Einzellauf = ""

                Case dgv Is FrmHaupt.dgvMessauftragListen

                    GeladeneListeListeGeaendert = True
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = ""

                Case dgv Is FrmHaupt.dgvMessauftragMehrfachlauf

                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = ""

                Case dgv Is FrmHaupt.dgvMessauftragListenPalettenlauf

                    GeladenePalettenlaufProgrammListeGeaendert = True
                    APPSetting.GeladeneListe.Palettenlauf = ""

                Case Else

                    Exit Sub

            End Select

            FrmHaupt.SchowTitle()

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    '''  Gets the dropdown boxes optimal with.
    ''' </summary>
    Public Function DropDownWidth(ByVal cb As ComboBox) As Integer

        ' Returns the widest item text in pixels in the box's font, measured with TextRenderer; no
        ' items gives 0, and an error does as well.
        Try

            Dim maxWidth As Integer = 0
            Dim temp As Integer = 0
            For Each item In cb.Items
                temp = 0
                temp = TextRenderer.MeasureText(item.ToString, cb.Font).Width
                If temp > maxWidth Then
                    maxWidth = temp
                End If
            Next

            Return maxWidth

        Catch

        End Try

    End Function

    ''' <summary>
    ''' "True" or "false" in any case, with surrounding spaces, parse as such; anything else,
    ''' Nothing included, gives False.
    ''' </summary>
    Function StringToBoolean(ByVal s As String) As Boolean
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then
            Return Convert.ToBoolean(s)
        End If
        Return False
    End Function


#Region "XML Bearbeiten"

    ''' <summary>
    '''  Bearbeitet Eigenschaften von XML Dateien
    ''' </summary>
    Public Sub XmlChangeValue(ByVal xmlFile As String, ByVal xRoot As String, ByVal xElem As String, ByVal xElemValue As String)

        ' Sets the text of element xElem under section xRoot of the root and saves the file. A
        ' missing section is created together with the element; a missing element is first added
        ' empty. The write goes to the first element named xElem in that section. Nothing as the
        ' value is written as "0".
        Dim StrFunctionName As String = (New StackTrace).GetFrame(0).GetMethod().Name

        Try

            Dim doc As XDocument = New XDocument
            doc = XDocument.Load(xmlFile)
            Dim ICAFRoot As XElement = doc.Root.Element(xRoot)

            If xElemValue Is Nothing Then xElemValue = 0
            Select Case ICAFRoot Is Nothing

                Case True

                    Dim ICAFNode As New XElement(xRoot, New XElement(xElem, xElemValue))
                    doc.Root.Add(ICAFNode)
                    doc.Save(xmlFile)

                Case False

                    ' Value of an empty element sequence is Nothing, which is how a missing
                    ' element is detected here.
                    Select Case ICAFRoot.Elements(xElem).Value Is Nothing

                        Case True

                            Dim ICAFElement As New XElement(xElem)
                            ICAFRoot.Add(ICAFElement)

                    End Select

                    ICAFRoot.Elements(xElem).Value = xElemValue
                    doc.Save(xmlFile)

            End Select

        Catch ex As UnauthorizedAccessException

            MessageBox.Show(New Form With {.TopMost = True}, ex.Message, StrFunctionName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Fills the search box with language texts 6, 7 and 8 and selects the one for
    ''' APPSetting.ProgrammeFilternNach: 2, 3 and 4 map in that order, and anything else falls back
    ''' to text 6. The handler is detached meanwhile, so filling and selecting neither write the
    ''' setting back nor clear the filter.
    ''' </summary>
    Public Sub SetSearchSource(cb As CustControl.CustomComboBox)

        Try

            RemoveHandler cb.SelectedIndexChanged, AddressOf CbSearchBy_SelectedIndexChanged

            cb.DataSource = New BindingSource(New String() {Lng.Registerkarten(6), Lng.Registerkarten(7), Lng.Registerkarten(8)}, Nothing)

            Select Case APPSetting.ProgrammeFilternNach

                Case 2

                    cb.Text = Lng.Registerkarten(6)

                Case 3

                    cb.Text = Lng.Registerkarten(7)

                Case 4

                    cb.Text = Lng.Registerkarten(8)

                Case Else
                    cb.Text = Lng.Registerkarten(6)

            End Select

            AddHandler cb.SelectedIndexChanged, AddressOf CbSearchBy_SelectedIndexChanged

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

    ''' <summary>
    ''' Reverse of SetSearchSource's mapping: text 6 gives 2, 7 gives 3, 8 gives 4 and anything else
    ''' 2. The program filter text is cleared first.
    ''' </summary>
    Public Sub CbSearchBy_SelectedIndexChanged(sender As Object, e As EventArgs)

        Try

            Dim curCb As CustControl.CustomComboBox = CType(sender, CustControl.CustomComboBox)

            FrmHaupt.tbx_PPFilter.Text = ""

            Select Case curCb.Text

                Case Lng.Registerkarten(6)

                    APPSetting.ProgrammeFilternNach = 2

                Case Lng.Registerkarten(7)

                    APPSetting.ProgrammeFilternNach = 3

                Case Lng.Registerkarten(8)

                    APPSetting.ProgrammeFilternNach = 4

                Case Else

                    APPSetting.ProgrammeFilternNach = 2

            End Select

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

    End Sub

#Region "Devexpress"

    ''' <summary>
    ''' Gets the files from directory seaech path and ext, if subfolders search in
    ''' all directories inside given directory.
    ''' </summary>
    Public Function GetFilesByExtension(ByVal sPath As String, ByVal ext As String, ByVal sOption As System.IO.SearchOption) As System.Collections.Generic.IEnumerable(Of String)

        Try

            ' The exact extension check is needed because a pattern such as "*.xls" also matches
            ' ".xlsx" in Windows file search; the comparison ignores case. The result is lazy, so
            ' errors during iteration reach the caller, while an error in the initial call returns
            ' Nothing.
            Return System.IO.Directory.EnumerateFiles(sPath, "*" & ext, sOption).Where(Function(x) String.Equals(System.IO.Path.GetExtension(x), ext, StringComparison.InvariantCultureIgnoreCase))

        Catch

        End Try

    End Function

#End Region

    ''' <summary>
    ''' Reads a public instance Boolean property of cls by name, ignoring case; a missing property,
    ''' another type or any error gives False.
    ''' </summary>
    Public Function PropertyAnswer(cls As Object, propName As String) As Boolean

        Try

            Dim pi As System.Reflection.PropertyInfo = cls.GetType().GetProperty(propName, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.IgnoreCase)
            If pi IsNot Nothing Then
                If pi?.PropertyType Is GetType(Boolean) Then
                    Return CBool(pi.GetValue(cls))
                End If
            End If

        Catch
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Same lookup as PropertyAnswer, with arguments passed as index values for an indexed
    ''' property. A missing or non-Boolean property gives False.
    ''' </summary>
    Public Function DllSendsAbort(cls As Object, propName As String, Optional arguments As Object() = Nothing) As Boolean

        Try

            Dim pi As System.Reflection.PropertyInfo = cls.GetType().GetProperty(propName, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.IgnoreCase)
            If pi?.PropertyType Is GetType(Boolean) Then
                Return CBool(pi.GetValue(cls, arguments))
            End If

        Catch ex As Exception

            If Debugger.IsAttached Then Debugger.Break()
        End Try

        Return False

    End Function

    ''' <summary>
    '''    Funktion liefert den absolute Pfad zum Bild, das der aktuellen Routine zugeordnet ist.
    ''' </summary>
    Public Function ImageFileRoutineBased(routine As String) As String
        ' Finds an image in the routine's folder with the same base name, ignoring case in name
        ' and extension: "Part1.PRG" finds "part1.png". With several matches, the first in
        ' directory enumeration order wins; with none, Nothing is returned.
        Dim imageFile As String = Nothing

        Try
            If Not String.IsNullOrWhiteSpace(routine) Then
                Dim allowedFormat() = {".PNG", ".JPG", ".JPEG", ".BMP", ".GIF", ".TIFF", ".ICO"}
                Dim routineFolder = Path.GetDirectoryName(routine)
                Dim strComparison = Path.GetFileNameWithoutExtension(routine)
                imageFile = Directory.EnumerateFiles(routineFolder).Where(Function(x) allowedFormat.Contains(Path.GetExtension(x).ToUpper) AndAlso String.Equals(Path.GetFileNameWithoutExtension(x), strComparison, StringComparison.InvariantCultureIgnoreCase)).Select(Function(x) x).FirstOrDefault()
            End If

        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return imageFile

    End Function

    ''' <summary>
    ''' Deletes every file and every subfolder with its contents in tempPath, keeping the folder
    ''' itself, and returns True when the folder is empty afterwards. A missing folder or an error
    ''' returns False.
    ''' </summary>
    Public Function RemoveAllTempData(tempPath As String) As Boolean

        Try
            If Directory.Exists(tempPath) Then
                '' Remove all Pallet TempData
                For Each tmpFile In Directory.EnumerateFiles(tempPath)
                    File.Delete(tmpFile)
                Next
                For Each tmpDir As String In Directory.EnumerateDirectories(tempPath)
                    Directory.Delete(tmpDir, True)
                Next
                Return Directory.EnumerateFiles(tempPath).Count = 0 AndAlso Directory.EnumerateDirectories(tempPath).Count = 0
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message, True)
        Catch ex As Exception
            WriteError(ex.StackTrace, True)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Copies the decoded image into a new Bitmap before the stream closes, so the result stays
    ''' usable and the file is not held open. A missing file or Nothing gives Nothing.
    ''' </summary>
    Public Function GetImageFromFile(imgFile As String) As Image
        Try
            If imgFile IsNot Nothing AndAlso File.Exists(imgFile) Then
                Dim img As Image = Nothing
                Using fs As New FileStream(imgFile, FileMode.Open, FileAccess.Read), srcImg As Image = Image.FromStream(fs)
                    img = New Bitmap(srcImg)
                End Using
                Return img
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True)

        End Try
        Return Nothing
    End Function

    Public Function ProcesseGeschlossen(ProzesID As String) As Boolean
        Try
            Dim PrzID() As Process = Process.GetProcessesByName(ProzesID)
            ' GetProcessesByName expects the name without ".exe". Kill only requests termination
            ' and does not wait for it. Failures for single processes are ignored, so True does
            ' not mean all are gone.
            For Each prc In PrzID
                Try
                    prc.Kill()
                Catch
                End Try
            Next
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function
End Module
