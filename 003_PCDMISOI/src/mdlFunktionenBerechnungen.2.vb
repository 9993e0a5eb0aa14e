' Collects the shared helper routines behind the main form of the measuring front end. They number
' pallet clamping places in a serpentine, draw on and recolor images, attach to, start and close
' the PCDLRN automation server, read job .val and .cfg files into module-wide arrays, and bring
' windows to the front through user32 calls. Nearly every routine reads or writes shared state
' rather than returning it, chiefly APPSetting, the PCD object set and the default FrmHaupt
' instance, so later calls pick up what earlier ones stored. RunningPCDMIS or StartPcd has to fill
' PCD.App before ProgrammOffenPrueffen, CloseAllPartPrograms or
' LaufTypUndBarcodeStringVariableschreiben can reach part programs, and
' VariablenUndEinstellungenEinfachlauf reads a .val file before its .cfg. Most routines catch
' their own exceptions, either passing the stack trace to WriteError or dropping it, and then
' return a fallback value.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Security.Principal
Imports Engine
Imports Engine_PCDLRN
Imports PCDMIS_OI.CustControl
Imports Microsoft.Win32
Imports PCDMIS_OI.mdlAddOnsAccessPoints

Module mdlFunktionenBerechnungen

#Region "Declarations"

    Public LicenseValid As Engine_PCDLRN.License.LicenseInfos
    ''' <summary>
    ''' Running place counter used only by CurMeasurePlaceRowCol; it is reset to zero at the start
    ''' of each call, so it carries nothing from one call to the next.
    ''' </summary>
    Private curPlace As Integer

    ''' <summary>
    ''' Chooses which .val file VariablenUndEinstellungenEinfachlauf reads in a Mehrfachlauf:
    ''' "Anlegen" takes the file beside the source program, "Uebernehmen" the per-run copy, and any
    ''' other value reads no .val file at all.
    ''' </summary>
    Public LesenUm As String

    ''' <summary>
    ''' GetWindow commands: the first returns the topmost window at the same z-order level as the
    ''' given one, the second the next window below it; FensterInDenVordergrund walks the z-order
    ''' with them until GetWindow returns 0.
    ''' </summary>
    Private Const GW_HWNDFIRST = 0
    Private Const GW_HWNDNEXT = 2

    ''' <summary>
    ''' GetWindowLong index for the window style, plus the two style bits that GetWindowInfo masks
    ''' out of it.
    ''' </summary>
    Private Const GWL_STYLE = (-16)
    Private Const WS_VISIBLE = &H10000000
    Private Const WS_BORDER = &H800000

    ''' <summary>
    ''' ANSI (A-suffixed) user32 entry points taking 32-bit handles, plus gdi32 DeleteObject, which
    ''' RecolorImage2 uses to free the HBITMAP it creates.
    ''' </summary>
    Private Declare Function GetDesktopWindow Lib "user32" Alias "GetDesktopWindow" () As Int32
    Private Declare Function GetWindow Lib "user32" Alias "GetWindow" (ByVal hWnd As Int32, ByVal wCmd As Int32) As Int32
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Int32, ByVal wIndx As Int32) As Int32
    Private Declare Function GetWindowTextLength Lib "user32" Alias "GetWindowTextLengthA" (ByVal hWnd As Int32) As Int32
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hWnd As Int32, ByVal lpString As String, ByVal cch As Int32) As Int32
    Private Declare Function DeleteObject Lib "gdi32" Alias "DeleteObject" (ByVal hObject As IntPtr) As Boolean

#End Region

#Region "Standards"

#Region "Übertragen der Varaiabeln"

    ''' <summary>
    ''' Brings the window whose title equals cutTitel to the front: FindWindow with a null class
    ''' matches on the title alone, OpenIcon restores the window if it is minimized, and
    ''' SetForegroundWindow activates it. The untyped parameter is converted to String on
    ''' assignment.
    ''' </summary>
    Public Sub AktiviereFenster(cutTitel)
        Dim WinID As Integer
        Dim MyStr, cutTitelStr As String

        MyStr = Nothing
        cutTitelStr = cutTitel
        WinID = FindWindow(MyStr, cutTitelStr)
        OpenIcon(WinID)
        SetForegroundWindow(WinID)
    End Sub

    ''' <summary>
    ''' Turns a 1-based place number into grid coordinates in a serpentine, using the row and column
    ''' counts from ForTestReleasedList.ini: the last row runs left to right, the row above right to
    ''' left, and so on. With RowCount 2 and ColumnCount 3, places 1 to 3 give (1,0), (1,1), (1,2)
    ''' and places 4 to 6 give (0,2), (0,1), (0,0). This is the same order CurClamping produces from
    ''' the form's text boxes.
    ''' </summary>
    Public Function CurMeasurePlaceRowCol(PlaceNumber As Integer) As RowCol
        Try
            Dim curReturn As String
            Dim i, iRowCount, iColCount, RowU, ColU As Integer

            Dim Loc As New RowCol

            curPlace = 0

            ' Both counts default to 1 when their keys are missing; a value that CInt cannot
            ' convert throws and is reported through WriteError.
            iRowCount = CInt(IniRead("Settings", "RowCount", CStr(1), APPSetting.FolderAlleUserEinstellungen + "ForTestReleasedList.ini"))
            iColCount = CInt(IniRead("Settings", "ColumnCount", CStr(1), APPSetting.FolderAlleUserEinstellungen + "ForTestReleasedList.ini"))

            curReturn = "Plus"

            ' ColU starts one before the first column, so the first increment lands on column 0.
            ' After each row it is set one past the far end, or back to -1, so the first step in
            ' the new direction lands on the edge column again.
            ColU = -1
            For RowU = iRowCount - 1 To 0 Step -1
                For i = 0 To iColCount - 1
                    curPlace += 1
                    Select Case curReturn
                        Case "Plus"
                            ColU = ColU + 1
                        Case "Minus"
                            ColU = ColU - 1
                    End Select
                    If PlaceNumber = curPlace Then
                        Loc.Row = RowU
                        Loc.Col = ColU
                        Return Loc   ' we found the goal!
                    End If
                Next
                ' Flipping the direction at the end of every row is what turns the walk into a
                ' serpentine instead of restarting each row at column 0.
                Select Case curReturn
                    Case "Plus"
                        curReturn = "Minus"
                        ColU = iColCount
                    Case "Minus"
                        curReturn = "Plus"
                        ColU = -1
                End Select
            Next
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function

#End Region

#Region "Bilder und Abmessungen"

    ''' <summary>
    ''' Returns True when the picture file is under 500 kB or does not exist, so only an existing
    ''' oversize file is rejected, after InfoBildZuGross has informed the user. Errors also end in
    ''' True.
    ''' </summary>
    Public Function GroesseNichtUeberschritten(BildFile As String) As Boolean
        Try
            If File.Exists(BildFile) Then
                Dim Info As System.IO.FileInfo = New System.IO.FileInfo(BildFile)
                ' Integer division truncates before the value becomes Double: 614,399 bytes gives
                ' 599 and a rejection, while 511,999 bytes gives 499 and is accepted.
                Dim usablefilesize As Double = Info.Length \ 1024 ' 1 KB = 1024
                ' in kB
                If usablefilesize < 500 Then
                    Return True
                Else
                    InfoBildZuGross()
                    Return False
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return True
    End Function

#End Region

#Region "Write clampnumber to image"

    ''' <summary>
    ''' Stamps the clamping number of the cell at iRow/iCol onto that cell's picture. With copyImage
    ''' True the cell's current bitmap is stamped; otherwise curImage is stamped when it is given.
    ''' Any exception is swallowed and leaves the cell unchanged.
    ''' </summary>
    Public Sub WriteClampNum(ByVal dgv As DataGridView, ByVal iRow As Integer, ByVal iCol As Integer, Optional ByVal copyImage As Boolean = False, Optional curImage As Image = Nothing)
        Try
            Dim ClampNumber As String = CurClamping(iRow, iCol).ToString
            Dim dgicValue As DataGridViewImageCell = TryCast(dgv.Item(iCol, iRow), DataGridViewImageCell) ' Typecast cell(not value)

            If dgicValue IsNot Nothing Then
                Select Case copyImage
                    Case True
                        If dgicValue IsNot Nothing Then
                            If dgicValue.Value IsNot Nothing Then
                                Dim ms As New MemoryStream
                                Dim bmpImg As Bitmap = TryCast(dgicValue.Value, Bitmap)
                                ' The cell bitmap is written to a PNG stream and a fresh Image is
                                ' read back from it; TextOnImage then draws on a copy of that
                                ' image, and the copy becomes the new cell value.
                                bmpImg.Save(ms, Drawing.Imaging.ImageFormat.Png)
                                dgicValue.Value = TextOnImage(Image.FromStream(ms), ClampNumber)
                            End If
                        End If
                    Case False
                        If curImage IsNot Nothing Then dgicValue.Value = TextOnImage(curImage, ClampNumber)
                End Select
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Computes the serpentine number of clamping place (iRow, iCol) from the places per row in
    ''' tbx_SpannplatzRichtungAnzahlDerVersaetze and the row count in
    ''' tbx_ReihenRichtungAnzahlDerVersaetze. Counting starts at row curY-1, which always runs left
    ''' to right, and the direction alternates on each following row. With 3 places and 2 rows, row
    ''' 1 gives 1, 2, 3 for columns 0 to 2, and row 0 gives 4, 5, 6 for columns 2, 1, 0.
    ''' </summary>
    Public Function CurClamping(iRow As Integer, iCol As Integer) As Integer
        Try
            Dim Anzahl As Integer = 0
            Dim curLauf, Reihen As Integer
            Dim curX, curY As Integer
            curX = CInt(FrmHaupt.tbx_SpannplatzRichtungAnzahlDerVersaetze.Text)
            curY = CInt(FrmHaupt.tbx_ReihenRichtungAnzahlDerVersaetze.Text)
            ' The parity of the row count decides which row indexes run ascending. With an even
            ' count the odd rows ascend, with an odd count the even rows do, so the starting row
            ' curY-1 ascends in both cases.
            For Reihen = curY - 1 To 0 Step -1
                If curY Mod 2 = 0 Then
                    If Reihen Mod 2 = 0 Then
                        For curLauf = curX - 1 To 0 Step -1
                            Anzahl += 1
                            If Reihen = iRow AndAlso curLauf = iCol Then Return Anzahl
                        Next curLauf
                    Else
                        For curLauf = 0 To curX - 1
                            Anzahl += 1
                            If Reihen = iRow AndAlso curLauf = iCol Then Return Anzahl
                        Next curLauf
                    End If
                Else
                    If Reihen Mod 2 = 0 Then
                        For curLauf = 0 To curX - 1
                            Anzahl += 1
                            If Reihen = iRow AndAlso curLauf = iCol Then Return Anzahl
                        Next curLauf
                    Else
                        For curLauf = curX - 1 To 0 Step -1
                            Anzahl += 1
                            If Reihen = iRow AndAlso curLauf = iCol Then Return Anzahl
                        Next curLauf
                    End If
                End If
            Next Reihen
        Catch ex As Exception
        End Try
        ' Reached when the position lies outside the grid or a text box holds no integer; the
        ' caller then sees place 1.
        Return 1
    End Function

    ''' <summary>
    ''' Returns a copy of curBmp with txt drawn in white at the top-left corner, in a pixel font
    ''' size taken from APPSetting.ClampingNumSize. On any error the original image is returned
    ''' unchanged.
    ''' </summary>
    Public Function TextOnImage(curBmp As Image, txt As String) As Image
        Try
            Dim Pinsel As New SolidBrush(Color.White)
            Dim Groesse As Double = 52
            ' Only sizes from 32 to 160 pixels are used as set, and anything outside falls back to
            ' 52: a setting of 20 gives 52, a setting of 100 gives 100.
            Select Case APPSetting.ClampingNumSize
                Case Is < 32
                    Groesse = 52
                Case Is > 160
                    Groesse = 52
                Case Else
                    Groesse = APPSetting.ClampingNumSize
            End Select

            Dim CharPosition As Point
            CharPosition.X = 0
            CharPosition.Y = 0

            Dim MyFont As New Font("Open Sans", CInt(Groesse), FontStyle.Regular, GraphicsUnit.Pixel)

            ' Drawing on a new Bitmap built from curBmp leaves the caller's image untouched. The
            ' font and brush are disposed after the Graphics block.
            Dim DestBitmap As New Bitmap(curBmp)
            Using gr As Graphics = Graphics.FromImage(DestBitmap)
                gr.DrawString(txt, MyFont, Pinsel, CharPosition)
            End Using
            MyFont.Dispose()
            Pinsel.Dispose()
            Return DestBitmap
        Catch ex As Exception
        End Try
        Return curBmp
    End Function

#End Region

#Region "Daten aus Eingaben lesen oder Eingabe kontrolieren / formatieren"

    ''' <summary>
    ''' Returns a new bitmap whose channels are shifted by the given offsets through a ColorMatrix.
    ''' Each offset is a fraction of full scale, so adj_red 0.2 adds about 51 to every red value,
    ''' with results held at 255. Red, green or blue offsets outside -1..1 are treated as 0, while
    ''' alpha is passed on without a check. A Nothing input returns Nothing, and errors are logged
    ''' and also return Nothing.
    ''' </summary>
    Public Function BildMitGeaenderteFarbe(bmp_in As Bitmap,
                                           Optional ByVal adj_alpha As Single = 0,
                                           Optional ByVal adj_red As Single = 0,
                                           Optional ByVal adj_green As Single = 0,
                                           Optional ByVal adj_blue As Single = 0,
                                           Optional ByVal Version As Integer = 1) As Bitmap
        Try
            If IsNothing(bmp_in) Then
                Return Nothing
            End If
            If (Math.Abs(adj_red) > 1) Then
                adj_red = 0
            End If
            If (Math.Abs(adj_green) > 1) Then
                adj_green = 0
            End If
            If (Math.Abs(adj_blue) > 1) Then
                adj_blue = 0
            End If

            ' Make the ColorMatrix.
            Dim matrixValues(0)() As Single
            ' Color_Matrix replaces matrixValues with a 5x5 matrix through its ByRef parameter, so
            ' the one-row array declared above only serves as a placeholder.
            Color_Matrix(adj_alpha, adj_red, adj_green, adj_blue, matrixValues)

            ' Make the ImageAttributes.
            Dim attributes As New Imaging.ImageAttributes

            ' Associate the ColorMatrix with the ImageAttributes.
            Dim color_mat As New Imaging.ColorMatrix(matrixValues)
            attributes.SetColorMatrix(color_mat, _
                Imaging.ColorMatrixFlag.Default, _
                Imaging.ColorAdjustType.Bitmap)

            ' Draw the result onto a new Bitmap.
            Dim bmp_out As New Bitmap(bmp_in)
            ' The output starts as a copy of the input, and the input is then redrawn over the
            ' whole rectangle at the same size through the attributes.
            Dim gr_out As Graphics = Graphics.FromImage(bmp_out)
            Dim rect As Rectangle = New Rectangle(0, 0, bmp_out.Width, bmp_out.Height)
            gr_out.DrawImage(bmp_in, rect, 0, 0, bmp_in.Width, bmp_in.Height, GraphicsUnit.Pixel, attributes)
            ' Clean up.
            gr_out.Dispose()
            attributes.Dispose()

            ' Display the result.
            Return bmp_out
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a 5x5 identity matrix and puts the offsets in the fifth row, which GDI+ adds to each
    ''' pixel after the multiplication. Because the columns are in the order red, green, blue,
    ''' alpha, adj_alpha lands in column 3 even though it comes first in the argument list.
    ''' </summary>
    Private Sub Color_Matrix(ByVal adj_alpha As Single, ByVal adj_red As Single, ByVal adj_green As Single, ByVal adj_blue As Single, ByRef cm As Single()())
        Try
            Dim i As Integer
            ReDim cm(4)
            For i = 0 To 4
                cm(i) = New Single(4) {}
            Next i

            For i = 0 To 4
                cm(i)(i) = 1.0F
            Next i

            cm(4)(0) = adj_red
            cm(4)(1) = adj_green
            cm(4)(2) = adj_blue
            cm(4)(3) = adj_alpha
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "Berechnunen für bestimmte Formulare/Steuerelemente"

#Region "Frmhaupt PAN Palettenlauf"

    ''' <summary>
    ''' Enables or disables the pallet-run parameter controls. When
    ''' APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren is set, all listed controls
    ''' are disabled whatever Parameter says; otherwise most of them follow Parameter. The pallet
    ''' configuration button then always gets the image that matches its final enabled state.
    ''' </summary>
    Public Sub EingabemoeglichkeitParameterPalettenlauf(Parameter As Boolean)
        Try
            With FrmHaupt
                'Prüfen ob die Einstellungen bearbeitet werden sollen.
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
                        ' The external alignment list is only changed while the program-settings
                        ' view is selected; in other views it keeps its current state.
                        If .rbtAnsichtProgrammeinstellungen.Checked Then .cbx_ListeDerExtAusrichtungen.Enabled = Parameter
                        ' The pallet button does not follow Parameter. It is enabled once a
                        ' program is selected, judged by the label text being longer than 3
                        ' characters.
                        .butConfigPallet.Enabled = (.lbl_AusgewaehltesProgramm.Text.Length > 3)
                        .PanStartOffsets.Enabled = Parameter
                        .tbx_SpannplatzRichtungAnzahlDerVersaetze.Enabled = Parameter
                        .tbx_SpannplatzRichtungOffset.Enabled = Parameter
                        .tbx_ReihenRichtungAnzahlDerVersaetze.Enabled = Parameter
                        .tbx_ReihenRichtungOffset.Enabled = Parameter
                        .PbSelectAllPlaces.Enabled = Parameter
                        .PbDeselectAllPlaces.Enabled = Parameter
                End Select
                Select Case .butConfigPallet.Enabled
                    Case True
                        .butConfigPallet.BackgroundImage = My.Resources.PalletOn
                    Case Else
                        .butConfigPallet.BackgroundImage = My.Resources.PalletOff
                End Select
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#End Region

#Region "Anwendungen und Prozesse"

    Public Sub UserUndRechnerLesen()
        Try
            Dim winPrincipal As WindowsPrincipal = New WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
            RechnerName = Split(winPrincipal.Identity.Name, "\")(0)
            BenutzerName = Split(winPrincipal.Identity.Name, "\")(1)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Right-pads EingangsdatenValue with spaces to ValueLange characters, so "AB" with 5 gives "AB
    ''' ". A longer input comes back unchanged because the loop then has no iterations. A Nothing
    ''' input throws on .Length and yields "".
    ''' </summary>
    Public Function StringErgaenzen(EingangsdatenValue As String, ValueLange As Integer) As String
        Try
            Dim iVar As String = EingangsdatenValue
            For i As Integer = 1 To ValueLange - iVar.Length
                iVar = iVar + " "
            Next
            Return iVar
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Finds the window whose title equals curProcess, restores it and brings it to the front, then
    ''' calls AppActivate with the same title as a second attempt. A failure of AppActivate is
    ''' ignored, so the first attempt still stands.
    ''' </summary>
    Public Sub AufProcessFocusSetzen(curProcess As String)
        Try
            Dim WinID As Long
            Dim MyStr As String = Nothing

            WinID = FindWindow(MyStr, curProcess)
            OpenIcon(WinID)
            SetForegroundWindow(WinID)

            Try
                AppActivate(curProcess)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Expects curProcess to hold a numeric window handle rather than a name. CLng converts it, so
    ''' text that is not a number throws and is logged before anything is restored.
    ''' </summary>
    Public Sub AufPCDProcessFocusSetzen(curProcess As String)
        Try
            Dim WinID As Long

            WinID = CLng(curProcess)
            OpenIcon(WinID)
            Try
                SetForegroundWindow(WinID)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub


#End Region

#Region "Hilfsfunktionen für die GUI"

    ''' <summary>
    ''' Meant to run after each keystroke in a text control that is passed late-bound. Only the last
    ''' character is checked: a German umlaut or sharp s is expanded to its two-letter form, and an
    ''' accented e becomes a plain e. Afterwards the caret moves to the end and the control gets the
    ''' focus.
    ''' </summary>
    Public Sub PruefenAufSonderzeichen(e As Object)
        Try
            Dim len As Integer = e.Text.ToString.Length

            Select Case Right(e.Text.ToString, 1)
                Case "ä"
                    ' Up to 49 characters the two-letter form is used, so "Tür" typed letter by
                    ' letter becomes "Tuer". From 50 characters on only the base letter is kept,
                    ' so a 50-character text ending in "ä" stays at 50 characters.
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "a"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "ae"
                    End If
                Case "Ä"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "A"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "Ae"
                    End If
                Case "è"
                    e.Text = Left(e.Text.ToString, len - 1) & "e"
                Case "È"
                    e.Text = Left(e.Text.ToString, len - 1) & "E"
                Case "é"
                    e.Text = Left(e.Text.ToString, len - 1) & "e"
                Case "É"
                    e.Text = Left(e.Text.ToString, len - 1) & "E"
                Case "ö"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "o"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "oe"
                    End If
                Case "Ö"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "O"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "Oe"
                    End If

                Case "ü"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "u"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "ue"
                    End If
                Case "Ü"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "U"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "Ue"
                    End If
                Case "ß"
                    If len > 49 Then
                        e.Text = Left(e.Text.ToString, len - 1) & "s"
                    Else
                        e.Text = Left(e.Text.ToString, len - 1) & "ss"
                    End If
            End Select

            ' Setting SelectionStart to the text length puts the caret after the replacement, so
            ' typing continues at the end.
            e.SelectionStart = e.Text.Length
            e.Focus()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Colors the main menu strip and its top-level items by Freigabe, with one fixed color when
    ''' released and another otherwise; the barcode-reading item keeps its own color. On Error
    ''' Resume Next lets the loop continue past any item that fails.
    ''' </summary>
    Public Sub MenuLeisteCollor()
        On Error Resume Next
        Dim curColor As Color
        Select Case Freigabe
            Case True
                curColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(125, Byte), Integer))
            Case Else
                curColor = System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(70, Byte), Integer))
        End Select
        With FrmHaupt.MenuLeiste
            For Each gruppe As ToolStripMenuItem In .Items
                If gruppe.Name <> "MenueBarcodeFileReadingActivate" Then gruppe.BackColor = curColor
            Next
            .BackColor = curColor
        End With
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Applies the release state Freigabe to the main form. The close-at-end box and the program
    ''' lock menu stay available when released or when no settings password is set. Deleting rows,
    ''' configuration, settings and the save menus follow Freigabe alone, and UseDragDrop is then
    ''' applied to the four job grids.
    ''' </summary>
    Public Sub EnableDisableFunctions()
        Try
            With FrmHaupt
                If Freigabe = True Or APPSetting.EinstellungenPasswort = "" Then
                    .cbx_ProgrammAmEndeSchliessen.Enabled = True
                    .ProgrammSperrenEndsperrenMenu.Enabled = True
                Else
                    .cbx_ProgrammAmEndeSchliessen.Enabled = False
                    .ProgrammSperrenEndsperrenMenu.Enabled = False
                End If
                '' Haken aufgrund der Freigabe setzen oder entfernen
                .dgvMessauftragEinzell.AllowUserToDeleteRows = Freigabe
                .dgvMessauftragListen.AllowUserToDeleteRows = Freigabe
                .KonfigurierenMenu.Enabled = Freigabe
                .EinstellungenMenu.Enabled = Freigabe
                .ListeSpeichernMenu.Enabled = Freigabe
                .ListenSpeichernMenu.Enabled = Freigabe
                .SpeichernMenu.Enabled = Freigabe
                'DragDrop freischalten, wenn nicht aus gewählt wurde
                Dim DragDropTabellen As DataGridView() = {.dgvMessauftragEinzell, .dgvMessauftragListen, .dgvMessauftragMehrfachlauf, .dgvMessauftragListenPalettenlauf}
                UseDragDrop(DragDropTabellen)
            End With

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "PC-DMIS"

#Region "Überprüfungen und Eistellungen"

    'Prozess von PC-DMIS geöffnet
    Public Function EigenesProzesGestartet(ProzesID As String) As Boolean
        Try
            ' Looks processes up by name without the .exe extension; a single matching instance is
            ' enough for True.
            Dim przLen() As Process = Process.GetProcessesByName(ProzesID)
            Return (przLen.Length > 0)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Closes all open part programs of a running PCDLRN process and drops the shared references to
    ''' the closed programs. A program whose execution was cancelled is quit first. Afterwards lbl,
    ''' when given and the language table is loaded, shows the text at index 53. Returns True also
    ''' when PCDLRN is not running or has no programs, and False only when an exception is logged.
    ''' </summary>
    Public Function CloseAllPartPrograms(PCDAPPVisibiliti As Boolean, Optional lbl As Label = Nothing) As Boolean
        Try


            If ProzesGestartet("PCDLRN") Then
                PCD.Parts = PCD.App.PartPrograms
                If PCD.Parts.Count > 0 Then

                    ' The pauses before reading the active program and after CloseAll, a full
                    ' second in the latter case, give the automation server time to finish before
                    ' the next call.
                    Sleep(200)

                    PCD.Part = PCD.App.ActivePartProgram
                    If PCD.Part.ExecutionWasCancelled Then
                        PCD.App.ActivePartProgram.Quit()
                    End If

                    PCD.Parts.CloseAll()
                    Sleep(1000)

                    ' Clears the communication, command, command list and part collection
                    ' references so later code does not reach objects of the closed programs;
                    ' PCD.Part keeps its value.
                    PCD.Com = Nothing
                    PCD.Cmd = Nothing
                    PCD.Cmds = Nothing
                    PCD.Parts = Nothing
                    Try
                        ' Any failure while updating the label, such as a control without a handle
                        ' for Invoke, is swallowed, so the close still reports success.
                        If Lng.Registerkarten?.Length > 0 Then
                            lbl?.Invoke(Sub()
                                            lbl.Text = $"{Lng.Registerkarten(53)} {""}"
                                        End Sub)
                        End If
                    Catch
                    End Try

                End If
            End If
            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns the handle of the PCDLRN main window, found by its window class with no title
    ''' filter, or 0 when no such window exists.
    ''' </summary>
    Public Function WindowPcd() As Integer
        Dim ClassName As String = "WilcoxAssociatesIncPC-DMISWndClass"
        Dim MyNull As String = Nothing
        Return FindWindow(ClassName, MyNull)
    End Function

    ''' <summary>
    ''' Reports whether PCDLRN is available and, when it is, leaves its Application object in
    ''' PCD.App for the other routines. Exceptions are logged and give False.
    ''' </summary>
    Public Function RunningPCDMIS() As Boolean


        Try

            ' If a PC-DMIS main window exists, the automation object is attached only when
            ' EqualUserPrivileg of the WinAPI helper built for PCDLRN is True; otherwise False is
            ' returned without attaching. With no window, StartPcd decides the result, including
            ' the case where auto-start is off.
            If New Engine_PCDLRN.LORROTIX.WinAPI().FindApplicationWindow("WilcoxAssociatesIncPC-DMISWndClass", Nothing) Then

                Dim result As Boolean = New Engine_PCDLRN.LORROTIX.WinAPI("PCDLRN", True).EqualUserPrivileg

                If result Then PCD.App = CType(GetObject("", "PCDLRN.Application"), PCDLRN.Application)

                Return result

            Else
                Return StartPcd()
            End If


        Catch ex As Exception

            WriteError(ex.StackTrace, True)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Ends a running PC-DMIS process that has no main window title
    ''' </summary>
    Public Function IsPcdReleased() As Boolean

        ' Kills PCDLRN and returns True when its first process has an empty main window title;
        ' only p(0) is examined. Every other case, and any error, returns False.
        Dim StrFunctionName As String = (New StackTrace).GetFrame(0).GetMethod().Name

        Try

            Dim p As Process() = Process.GetProcessesByName("PCDLRN")

            If p.Length > 0 Then

                If String.IsNullOrEmpty(p(0).MainWindowTitle) Then

                    Dim w As New Engine_PCDLRN.LORROTIX.WinAPI()
                    w.KillProcess("PCDLRN")

                    Return True

                End If

            End If

        Catch
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Reads the PCDLRN server path from HKEY_CLASSES_ROOT. The default value of
    ''' PCDLRN.Application\CLSID gives the class id, and the default value of
    ''' CLSID\{id}\LocalServer32 gives the command line, whose quotes are removed. Returns Nothing
    ''' when either key is missing or any step throws.
    ''' </summary>
    Private Function GetPcdExecutableFromRegistry() As String
        Dim strPcdPath As String = Nothing
        Try
            Using regKey = My.Computer.Registry.ClassesRoot.OpenSubKey("PCDLRN.Application\CLSID\", False)
                If (regKey IsNot Nothing) Then
                    Dim strPcdClsid As String = regKey.GetValue("").ToString
                    Dim strCLSID As String = $"CLSID\{strPcdClsid}\LocalServer32"
                    ' In a 32-bit process the class key is looked up under Wow6432Node.
                    If Not Environment.Is64BitProcess Then
                        strCLSID = $"Wow6432Node\{strCLSID}"
                    End If

                    Using regKey2 = My.Computer.Registry.ClassesRoot.OpenSubKey(strCLSID, False)
                        If (regKey2 IsNot Nothing) Then strPcdPath = regKey2.GetValue("").ToString.Replace("""", "")
                    End Using
                End If
            End Using
            Return strPcdPath
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Starts PCDLRN only when APPSetting.PCDMIS_AutoStart is set. It uses the version last used,
    ''' as recorded under FolderAlleEinstellungen, and shows the window unless PCDMIS_Unsichtbar is
    ''' set. Any start failure is swallowed; when no Application object results, the user is told
    ''' PCDLRN must be started and False is returned.
    ''' </summary>
    Private Function StartPcd() As Boolean
        Try
            Dim pcdStarted As Boolean = False
            If APPSetting.PCDMIS_AutoStart Then ' PCD versucht sich zu starten/öffnen
                Try
                    Dim pcdkst As New Engine_PCDLRN.PCDMIS
                    Dim pcdVersn As String = pcdkst.ConvertPCDMISVersionStringToVersion(APPSetting.FolderAlleEinstellungen, pcdkst.GetLastUsedPCDMISVersion(APPSetting.FolderAlleEinstellungen, True))
                    PCD.App = pcdkst.StartPCDMISProces(APPSetting.FolderAlleEinstellungen, Not APPSetting.PCDMIS_Unsichtbar, pcdVersn, True)
                    If PCD.App IsNot Nothing Then
                        pcdStarted = True
                    End If
                Catch
                End Try
            End If

            ' Without auto-start pcdStarted stays False, so the message appears and the method
            ' returns False.
            If pcdStarted Then Return True

            InfoPCDMISMussGestartetWerden()
        Catch ex As Exception
            InfoPCDMISMussGestartetWerden()
            WriteError(ex.StackTrace, False, True)
        End Try
        Return False
    End Function

#End Region

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' Same check as EigenesProzesGestartet: True when at least one process of that name exists.
    ''' </summary>
    Public Function ProzesGestartet(ProcessID As String) As Boolean
        Try
            Dim ready() As Process = Process.GetProcessesByName(ProcessID)

            Return (ready.Length > 0)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' A new TopMost form is passed as owner so the message appears above other windows, including
    ''' the PCDLRN window.
    ''' </summary>
    Public Sub InfoPCDMISMussGestartetWerden()
        Try
            MessageBox.Show(New Form With {.TopMost = True}, "PC-DMIS has to be started!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#Region "Check if procces is open"

    ''' <summary>
    ''' True when at least one process with this name is running. GetProcessesByName wants the name
    ''' without extension, so everything from ".exe" on is cut off, and "tool.exe" becomes "tool".
    ''' </summary>
    Public Function ProcessGeoeffnet(ProcessName As String) As Boolean
        Try
            Dim prc As Process()

            If Split(ProcessName, ".exe").Length > 1 Then ProcessName = Split(ProcessName, ".exe")(0)

            Dim curProc As Boolean = True
            prc = Process.GetProcessesByName(ProcessName)

            If prc Is Nothing Then
                curProc = False
                Return curProc
            End If
            If prc.Length = 0 Then
                curProc = False
                Return curProc
            End If

            Return curProc
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Stores the active part program in PCD.Part and returns True when one exists. Without one,
    ''' NochKeinProgrammOffen informs the user and False is returned. PCD.App must already be set,
    ''' because a Nothing application throws, which is logged and gives False.
    ''' </summary>
    Public Function ProgrammOffenPrueffen() As Boolean
        Try
            ' PCDMIS-Prozzess abfragen
            PCD.Part = PCD.App.ActivePartProgram
            If PCD.Part Is Nothing Then
                NochKeinProgrammOffen()
                Return False
            End If

            Return True
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "Bildanzeigen"

    ''' <summary>
    ''' Opens the picture form for the given grid row when column 2 of that row has a value;
    ''' otherwise the user is told that no program is set up. The row index goes to the shared intX
    ''' before the form is shown, and the main form is hidden meanwhile.
    ''' </summary>
    Public Sub Bildanzeigen(sender As Object, row As Integer)
        Try
            Dim MyDgv As DataGridView = TryCast(sender, DataGridView)
            If MyDgv IsNot Nothing Then
                If Not String.IsNullOrEmpty(MyDgv.Rows(row).Cells(2).Value) Then
                    FrmHaupt.Hide()
                    intX = row
                    ' Disposing the default instance first means Show works on a newly created
                    ' form instead of the previous one.
                    FrmBildanzeige.Dispose()
                    FrmBildanzeige.Show()
                Else
                    InfoNochKeinProgrammEingerichtet()
                End If
            End If

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#Region "CFG-Datei"

    ''' <summary>
    ''' Parses a part program .cfg file, section by section, into the shared arrays
    ''' PalettenDeklarierteVariablen and PalettenDeklarierteBereiche, the picture name PP_Bild and
    ''' the ExtraFiles list. Lines before the first known section header are ignored. Lines under
    ''' [Additional values] are skipped in the loop, because those keys are read per entry with
    ''' IniRead. Returns True only when the file exists and was read without error.
    ''' </summary>
    Public Function CfgDateiLesen(cfgFile As String) As Boolean
        Dim processID As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            PP_Bild = ""
            Dim iChapter As String = ""
            Dim iCount As Integer = 0
            ' All outputs are reset first, so a missing or unreadable file leaves empty arrays, an
            ' empty picture name and an empty file list instead of data from the previous program.
            ReDim PalettenDeklarierteVariablen(-1)
            ReDim PalettenDeklarierteBereiche(-1)
            ' The additional files are tied to the .PRG file with the same base name as the .cfg.
            ExtraFiles = New AdditionalFiles(Path.ChangeExtension(cfgFile, ".PRG"))
            ExtraFiles.Items = New System.ComponentModel.BindingList(Of Item)

            If File.Exists(cfgFile) Then
                Dim FileContent As String()
                FileContent = GetFileContent(processID, cfgFile, Nothing)
                For Each wert In FileContent
                    Select Case wert
                        Case "[Variablen]"
                            iChapter = "Variablen"
                            ' Each header sets iCount to -1, so the first entry of the new section
                            ' is stored at index 0.
                            iCount = -1
                        Case "[Bereiche]"
                            iChapter = "Bereiche"
                            iCount = -1
                        Case "[Bild]"
                            iChapter = "Bild"
                            iCount = -1
                        Case "[Additional values]"
                            iChapter = "Zusatzparameter"
                            iCount = -1
                        Case "[Additional files]"
                            iChapter = "AdditionalFiles"
                            iCount = -1
                        Case Else
                            Select Case iChapter
                                Case "Variablen"
                                    iCount += 1
                                    ReDim Preserve PalettenDeklarierteVariablen(iCount)
                                    ' An entry is split at its equals signs into name and comment.
                                    ' "Laenge=Teil A" gives name "Laenge" and comment "Teil A",
                                    ' and anything after a second equals sign is dropped. An entry
                                    ' without one becomes a name with an empty comment.
                                    Select Case Split(wert, "=").Length > 1
                                        Case True
                                            PalettenDeklarierteVariablen(iCount).Name = Split(wert, "=")(0)
                                            PalettenDeklarierteVariablen(iCount).Kommentar = Split(wert, "=")(1)
                                        Case False
                                            PalettenDeklarierteVariablen(iCount).Name = wert
                                            PalettenDeklarierteVariablen(iCount).Kommentar = String.Empty
                                    End Select

                                    '### Leisten-/Palettenlauf

                                    PalettenDeklarierteVariablen(iCount).VorauswahlString = IniRead("Additional values", "ProgrammVariable_VordefinierteEintraege_" & iCount, "", cfgFile)
                                    ' The index of each variable is part of its keys in
                                    ' [Additional values]: the first variable reads
                                    ' ProgrammVariable_EintraegeNullen_0 and so on. Missing keys
                                    ' give no preset entries and False.
                                    PalettenDeklarierteVariablen(iCount).BeimStartNullen = CBool(IniRead("Additional values", "ProgrammVariable_EintraegeNullen_" & iCount, CStr(False), cfgFile))
                                    PalettenDeklarierteVariablen(iCount).ForAll = CBool(IniRead("Additional values", "ProgrammVariable_AlleGleich_" & iCount, CStr(False), cfgFile))

                                Case "Bereiche"
                                    iCount += 1
                                    ReDim Preserve PalettenDeklarierteBereiche(iCount)
                                    Select Case Split(wert, "=").Length > 1
                                        Case True
                                            PalettenDeklarierteBereiche(iCount).Name = Split(wert, "=")(0)
                                            PalettenDeklarierteBereiche(iCount).Kommentar = Split(wert, "=")(1)
                                        Case False
                                            PalettenDeklarierteBereiche(iCount).Name = wert
                                            PalettenDeklarierteBereiche(iCount).Kommentar = String.Empty
                                    End Select

                                    PalettenDeklarierteBereiche(iCount).BeimStartNullen = CBool(IniRead("Additional values", "ProgrammBereiche_EintraegeNullen_" & iCount, CStr(False), cfgFile))
                                Case "Bild"
                                    ' Only one picture name is kept; with several lines in [Bild]
                                    ' the last one wins.
                                    PP_Bild = wert
                                Case "Zusatzparameter"

                                Case "AdditionalFiles"
                                    ExtraFiles.Items.Add(New Item With {.Path = wert})
                            End Select
                    End Select
                Next
                Return True
            End If
        Catch uaex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, uaex.Message, processID, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Restores the interface after a measuring job is aborted. For Mehrfachlauf the status is
    ''' shown and the areas released. For Palettenlauf FrmHaupt.CloseRoutine is called, temporary
    ''' job data removed, the pause button reset and the add-ons for a closed program run. After
    ''' either branch the running flag, program count and progress are cleared and the window state
    ''' restored. The pallet branch and the common part go through Invoke when called off the UI
    ''' thread, while the Mehrfachlauf branch sets its controls directly.
    ''' </summary>
    Public Sub Programmabbruch()
        Try
            PcdWinExecDlghWnd = -1000

            Select Case APPSetting.Lauftyp
                Case "Mehrfachlauf"
                    FrmHaupt.StatusText.Text = MessauftragWurdeUnterbrochen
                    FrmHaupt.StatusText.BackColor = Color.LightCoral
                    FrmHaupt.tooStatus.BackColor = Color.LightCoral
                    FrmHaupt.BereicheNachMessungFreigeben()
                    LaufStatusFarbeEinschalten()
                    'Zurücksetzen auf Anfangswerte falls so in den Settings hinterlegt.
                    If APPSetting.OriginAfterAbortMulti Then
                        Select Case APPSetting.StartMitListeMehrfachlauf
                            Case True
                                FrmHaupt.rbt_AnsichtListen.Checked = True
                            Case False
                                FrmHaupt.rbt_AnsichtListe.Checked = True
                        End Select
                    End If

                Case "Palettenlauf"
                    FrmHaupt.StatusText.Text = MessauftragWurdeUnterbrochen
                    FrmHaupt.StatusText.BackColor = Color.LightCoral
                    FrmHaupt.tooStatus.BackColor = Color.LightCoral

                    ' If CloseRoutine throws, every shared COM reference is handed to
                    ' Engine.ReleaseComObjects. The wait of Zeit_ProgrammEnde only happens when
                    ' CloseRoutine returns normally.
                    If PCD.App IsNot Nothing Then
                        Dim CloseOk As Boolean
                        Try
                            CloseOk = FrmHaupt.CloseRoutine
                            Thread.Sleep(APPSetting.Zeit_ProgrammEnde)
                        Catch ex As Exception
                            Dim cmdToRelease As Object() = {PCD.DimenCMD, PCD.Com, PCD.Cmd, PCD.Cmds, PCD.Part, PCD.Parts, PCD.ExWin, PCD.App}
                            Dim ReleaseComObj As New Engine.ReleaseComObjects
                            Dim retSetStatus As Boolean = ReleaseComObj.ReleaseComObjects(cmdToRelease, APPSetting.FolderAlleUserEinstellungen)
                        End Try
                    End If

                    ' Job data is only removed once no part program is active, which also holds
                    ' when PCD.App is Nothing. When several pallets are in use, the current
                    ' pallet's temporary data is removed instead of the job files.
                    If PCD.App?.ActivePartProgram Is Nothing Then
                        If MultiPallet.Use AndAlso MultiPallet?.CurPallet IsNot Nothing Then
                            PalletRun.Mdl_MultiPalletHelper.RemovePalletTempData(MultiPallet.CurPallet, True)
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

                    'Zurücksetzen auf Anfangswerte falls so in den Settings hinterlegt.
                    If APPSetting.OriginAfterAbortPallet AndAlso (Not MultiPallet.Use) Then
                        ' The view is only reset for a single pallet; with several pallets the
                        ' current view stays. StartMitListePalettenlauf chooses between the list
                        ' view and the program-settings view.
                        Select Case APPSetting.StartMitListePalettenlauf
                            Case True
                                If FrmHaupt.InvokeRequired Then
                                    FrmHaupt.Invoke(Sub()
                                                        FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                                                    End Sub)
                                Else
                                    FrmHaupt.rbtAuflistungPalettenlauf.Checked = True
                                End If
                            Case Else
                                If FrmHaupt.InvokeRequired Then
                                    FrmHaupt.Invoke(Sub()
                                                        FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                                                    End Sub)
                                Else
                                    FrmHaupt.rbtAnsichtProgrammeinstellungen.Checked = True
                                End If

                        End Select
                    End If

                    ' The add-ons configured for a closed part program run on the UI thread, with
                    ' message text 96 from the language table.
                    If FrmHaupt.InvokeRequired Then
                        FrmHaupt.Invoke(
                            Sub()
                                RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX.Item(96), "After closing part program")
                            End Sub)
                    Else
                        RunAddOns(APPSetting.UseAddOns.UseAddOnIfProgramClosed.Use, APPSetting.UseAddOns.UseAddOnIfProgramClosed.ListOfUsedMethod, Lng.KommentareFuerMSGBOX.Item(96), "After closing part program")
                    End If

            End Select

            ' These resets apply to both run types and to any other Lauftyp, for which the Select
            ' Case above does nothing.
            MessauftragLaeuft = False
            AnzahlProgramme = 0
            APPSetting.RemotePanelEnabled = False

            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub()
                                    If FrmHaupt.PP_Fortschritt.Value > 0 Then FrmHaupt.PP_Fortschritt.Value = 0
                                    FrmHaupt.WindowState = APPSetting.curAPP_WindowState
                                    FrmHaupt.EnableExecuteButtons(False)
                                End Sub)
            Else
                If FrmHaupt.PP_Fortschritt.Value > 0 Then FrmHaupt.PP_Fortschritt.Value = 0
                FrmHaupt.WindowState = APPSetting.curAPP_WindowState
                FrmHaupt.EnableExecuteButtons(False)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the part program and its files through the main form, marshalling onto the UI thread
    ''' when needed.
    ''' </summary>
    Private Sub DeleteJobFiles()
        Try
            If FrmHaupt.InvokeRequired Then
                FrmHaupt.Invoke(Sub()
                                    FrmHaupt.DeletePartProgramAndFiles(Nothing)
                                End Sub)
            Else
                FrmHaupt.DeletePartProgramAndFiles(Nothing)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the wait cursor on or off for the main form and the controls used to start jobs,
    ''' always on the UI thread.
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
                                .dgvFictureAssignment.UseWaitCursor = use   ' Warten Cursor Anzeigen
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
                    .dgvFictureAssignment.UseWaitCursor = use   ' Warten Cursor Anzeigen
                End If
            End With
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the first process whose main window title equals FensterID to close its main window.
    ''' This sends a close request rather than ending the process, and nothing happens when no title
    ''' matches.
    ''' </summary>
    Public Sub NachFensterSuchenUndSchliessen(FensterID)
        Try
            Dim prozess As Process = Process.GetProcesses.FirstOrDefault(Function(x) x.MainWindowTitle?.Equals(FensterID))

            prozess?.CloseMainWindow()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a .val file into the shared tables. The counts of clamping places, areas and values
    ''' come from [File settings], each 1 when missing. The area selections are read from Area0,
    ''' Area1 and so on, and each value ValueV_P goes into GesetztVariablen(V, P). With
    ''' collectRunVariables set, the same values also go into LaufvariablenPalettenlauf, indexed
    ''' place first. For 2 places and 3 values the keys run from Value0_0 to Value2_1.
    ''' </summary>
    Public Sub ValDateiLesen(curFilename As String, Optional collectRunVariables As Boolean = False)
        Try
            GesetztBereiche.Clear()
            AnzahlDerSpannplaetze = 0
            AnzahlDerBereiche = 0
            AnzahlDerVariablen = 0

            ' A count of 0 sizes the matching array 0 To -1, an empty array, and the loops below
            ' then do nothing.
            AnzahlDerSpannplaetze = CInt(IniRead("File settings", "Number of clamping places", CStr(1), curFilename))
            AnzahlDerBereiche = CInt(IniRead("File settings", "Number of areas", CStr(1), curFilename))
            AnzahlDerVariablen = CInt(IniRead("File settings", "Number of values", CStr(1), curFilename))

            ReDim GesetztVariablen(0 To AnzahlDerVariablen - 1, 0 To AnzahlDerSpannplaetze - 1)
            ReDim AuflistungDerAuswahlDerChckBoxen(0 To AnzahlDerBereiche - 1)

            For i As Integer = 0 To AnzahlDerBereiche - 1
                ' Missing area keys default to "1".
                GesetztBereiche.Add(IniRead("Areas settings", "Area" & i, CStr(1), curFilename))
                AuflistungDerAuswahlDerChckBoxen(i) = GesetztBereiche(i)
            Next

            For Spannplatz As Integer = 0 To AnzahlDerSpannplaetze - 1
                For iVariablen As Integer = 0 To AnzahlDerVariablen - 1
                    GesetztVariablen(iVariablen, Spannplatz) = IniRead("Values settings", "Value" & iVariablen & "_" & Spannplatz, "", curFilename)
                Next
            Next

            If collectRunVariables Then
                ' Transposed compared with GesetztVariablen: Value1_0 lands in
                ' LaufvariablenPalettenlauf(0, 1) but in GesetztVariablen(1, 0).
                ReDim LaufvariablenPalettenlauf(0 To AnzahlDerSpannplaetze - 1, 0 To AnzahlDerVariablen - 1)
                For Spannplatz As Integer = 0 To AnzahlDerSpannplaetze - 1
                    For iVariablen As Integer = 0 To AnzahlDerVariablen - 1
                        LaufvariablenPalettenlauf(Spannplatz, iVariablen) = IniRead("Values settings", $"Value{iVariablen}_{Spannplatz}", "", curFilename)
                    Next
                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the lines reading exactly "New Part" in the result converter file. Without the
    ''' converter license GetErKoFile returns an empty string, File.Exists is then False and the
    ''' count is 0. Errors also give 0.
    ''' </summary>
    Public Function CounterOutputs() As Integer
        Try
            Dim ZeilenAnzahl As Integer = 0
            Dim ErKoFile As String = GetErKoFile()
            If File.Exists(ErKoFile) Then
                Dim FileNumber As Integer = FreeFile()
                FileOpen(FileNumber, ErKoFile, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

                Do While Not EOF(FileNumber)
                    ' Only whole lines match, so a line with extra spaces or text around "New
                    ' Part" is not counted.
                    Select Case LineInput(FileNumber)
                        Case "New Part"
                            ZeilenAnzahl += 1
                    End Select
                Loop
                FileClose(FileNumber)
            End If

            Return ZeilenAnzahl
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Writes the run type, and values split from a barcode, into flow-control assignments of the
    ''' active part program through MdlPreparePallet.DoIt. Nothing happens without PCD.Part, and in
    ''' a Palettenlauf only for the first fixture place. At most the first 100 commands are scanned,
    ''' and the scan stops once the run type and every barcode variable have been written.
    ''' </summary>
    Public Sub LaufTypUndBarcodeStringVariableschreiben()
        Try
            If APPSetting.Lauftyp.Equals("Palettenlauf") Then
                If Not APPSetting.FirstFicturePlace Then
                    Exit Sub
                End If
            End If

            Dim vName As String = ""
            Dim vWert As String = ""
            Dim countWharsUsed As Integer = 0
            If PCD.Part IsNot Nothing Then
                PCD.Cmds = PCD.Part.Commands
                Dim cmdCnt As Integer = PCD.Cmds.Count
                ' Command items are indexed from 1, so the loop below runs from 1 to at most 100.
                If cmdCnt > 100 Then cmdCnt = 100

                Dim splitPattern As Trennmuster = BarcodeSplitParameter

                Dim varSwitch As Boolean = False
                ' Barcode values are only written when splitting is on and the pattern defines
                ' variables. In addition, either the current pallet must have both a scan code and
                ' a start code, or the job must have been started by the barcode reader in a
                ' Palettenlauf or Einfachlauf.
                If Not APPSetting.BarcodeNichtSplitten Then
                    If splitPattern.VariablenAnzahl > 0 Then
                        If MultiPallet.Use Then
                            Dim curPallet As PalletRun.Multi.ClsPallets = MultiPallet.CurPallet
                            If Not String.IsNullOrEmpty(curPallet.ScanCode) AndAlso Not String.IsNullOrEmpty(curPallet.StartCode) Then
                                varSwitch = True
                            End If
                        Else
                            If StartArt.Equals("Barcode Reader") Then
                                If APPSetting.Lauftyp.Equals("Palettenlauf") OrElse APPSetting.Lauftyp.Equals("Einfachlauf") Then
                                    varSwitch = True
                                End If
                            End If
                        End If
                    End If
                End If

                For i As Integer = 1 To cmdCnt
                    PCD.Cmd = PCD.Cmds.Item(i)
                    If PCD.Cmd.IsFlowControl Then
                        vName = PCD.Cmd.FlowControlCommand.GetLeftSideOfExpression()
                        Select Case vName
                            ' Any of the three names receives the run type in upper case. In a
                            ' Mehrfachlauf the scan ends at the first of them, so commands after
                            ' it are not examined.
                            Case "LAUFTYP", "RUNTYPE", "RUNTYP"
                                vWert = APPSetting.Lauftyp.ToUpper()
                                MdlPreparePallet.DoIt(vName, vWert)
                                If APPSetting.Lauftyp.Equals("Mehrfachlauf") Then
                                    Exit For
                                End If
                                countWharsUsed += 1
                            Case Else
                                If varSwitch Then
                                    ' A command whose left-hand name equals a variable ID gets the
                                    ' barcode value with the same index, provided the value array
                                    ' is long enough.
                                    For varIdx As Integer = 0 To splitPattern.VariablenIDs.Length - 1
                                        If Not IsNothing(splitPattern.VariablenIDs(varIdx)) Then
                                            If splitPattern.VariablenIDs(varIdx) = vName Then
                                                If Not IsNothing(splitPattern.VariablenWert) Then
                                                    If varIdx < splitPattern.VariablenWert.Length Then
                                                        MdlPreparePallet.DoIt(vName, splitPattern.VariablenWert(varIdx))
                                                        countWharsUsed += 1
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next

                                End If
                        End Select
                    End If
                    ' countWharsUsed counts the run type plus each barcode value written, so with
                    ' two barcode variables the loop ends after 3 writes.
                    If countWharsUsed = splitPattern.VariablenAnzahl + 1 Then Exit For
                Next
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the .val and .cfg settings for a program. In a Mehrfachlauf LesenUm decides which .val
    ''' file is read. In every other run type the .val file beside PartProgramQuelle is read when it
    ''' exists. The .cfg file beside PartProgramQuelle is read in every case, after the .val file.
    ''' </summary>
    Public Sub VariablenUndEinstellungenEinfachlauf(PartProgramName As String, PartProgramQuelle As String)
        Try
            Select Case APPSetting.Lauftyp
                Case "Mehrfachlauf"
                    Select Case LesenUm
                        Case "Anlegen"
                            If File.Exists(Path.ChangeExtension(PartProgramQuelle, ".val")) Then ValDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".val"))
                        Case "Uebernehmen"
                            ' The per-run file name is built by cutting the last 4 characters, the
                            ' extension with its dot, from PartProgramName and appending the run
                            ' number: "Teil.PRG" in run 2 gives "Teil_2.val".
                            If File.Exists(Left(PartProgramName, PartProgramName.Length - 4) & "_" & AktuellerLauf & ".val") Then ValDateiLesen(Left(PartProgramName, PartProgramName.Length - 4) & "_" & AktuellerLauf & ".val")
                    End Select
                    CfgDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".cfg"))
                Case Else
                    If File.Exists(Path.ChangeExtension(PartProgramQuelle, ".val")) Then ValDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".val"))
                    CfgDateiLesen(Path.ChangeExtension(PartProgramQuelle, ".cfg"))
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

#End Region

#End Region

#Region "Besseres Verwaten von Dateien und Ordnern"

    ''' <summary>
    ''' Returns a combined screen measure. "Breite" gives the sum of the working-area widths of all
    ''' screens, and "Hoehe" the smallest working-area height, which fits on every screen. With
    ''' screens of 1920x1040 and 1280x984 the results are 3200 and 984.
    ''' </summary>
    Public Function MaxGroesse(Richtung As String) As Integer
        Try
            Dim screenW As Integer = 0
            ' Starting from a very large value lets the first screen's height replace it in the
            ' comparison.
            Dim screenH As Integer = 1000000000

            Select Case Richtung
                Case "Breite"
                    For i As Integer = 0 To Screen.AllScreens.Count - 1
                        screenW += Screen.AllScreens(i).WorkingArea.Width
                    Next
                    Return screenW
                Case "Hoehe"
                    For i As Integer = 0 To Screen.AllScreens.Count - 1
                        If Screen.AllScreens(i).WorkingArea.Height < screenH Then
                            screenH = Screen.AllScreens(i).WorkingArea.Height
                        End If
                    Next
                    Return screenH
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        ' Any other direction string, or an error, returns Nothing, which is 0 as an Integer.
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the pallet pictures from the application's Files\PalletPictures folder to the same
    ''' subfolder under FolderAlleUserEinstellungen, creating that folder when missing. A picture is
    ''' copied when the destination lacks it or the source has a later write time, so newer pictures
    ''' replace older ones and unchanged files are left alone. Subfolders are not copied.
    ''' </summary>
    Public Sub CopyAllFiles()
        Dim processID As String = New StackTrace().GetFrame(0).GetMethod.Name
        Dim TmpFiles, cleanName, destFile As String
        Try
            'Bilder
            If Not System.IO.Directory.Exists(APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures") Then
                System.IO.Directory.CreateDirectory(APPSetting.FolderAlleUserEinstellungen & "Files\PalletPictures")
            End If
            For Each TmpFiles In System.IO.Directory.GetFiles(System.IO.Path.Combine(APPAdresse, "Files\PalletPictures"))
                cleanName = System.IO.Path.GetFileName(TmpFiles)
                ' The destination path is built by replacing the source folder part of the full
                ' path with the destination folder.
                destFile = TmpFiles.Replace(System.IO.Path.Combine(APPAdresse, "Files\PalletPictures"), System.IO.Path.Combine(APPSetting.FolderAlleUserEinstellungen, "Files\PalletPictures"))
                Select Case System.IO.File.Exists(destFile)
                    Case False
                        System.IO.File.Copy(TmpFiles, destFile, True)
                    Case True
                        If New System.IO.FileInfo(TmpFiles).LastWriteTime > New System.IO.FileInfo(destFile).LastWriteTime Then
                            System.IO.File.Copy(TmpFiles, destFile, True)
                        End If
                End Select
            Next

        Catch uaex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, uaex.Message, processID, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies QuellFile to DestFile, provided the source exists. With AlwaysCopyFile True the copy
    ''' always happens; otherwise only when DestFile is missing or NewInstallationExists is True. In
    ''' both modes the permission check of UserAccessRights comes first, and when it fails the whole
    ''' application is told to exit.
    ''' </summary>
    Public Sub CopyMyFile(QuellFile As String, DestFile As String, NewInstallationExists As Boolean, Optional ByRef AlwaysCopyFile As Boolean = False)
        Try
            Select Case AlwaysCopyFile
                Case False
                    If Not File.Exists(DestFile) Or NewInstallationExists Then
                        If File.Exists(QuellFile) Then
                            Dim uac As New UserAccessRights(DestFile)
                            Dim UserAccessRightsOk As Boolean = uac.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, DestFile, "FileCopy", Nothing)

                            If UserAccessRightsOk Then
                                FileCopy(QuellFile, DestFile)
                            Else
                                Application.Exit()
                            End If
                        End If
                    End If
                Case True
                    If File.Exists(QuellFile) Then
                        Dim uac As New UserAccessRights(DestFile)
                        Dim UserAccessRightsOk As Boolean = uac.DirectoryPermissionsExist(APPSetting.FolderAlleUserEinstellungen, DestFile, "FileCopy", Nothing)
                        If UserAccessRightsOk Then
                            FileCopy(QuellFile, DestFile)
                        Else
                            Application.Exit()
                        End If
                    End If
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a copy in which each red, green and blue value is replaced by 255 minus itself,
    ''' while alpha stays. A pixel with A 255, R 10, G 200, B 0 becomes A 255, R 245, G 55, B 255. A
    ''' Nothing image returns Nothing.
    ''' </summary>
    Public Function InvertImageColors(img As Image) As Image
        If img Is Nothing Then Return Nothing

        Dim bmp As New Bitmap(img)
        For j As Integer = 0 To bmp.Height - 1

            For i As Integer = 0 To bmp.Width - 1
                Dim col As Color = bmp.GetPixel(i, j)
                col = Color.FromArgb(col.A, 255 - col.R, 255 - col.G, 255 - col.B)
                bmp.SetPixel(i, j, col)
            Next
        Next

        Return bmp
    End Function

    ''' <summary>
    ''' Shifts every pixel by the per-channel difference between newColor and baseColor through the
    ''' fifth matrix row, so pixels of other colors change as well. With base (100, 100, 100) and
    ''' new (150, 120, 100), each pixel gains 50 red and 20 green, and a pixel of exactly baseColor
    ''' becomes newColor. Alpha is unchanged. A Nothing input or an error returns Nothing.
    ''' </summary>
    Public Function RecolorImage(img As Image, baseColor As Color, newColor As Color) As Bitmap
        Try
            If Not IsNothing(img) Then

                ' Make a ColorMatrix that maps old_color into new_color.
                Dim color_matrix As New ColorMatrix(New Single()() _
                {
                    New Single() {1, 0, 0, 0, 0},
                    New Single() {0, 1, 0, 0, 0},
                    New Single() {0, 0, 1, 0, 0},
                    New Single() {0, 0, 0, 1, 0},
                    New Single() {
                        (newColor.R - baseColor.R) / 255.0F,
                        (newColor.G - baseColor.G) / 255.0F,
                        (newColor.B - baseColor.B) / 255.0F,
                        0,
                        1
                    }
                })

                ' Make an ImageAttributes object and
                ' associate it with the ColorMatrix.
                Dim img_attributes As New ImageAttributes
                img_attributes.SetColorMatrix(color_matrix)

                ' Make the result bitmap.
                Dim bm As New Bitmap(img.Width, img.Height)

                ' Draw the image onto the new bitmap.
                Using gr As Graphics = Graphics.FromImage(bm)
                    gr.DrawImage(img, New Rectangle(0, 0, img.Width, img.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, img_attributes)
                End Using

                ' Return the result.
                Return bm

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Replaces only pixels that exactly match baseColor with newColor, through a remap table, and
    ''' leaves all other pixels as they are, unlike RecolorImage, which shifts the whole image.
    ''' </summary>
    Public Function RecolorImage2(img As Image, baseColor As Color, newColor As Color) As Image
        Try
            ' Make a single element array of Color Maps.
            Dim cm(0) As System.Drawing.Imaging.ColorMap
            cm(0) = New System.Drawing.Imaging.ColorMap
            cm(0).OldColor = baseColor
            cm(0).NewColor = newColor

            ' Associate the Color Maps with an ImageAttributes object.
            Dim ia As New System.Drawing.Imaging.ImageAttributes
            ia.SetRemapTable(cm)

            ' Make the destination image.
            Dim img_width As Integer = img.Width
            Dim img_height As Integer = img.Height
            Dim bm As New Bitmap(img_width, img_height)
            ' Bitmap.FromHbitmap makes its own copy of the GDI bitmap, so the handle is freed with
            ' DeleteObject and the temporary bitmap is disposed right afterwards.
            Dim hBmp As IntPtr = bm.GetHbitmap
            Dim dest_image As Image = Bitmap.FromHbitmap(hBmp)
            DeleteObject(hBmp)
            bm.Dispose()

            ' Draw the result on the destination image.
            Using gr As Graphics = Graphics.FromImage(dest_image)
                gr.DrawImage(img, New Rectangle(0, 0, img_width, img_height), _
                    0, 0, img_width, img_height, GraphicsUnit.Pixel, ia)
            End Using

            ' Display the result.
            Return dest_image
        Catch ex As Exception
            WriteError(ex.StackTrace, False, False)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Reads a date-time string written in one culture and returns it formatted for another;
    ''' day-month-year input under de-DE, for example, comes back as month/day/year under en-US. A
    ''' parse failure reaches the caller, while the Finally block still restores the thread culture.
    ''' </summary>
    Friend Function ConvertDateTimeToCulture(sDateTime As String, NameInputCulture As String, NameOutputCulture As String) As String

        Dim NewCultur As New CultureInfo(NameInputCulture)
        Dim MyCultur As CultureInfo = CultureInfo.CreateSpecificCulture(NameOutputCulture)
        Dim MyCurrentCultur As CultureInfo = CultureInfo.CurrentCulture

        ' The input culture is set on the thread and also passed to Parse. The output culture is
        ' set afterwards so that the parameterless ToString formats with it.
        Thread.CurrentThread.CurrentCulture = NewCultur

        Dim out As String = Nothing
        Try
            ' NoCurrentDateDefault gives a time-only string the minimum date instead of today's
            ' date.
            Dim NewDateTime As DateTime = DateTime.Parse(sDateTime, NewCultur, Globalization.DateTimeStyles.NoCurrentDateDefault)
            Thread.CurrentThread.CurrentCulture = MyCultur
            out = NewDateTime.ToString
        Finally
            Thread.CurrentThread.CurrentCulture = MyCurrentCultur
        End Try

        Return out
    End Function

#End Region

#Region "Fenster öffnen/Positionieren"

    ''' <summary>
    ''' Searches the windows at the main form's z-order level, from the top down, for one whose
    ''' title contains TitleID, and activates the first match, returning True. False is returned
    ''' when the walk ends without a match or on error.
    ''' </summary>
    Public Function FensterInDenVordergrund(TitleID As String) As Boolean
        Try
            ' Das Programmbild nach vorne bringen mit:

            Dim hWndWindow As Integer
            Dim WindowWasFound As Boolean = False
            hWndWindow = GetDesktopWindow()
            ' With an empty search text GetWindowInfo cannot match, since Split with an empty
            ' delimiter returns a single element. This call on the desktop window therefore
            ' activates nothing, and its result is overwritten.
            WindowWasFound = GetWindowInfo(hWndWindow, "")

            hWndWindow = GetWindow(FrmHaupt.Handle.ToInt32(), GW_HWNDFIRST)

            Do
                WindowWasFound = GetWindowInfo(hWndWindow, TitleID)
                If WindowWasFound = True Then Return True
                hWndWindow = GetWindow(hWndWindow, GW_HWNDNEXT)
            Loop Until hWndWindow = 0

            Return WindowWasFound
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the title of hWnd and activates that window with AppActivate when the title contains
    ''' myWindowID; windows without a title are skipped. A title "Report - Viewer" with ID "Viewer"
    ''' splits into two parts and matches. A failed activation gives False.
    ''' </summary>
    Private Function GetWindowInfo(ByVal hWnd As Long, Optional ByVal myWindowID As String = "") As Boolean
        Try
            Dim curWindowStyle As Integer
            Dim curWindowTextLength As Integer
            Dim curWindowText As String

            ' Stil des Fensters ermitteln
            curWindowStyle = GetWindowLong(hWnd, GWL_STYLE)
            curWindowStyle = (curWindowStyle And (WS_VISIBLE Or WS_BORDER))
            ' Titel ermitteln
            curWindowTextLength = GetWindowTextLength(hWnd) + 1
            ' The buffer is one character longer than the title to leave room for the terminating
            ' null, and that extra character is cut off afterwards.
            curWindowText = Space(curWindowTextLength)
            curWindowTextLength = GetWindowText(hWnd, curWindowText, curWindowTextLength)
            curWindowText = Left(curWindowText, Len(curWindowText) - 1)
            ' Nur, wenn Fenster Titel hat
            If curWindowText <> "" Then
                If Split(curWindowText, myWindowID).Length > 1 Then
                    Try
                        AppActivate(curWindowText)
                        Return True
                    Catch
                        Return False
                    End Try
                End If
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

#End Region

#Region "Md5.vb"

    ''' <summary>
    ''' Waits until sFile can be opened with an exclusive read-write lock, retrying every 500 ms.
    ''' After 10 failed attempts, about 5 seconds, it shows a system-modal message and returns
    ''' False. A missing file counts as free and returns True.
    ''' </summary>
    Public Function WaitUntilFileNotInUse(sFile As String) As Boolean
        Try
            Dim blNotInUse As Boolean
            Dim intCount As Integer
            intCount = 0

            If File.Exists(sFile) Then
                Do While True
                    Try
                        Dim number As Integer = FreeFile()
                        FileOpen(number, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                        FileClose(number)
                        blNotInUse = True
                        Exit Do
                    Catch ex As Exception
                        blNotInUse = False
                        Thread.Sleep(500)
                        intCount += 1
                        If intCount = 10 Then
                            MsgBox($"The file do you try to open or delete is busy. Make sure, that the file:{vbNewLine}{sFile}{vbNewLine}can be use, and start the measurement job again!!!", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "File busy")
                            Return False
                        End If
                    End Try
                Loop
                Return blNotInUse
            Else
                'If its not exist, then it's obviously not in use.
                Return True
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns True when sFile exists but cannot be opened for read-write with no sharing; any
    ''' failure, including missing access rights, counts as in use. A missing file returns False.
    ''' </summary>
    Public Function FileInUse(sFile As String) As Boolean
        Dim flgInUse As Boolean = False
        If File.Exists(sFile) Then
            Try
                Using f As New System.IO.FileStream(sFile, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
                End Using
            Catch
                flgInUse = True
            End Try
        End If
        Return flgInUse
    End Function

#End Region

#Region "PIHiface.vb"

    ''' <summary>
    ''' Picks DarkColor or LightColor as a contrasting color for ColorValue, with omitted colors
    ''' defaulting to black and white. The weighted sum 2 red + 5 green + 1 blue decides: above 1024
    ''' the dark color is returned. White sums to 2040 and gets black, while gray 128 sums to
    ''' exactly 1024 and gets white. An error returns an empty Color.
    ''' </summary>
    Public Function AdjustColor( _
        ByVal ColorValue As Color, _
        Optional ByVal DarkColor As Color = Nothing, _
        Optional ByVal LightColor As Color = Nothing) As Color


        Try
            Dim Red As Long
            Dim Green As Long
            Dim Blue As Long
            Dim MinColor As Integer

            ' Use black and white if nothing specified.
            If DarkColor = Nothing Then DarkColor = Color.Black
            If LightColor = Nothing Then LightColor = Color.White

            ' Extract the individual color components.
            MinColor = RGB(ColorValue.R, ColorValue.G, ColorValue.B)
            ' RGB packs red + green*256 + blue*65536, so dividing by 65536 and then by 256
            ' recovers blue, green and red in that order.
            Blue = Int(MinColor / 65536)
            MinColor = MinColor - (Blue * 65536)
            Green = Int(MinColor / 256)
            MinColor = MinColor - (Green * 256)
            Red = Int(MinColor)

            ' Add up to lightness using psychological lightness.
            Red = Red * 2
            Green = Green * 5
            Blue = Blue

            Select Case Red + Green + Blue
                Case Is > 1024
                    Return DarkColor
                Case Else
                    Return LightColor
            End Select

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

    End Function
#End Region

#Region "Weitere Programmteile"

#Region "ErgebnisKonv - Dateien löschen bei Programmstart"

    ''' <summary>
    ''' Deletes the stored result-converter run file at startup and returns True when a copy in the
    ''' application folder or in the user settings folder was removed. With a debugger attached, a
    ''' fixed absolute path is deleted instead of the application-folder copy, and that deletion
    ''' does not count toward the result. Any exception ends the function with False.
    ''' </summary>
    Public Function DelErKoFile() As Boolean
        Try
            Dim BackupWasUsed As Boolean = False
            With APPSetting
                If System.Diagnostics.Debugger.IsAttached Then
                    If System.IO.File.Exists("C:\Program Files\Contoso\OI\Files\LastRunFile.dat") Then
                        System.IO.File.Delete("C:\Program Files\Contoso\OI\Files\LastRunFile.dat")
                    End If
                Else
                    If System.IO.File.Exists(System.IO.Path.Combine(APPAdresse, "Files\LastRunFile.dat")) Then
                        System.IO.File.Delete(System.IO.Path.Combine(APPAdresse, "Files\LastRunFile.dat"))
                        BackupWasUsed = True
                    End If
                End If
                If System.IO.File.Exists(System.IO.Path.Combine(.FolderAlleUserEinstellungen, "Files\LastRunFile.dat")) Then
                    System.IO.File.Delete(System.IO.Path.Combine(.FolderAlleUserEinstellungen, "Files\LastRunFile.dat"))
                    BackupWasUsed = True
                End If

                Return BackupWasUsed
            End With
        Catch
        End Try
    End Function

    ''' <summary>
    ''' The run file lies in FolderForErgebnisKonverterInfos only while the result converter license
    ''' is valid. Without the license, or on error, the empty string tells callers such as
    ''' CounterOutputs that there is no file.
    ''' </summary>
    Public Function GetErKoFile() As String
        Try
            If License.EKLizenzGueltig Then
                Return System.IO.Path.Combine(APPSetting.FolderForErgebnisKonverterInfos, "LastRunFile.dat")
            End If
        Catch
        End Try

        Return String.Empty
    End Function

#End Region

#Region "Windows"

    ''' <summary>
    ''' Moves source to destination, overwriting an existing target; a missing source does nothing.
    ''' Missing access rights are shown in a message titled with this method's name, and other
    ''' errors are logged.
    ''' </summary>
    Public Sub MoveFile(source As String, destination As String)
        Dim processID As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            If File.Exists(source) Then My.Computer.FileSystem.MoveFile(source, destination, True)
        Catch uaex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, uaex.Message, processID, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds "Version " plus the product version, adding " BETA" when BetaVersion is set. "
    ''' (Administrator)" is added only when ShowAdminInfo is set and AppAsAdmin is True. Errors give
    ''' an empty string.
    ''' </summary>
    Public Function AktuellerTitel(Optional ByVal BetaVersion As Boolean = False, Optional ByVal ShowAdminInfo As Boolean = False)
        Try
            Dim isAdmin As String = String.Empty
            Dim curVersion As String = String.Empty

            If AppAsAdmin Then isAdmin = " (Administrator)"
            Select Case BetaVersion
                Case False
                    curVersion = "Version " & Application.ProductVersion
                Case True
                    curVersion = "Version " & Application.ProductVersion & " BETA"
            End Select
            Select Case ShowAdminInfo
                Case False
                    Return curVersion
                Case True
                    Return curVersion & isAdmin
                Case Else
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Forms the window title: the product name with a short version, then " BETA" when
    ''' APPSetting.IsBETAVersion is set, then the administrator note, then strExtend. On error only
    ''' the product name is returned.
    ''' </summary>
    Public Function NewTitle(Optional strExtend As String = "") As String
        Try
            Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' Only the minor and build parts of the executable's file version follow the product
            ' name; the major and revision parts are left out.
            Dim strTitle As String = String.Format("{0} {1}.{2}", Application.ProductName, fvi.FileMinorPart, fvi.FileBuildPart)
            Dim isAdmin As String = String.Empty
            If AppAsAdmin Then isAdmin = " (Administrator)"
            Select Case APPSetting.IsBETAVersion
                Case False
                    Return String.Concat(strTitle, isAdmin, strExtend)
                Case True
                    Return String.Concat(strTitle, " BETA", isAdmin, strExtend)
                Case Else
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return Application.ProductName
    End Function

    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        Dim identity = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim principal = New System.Security.Principal.WindowsPrincipal(identity)

        Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Returns True only when opening FilePath for reading with a read lock fails with an
    ''' IOException, typically because another process holds the file open. Other exceptions, such
    ''' as missing access, are not caught here and reach the caller. A missing file returns False.
    ''' </summary>
    Public Function IsFileOpen(FilePath As String)
        If System.IO.File.Exists(FilePath) Then
            Try
                Dim number As Integer = FreeFile()
                FileOpen(number, FilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.LockRead)
                FileClose(number)
            Catch ex As IO.IOException
                Return True
            End Try
        End If
        Return False
    End Function

#End Region

#Region "Quercheck"

    ''' <summary>
    ''' Returns the main form to its waiting state: areas released, the waiting text in white on the
    ''' fixed status color, the wait form closed if it has a handle, the form shown and the barcode
    ''' focus set if configured. Errors are swallowed.
    ''' </summary>
    Public Sub ResetJob()
        Try
            FrmHaupt.BereicheNachMessungFreigeben()
            FrmHaupt.StatusText.Text = WartenAufMessauftrag
            FrmHaupt.StatusText.BackColor = Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
            FrmHaupt.tooStatus.BackColor = Color.FromArgb(CType(CType(19, Byte), Integer), CType(CType(46, Byte), Integer), CType(CType(53, Byte), Integer))
            FrmHaupt.StatusText.ForeColor = Color.White
            FrmHaupt.tooStatus.ForeColor = Color.White

            If FrmWarten?.IsHandleCreated Then FrmWarten.Close()
            FrmHaupt.Visible = True
            SetBarcodeFocusIfNeeded()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' DoubleBuffered is a protected property of Control, so it is set through reflection with the
    ''' NonPublic binding flag.
    ''' </summary>
    Public Sub DoubleBuffered(c As Control, Optional setting As Boolean = True)
        Dim ctrlType As Type = c.GetType
        Dim flag As System.Reflection.PropertyInfo = ctrlType.GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        flag.SetValue(c, setting, Nothing)
    End Sub

    ''' <summary>
    ''' Opens the German manual when the interface language is German and the English one otherwise,
    ''' from the .Docs folder beside the executable, in the shell's default viewer. The file is not
    ''' opened again while IsFileOpen reports it locked. Errors, such as a missing manual, are
    ''' swallowed.
    ''' </summary>
    Public Sub OpenManual()

        Try
            Dim myManual As String = String.Empty

            Select Case Lng.CurLanguage.ToUpper
                Case "GERMAN", "DEUTSCH"
                    myManual = "Bedienerhandbuch.pdf"
                Case Else
                    myManual = "User Manual.pdf"
            End Select


            Dim strHelpFile As String = IO.Path.Combine(Application.StartupPath, ".Docs", myManual)
            If Not IsFileOpen(strHelpFile) Then
                System.Diagnostics.Process.Start(strHelpFile)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns all controls below the given one, lazily: first all direct children, then,
    ''' recursively, the descendants of each child. A form holding a panel with two buttons yields
    ''' the panel, then the two buttons.
    ''' </summary>
    Public Function ListControls(control As Control) As IEnumerable(Of Control)
        Dim controls = control.Controls.Cast(Of Control)()
        ' The given control itself is not part of the result; only its children and their
        ' descendants are.
        Return controls.Concat(controls.SelectMany(Function(ctrl) ListControls(ctrl)))
    End Function

    ''' <summary>
    ''' Shows an exception in a message box above other windows. The box holds the file name, then
    ''' the message followed, in parentheses, by the part of the stack trace after its last
    ''' backslash, usually the source file and position. With onlyPath the folder of strFile is
    ''' placed above that.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub ShowErrorMessage(ByVal ex As Exception, strFile As String, Optional onlyPath As Boolean = True)
        Dim strStackTrace = ex.StackTrace.ToString
        Dim strCutStackTrace As String
        Select Case strStackTrace.Contains("\")
            Case True
                ' Line breaks in that tail are removed; a stack trace without any backslash adds
                ' no location at all.
                strCutStackTrace = (" (" & strStackTrace.Remove(0, strStackTrace.LastIndexOf("\"c) + 1) & ")").Replace(vbCrLf, "")
            Case False
                strCutStackTrace = ""
        End Select
        Dim strExMessage = (ex.Message & strCutStackTrace).Replace(vbCrLf, "; ")
        strExMessage = $"{strFile & vbCrLf & vbCrLf}{strExMessage}"
        If onlyPath Then strExMessage = $"{Path.GetDirectoryName(strFile) & vbCrLf & vbCrLf}{strExMessage}"
        MessageBox.Show(New Form With {.TopMost = True}, strExMessage, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub


    ''' <summary>
    ''' Loads an image file through a memory copy and scales it down to newWidth with the aspect
    ''' ratio kept; images that are not wider are returned at their own size. A 1600x1200 image with
    ''' newWidth 800 gives scale 0.5 and 800x600. Errors return Nothing.
    ''' </summary>
    Public Function PicResizeByWidth(sourceImage As String, newWidth As Integer) As Image
        Try
            ' Reading the bytes first means the image is decoded from memory, so the returned
            ' image does not keep the file open.
            Dim byteImage As Byte() = File.ReadAllBytes(sourceImage)
            Dim IncomingImageStream As New IO.MemoryStream(byteImage)

            Dim oImg As Image = Image.FromStream(IncomingImageStream)
            If oImg.Size.Width > newWidth Then
                Dim decScaling As Decimal = newWidth / oImg.Width
                Dim intHeight = Convert.ToInt32(decScaling * oImg.Height)

                Dim resized As New Bitmap(oImg, newWidth, intHeight)
                oImg.Dispose()
                IncomingImageStream.Dispose()
                Return resized
            Else
                ' The memory stream stays open here, since an Image created by FromStream needs
                ' its stream for its whole lifetime.
                Return oImg
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Scales image to fit inside size with its aspect ratio kept, using the smaller of the two
    ''' factors and bicubic interpolation. For 400x200 into 100x100 the factors are 0.25 and 0.5, so
    ''' 0.25 is used and the result is 100x50.
    ''' </summary>
    Public Function ResizeImage(ByVal image As Image, ByVal size As Size) As Image
        Dim iWidth As Integer = image.Width
        Dim iHeight As Integer = image.Height
        Dim fWidthFactor As Single = size.Width / iWidth
        Dim fHeightFactor As Single = size.Height / iHeight
        Dim fScaleFactor As Single

        fScaleFactor = fHeightFactor
        If fWidthFactor < fHeightFactor Then fScaleFactor = fWidthFactor

        Dim iScaleWidth As Integer = iWidth * fScaleFactor
        Dim iScaleHeight As Integer = iHeight * fScaleFactor

        Dim bmpGrafic As Bitmap = New Bitmap(iScaleWidth, iScaleHeight)

        Using grafic As Graphics = Graphics.FromImage(bmpGrafic)
            grafic.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

            grafic.DrawImage(image, 0, 0, iScaleWidth, iScaleHeight)
        End Using

        Return bmpGrafic
    End Function

    Public Sub AddToolTip(ByVal ctr As Control, ByVal txt As String)
        Try
            ' A ToolTip is created only when none exists or the current one is inactive. Otherwise
            ' the current one is reused for ctr.
            If Tool_Tip Is Nothing OrElse Not Tool_Tip.Active Then
                Dim TT As New ToolTip
                With TT
                    .AutoPopDelay = 10000
                    .InitialDelay = 50
                    .ReshowDelay = 10
                    .OwnerDraw = True
                    .ShowAlways = True
                    .UseAnimation = True
                    .IsBalloon = False
                    .Tag = txt
                End With
                Tool_Tip = TT

                ' The handlers are attached only when a new ToolTip is created; because OwnerDraw
                ' is set, ToolTip_Popup sets the size and ToolTip_Draw paints the content.
                AddHandler Tool_Tip.Draw, AddressOf ToolTip_Draw
                AddHandler Tool_Tip.Popup, AddressOf ToolTip_Popup
            End If
            Tool_Tip.SetToolTip(ctr, txt)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Paints an owner-drawn tooltip with white text on a fixed background color, in the same font
    ''' that ToolTip_Popup measures with. When the control is a DataGridView, its cell tooltips are
    ''' switched on.
    ''' </summary>
    Public Sub ToolTip_Draw(sender As Object, e As DrawToolTipEventArgs)
        Dim tt As ToolTip = CType(sender, ToolTip)
        tt.ForeColor = Color.White
        tt.BackColor = Color.FromArgb(0, 151, 186)

        e.DrawBackground()
        e.DrawBorder()

        Using MyFont As New Font("Open Sans", 14.25F)
            e.Graphics.DrawString(e.ToolTipText, MyFont, Brushes.White, e.Bounds)
        End Using

        If TypeOf (e.AssociatedControl) Is DataGridView Then
            Dim Dgv = DirectCast(e.AssociatedControl, DataGridView)
            Dgv.ShowCellToolTips = True
        End If
    End Sub

    Public Sub ToolTip_Popup(sender As Object, e As PopupEventArgs)
        Dim tt As ToolTip = CType(sender, ToolTip)
        ' The size is measured from the control's own text with the same font as ToolTip_Draw, so
        ' the drawn text fits the window.
        Using ttFont As New Font("Open Sans", 14.25F)
            e.ToolTipSize = TextRenderer.MeasureText(tt.GetToolTip(e.AssociatedControl), ttFont)
        End Using
    End Sub

    ''' <summary>
    ''' Closes FrmContext and, when APPSetting.AufBarCodeFokusSetzen is set, puts the focus into the
    ''' barcode start box so the next scan arrives there. Errors are swallowed.
    ''' </summary>
    Public Sub SetBarcodeFocusIfNeeded()
        Try
            FrmContext.Close()
            If APPSetting.AufBarCodeFokusSetzen Then
                ' Fokus auf Barcodeinput setzen
                FrmHaupt.tbxBarkodeStart.Focus()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Forgets the loaded list of the given job grid. For the single, list and pallet grids a
    ''' changed flag is set and the matching entry of APPSetting.GeladeneListe is cleared; for the
    ''' multi-run job grid only the entry is cleared. Any other grid leaves everything as it is and
    ''' skips the title refresh.
    ''' </summary>
    Public Sub ResetLoadedList(dgv As DataGridView)
        Try

            ' Select Case True with Is compares object identity, so only the exact grid instances
            ' on FrmHaupt match.
            Select Case True
                Case dgv Is FrmHaupt.dgvMessauftragEinzell
                    GeladeneListeGeaendert = True
                    APPSetting.GeladeneListe.Einzellauf = Nothing
                Case dgv Is FrmHaupt.dgvMessauftragListen
                    GeladeneListeListeGeaendert = True
                    APPSetting.GeladeneListe.Mehrfachlauf.Liste = Nothing
                Case dgv Is FrmHaupt.dgvMessauftragMehrfachlauf
                    APPSetting.GeladeneListe.Mehrfachlauf.Messauftrag = Nothing
                Case dgv Is FrmHaupt.dgvMessauftragListenPalettenlauf
                    GeladenePalettenlaufProgrammListeGeaendert = True
                    APPSetting.GeladeneListe.Palettenlauf = Nothing
                Case Else
                    Exit Sub
            End Select

            FrmHaupt.SchowTitle()

        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the width in pixels of the widest item text in the combo box's font, as its
    ''' drop-down width. An empty list gives 0, and errors also return 0.
    ''' </summary>
    Public Function DropDownWidth(cb As ComboBox) As Integer
        Try
            Dim myDrawingWidth As Integer = 0

            For Each Artikel In cb.Items
                Dim stringSize As Integer = 0

                stringSize = TextRenderer.MeasureText(Artikel.ToString, cb.Font).Width

                If (stringSize > myDrawingWidth) Then myDrawingWidth = stringSize
            Next

            Return myDrawingWidth
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for text that Boolean.TryParse accepts as true: " TRUE " gives True, while
    ''' "yes", "1" or Nothing give False.
    ''' </summary>
    Public Function StringToBoolean(s As String) As Boolean
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then
            Return Convert.ToBoolean(s)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes xElemValue into element xElem inside group xRoot below the root of xmlFile and saves
    ''' the file, creating the group or the element when missing. A Nothing value is stored as "0".
    ''' Missing access rights are shown in a message, and other errors, including a file that does
    ''' not exist, are logged.
    ''' </summary>
    Public Sub XmlChangeValue(xmlFile As String, xRoot As String, xElem As String, xElemValue As String)
        Dim processID As String = New StackTrace().GetFrame(0).GetMethod.Name
        Try
            Dim xDoc = New XDocument
            xDoc = XDocument.Load(xmlFile)

            Dim xRootElement = xDoc.Root.Element(xRoot)

            If xElemValue Is Nothing Then xElemValue = "0"
            Select Case True
                Case xRootElement Is Nothing
                    Dim xElement = New XElement(xRoot, New XElement(xElem, xElemValue))
                    xDoc.Root.Add(xElement)
                    xDoc.Save(xmlFile)
                ' Value on an empty element sequence returns Nothing, so this case means the group
                ' has no xElem yet, and an empty one is added before the assignment below.
                Case xRootElement.Elements(xElem).Value Is Nothing
                    Dim xEl = New XElement(xElem)
                    xRootElement.Add(xEl)
            End Select

            ' The VB Value property on a sequence sets only the first matching element inside the
            ' group element.
            xDoc.Root.Element(xRoot).Elements(xElem).Value = xElemValue
            xDoc.Save(xmlFile)
        Catch uaex As UnauthorizedAccessException
            MessageBox.Show(New Form With {.TopMost = True}, uaex.Message, processID, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the search-by combo box with three filter names from the language table and selects
    ''' the one stored in APPSetting.ProgrammeFilternNach: 2 is file name, 3 display name, 4
    ''' offline, and any other value file name.
    ''' </summary>
    Public Sub SetSearchSource(cb As CustomComboBox)
        Try
            ' The handler is detached while the data source and text are set, so filling the box
            ' does not count as a user choice and does not clear the filter; it is attached again
            ' at the end.
            RemoveHandler cb.SelectedIndexChanged, AddressOf CbSearchBy_SelectedIndexChanged

            cb.DataSource = New BindingSource(New String() {Lng.Registerkarten(6), Lng.Registerkarten(7), Lng.Registerkarten(8)}, Nothing)

            Select Case APPSetting.ProgrammeFilternNach
                Case 2
                    cb.Text = Lng.Registerkarten(6)   'Dateiname
                Case 3
                    cb.Text = Lng.Registerkarten(7)   'Anzeigename
                Case 4
                    cb.Text = Lng.Registerkarten(8)   'Offline
                Case Else
                    cb.Text = Lng.Registerkarten(6)   'Dateiname
            End Select

            AddHandler cb.SelectedIndexChanged, AddressOf CbSearchBy_SelectedIndexChanged
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of SetSearchSource: clears the filter text and stores 2, 3 or 4 in
    ''' ProgrammeFilternNach for the chosen text, with 2 for any unknown text.
    ''' </summary>
    Public Sub CbSearchBy_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim cb As CustomComboBox = sender
            FrmHaupt.tbx_PPFilter.Text = ""
            Select Case cb.Text
                Case Lng.Registerkarten(6)  'Dateiname
                    APPSetting.ProgrammeFilternNach = 2
                Case Lng.Registerkarten(7)  'Anzeigename
                    APPSetting.ProgrammeFilternNach = 3
                Case Lng.Registerkarten(8)  'Offline
                    APPSetting.ProgrammeFilternNach = 4
                Case Else
                    APPSetting.ProgrammeFilternNach = 2 'Dateiname
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the files under sPath with extension ext, compared case-insensitively, and searches
    ''' subfolders when sOption says so. The Where clause keeps only exact extension matches, since
    ''' a search pattern with a three-letter extension can also match longer ones. Errors return
    ''' Nothing rather than an empty sequence.
    ''' </summary>
    Public Function GetFilesByExtension(sPath As String, ext As String, sOption As SearchOption) As IEnumerable(Of String)
        Try
            Return Directory.EnumerateFiles(sPath, "*" & ext, sOption).Where(Function(x) String.Equals(Path.GetExtension(x), ext, StringComparison.InvariantCultureIgnoreCase))
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reads a public Boolean instance property by name, ignoring case, and returns its value. A
    ''' missing or non-Boolean property, or any error, gives False.
    ''' </summary>
    Public Function PropertyAnswer(cls As Object, propName As String) As Boolean
        Try
            Dim curProp As Reflection.PropertyInfo = cls.GetType().GetProperty(propName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase)
            If curProp IsNot Nothing Then
                If curProp?.PropertyType = GetType(Boolean) Then
                    Return CBool(curProp.GetValue(cls))
                End If
            End If

        Catch
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Works like PropertyAnswer but passes arguments to the getter, so indexed properties can be
    ''' read.
    ''' </summary>
    Public Function DllSendsAbort(cls As Object, propName As String, Optional arguments As Object() = Nothing) As Boolean
        Try
            Dim curProp As Reflection.PropertyInfo = cls.GetType().GetProperty(propName, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase)
            If curProp?.PropertyType = GetType(Boolean) Then
                Return CBool(curProp.GetValue(cls, arguments))
            End If
        Catch
            ' With a debugger attached, execution halts here on an error; otherwise the error
            ' gives False.
            If System.Diagnostics.Debugger.IsAttached Then Stop
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Finds an image beside a routine file that has the same base name, compared
    ''' case-insensitively, and one of the listed extensions, so "Part1.PRG" finds "part1.png".
    ''' Returns the first match in enumeration order, or Nothing when there is none, the name is
    ''' blank, or an error occurs.
    ''' </summary>
    Public Function ImageFileRoutineBased(routine As String) As String
        Dim strResult As String = Nothing
        Try
            If Not String.IsNullOrWhiteSpace(routine) Then
                Dim supportedExtensions As String() = {".PNG", ".JPG", ".JPEG", ".BMP", ".GIF", ".TIFF", ".ICO"}
                Dim path As String = IO.Path.GetDirectoryName(routine)
                Dim filenameWithoutExt As String = IO.Path.GetFileNameWithoutExtension(routine)

                strResult = (
                    From file In IO.Directory.EnumerateFiles(path)
                    Where supportedExtensions.Contains(IO.Path.GetExtension(file).ToUpper) AndAlso String.Equals(IO.Path.GetFileNameWithoutExtension(file), filenameWithoutExt, StringComparison.InvariantCultureIgnoreCase)
                    Select file
                    ).FirstOrDefault()

            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try

        Return strResult
    End Function

    ''' <summary>
    ''' Empties tempPath by deleting all its files and then all subfolders with their contents,
    ''' keeping the folder itself. Returns True only when it is empty afterwards. A missing folder
    ''' or a failed delete gives False, and for missing access rights only the message is logged.
    ''' </summary>
    Public Function RemoveAllTempData(tempPath As String) As Boolean
        Try
            If IO.Directory.Exists(tempPath) Then
                For Each f In IO.Directory.EnumerateFiles(tempPath)
                    IO.File.Delete(f)
                Next
                For Each d In IO.Directory.EnumerateDirectories(tempPath)
                    IO.Directory.Delete(d, True)
                Next
                Return (IO.Directory.EnumerateFiles(tempPath).Count = 0 AndAlso IO.Directory.EnumerateDirectories(tempPath).Count = 0)
            End If
        Catch ex As UnauthorizedAccessException
            WriteError(ex.Message, True, False)
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns an in-memory Bitmap of imgFile, or Nothing when the path is Nothing, the file is
    ''' missing or decoding fails.
    ''' </summary>
    Public Function GetImageFromFile(imgFile As String) As Image
        Try
            If imgFile IsNot Nothing AndAlso IO.File.Exists(imgFile) Then
                Dim bmp As Bitmap = Nothing
                'work around to prevent file locking
                Using stream = New IO.FileStream(imgFile, IO.FileMode.Open, IO.FileAccess.Read)
                    Using srcImg As Image = Image.FromStream(stream)
                        ' The copy is made before the Using blocks dispose the source image and
                        ' the stream, so the returned bitmap stays valid after they are closed.
                        bmp = New Bitmap(srcImg)
                    End Using
                End Using

                Return bmp
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return Nothing
    End Function

#End Region

#End Region

#End Region

End Module
