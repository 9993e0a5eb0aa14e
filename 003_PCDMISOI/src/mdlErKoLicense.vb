' Checks whether the license file in a given folder carries an expiry that has not yet passed. Its
' first four bytes choose between two layouts: one is decrypted with RijndaelManaged using the
' module's fixed Key and IV, the other is read as text with its eighth line decoded by
' cStringCodierenEnkodieren.Decrypt. Either way the expiry text lands in the module-level
' Ablaufdatum, which is then compared with today.
Imports System.Security.Cryptography
Imports System.IO
Module mdlErKoLicense
    ReadOnly RMCrypto As New RijndaelManaged
    ReadOnly Key As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
    ReadOnly IV As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    ''' <summary>
    ''' These fields live at module level, so if a later call finds no readable expiry, Ablaufdatum
    ''' still holds the value from the previous call.
    ''' </summary>
    Dim ErKoLicFile As String = ""
    Dim Ablaufdatum As String
    Dim sAblaufdatum As String

    ''' <summary>
    ''' A missing folder or file, an unreadable expiry, or any caught exception all give False.
    ''' </summary>
    Public Function ErKoLicenseValid(ErKoPath As String) As Boolean
        Dim bOK = True
        Try
            If Not Directory.Exists(ErKoPath) Then Exit Try
            If Not File.Exists(Path.Combine(ErKoPath, "PCDERKON_NET_license.dat")) Then Exit Try
            ErKoLicFile = Path.Combine(ErKoPath, "PCDERKON_NET_license.dat")
            Dim IsNet2Format = Net2Format(ErKoLicFile)
            If IsNet2Format Then
                If IsNet2Format = bOK Then
                    Dim slicenseencrypted = EncodeFile(ErKoLicFile)

                    If Not IsNothing(slicenseencrypted) Then
                        Dim sliclist As New List(Of String)
                        For r = 0 To slicenseencrypted.Split(vbCrLf).Length - 1
                            sliclist.Add(slicenseencrypted.Split(vbCrLf)(r).Trim)
                        Next
                        ' Index 7 is the eighth decrypted line; with fewer lines the outer catch
                        ' runs and False is returned.
                        Ablaufdatum = sliclist(7)
                    End If
                End If
            Else
                ' In this layout seven lines are skipped and the eighth holds the encoded expiry,
                ' which is passed to Decrypt with "=" appended.
                Using stLoadData As New StreamReader(ErKoLicFile, True)
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    stLoadData.ReadLine()
                    sAblaufdatum = stLoadData.ReadLine.ToString
                    Ablaufdatum = Trim(cStringCodierenEnkodieren.Decrypt(sAblaufdatum & "=", 6453))
                End Using
            End If
            Select Case Ablaufdatum
                ' Only these two exact texts are accepted without a date check.
                Case "unbegrenzt", "unbegrenzt gültig"
                    Return True
                Case Else
                    Try
                        ' The text is read as a de-DE date and converted to the current culture.
                        ' Because Today is midnight and the test is <=, the expiry day itself
                        ' still counts as valid, and text that fails to convert gives False.
                        Dim dteGueltig As Date = ConvertDateTimeToCulture(Ablaufdatum, "de-DE", Globalization.CultureInfo.CurrentCulture.Name)
                        Dim dteHeute = Today
                        If dteHeute.ToOADate <= dteGueltig.ToOADate Then Return True
                    Catch ex As Exception
                        Return False
                    End Try
            End Select
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Despite its name, this decrypts the whole file and returns the plain text, or Nothing on any
    ''' failure such as a wrong key or bad padding. Disposing the reader also closes the
    ''' CryptoStream and the FileStream beneath it.
    ''' </summary>
    Public Function EncodeFile(sFile As String) As String
        Try
            Dim fso = New FileStream(sFile, FileMode.Open, FileAccess.Read)
            Dim sclear = String.Empty
            ' AES Descrypter
            Dim decryptor As ICryptoTransform = RMCrypto.CreateDecryptor(Key, IV)
            Dim cryptostream1 As New CryptoStream(fso, decryptor, CryptoStreamMode.Read)
            Using reader As New StreamReader(cryptostream1)
                sclear = reader.ReadToEnd()
            End Using
#Disable Warning BC42024 ' Unnötiger Konvertierungsvorgang "CType".
            Return CType(sclear, String)
#Enable Warning BC42024 ' Unnötiger Konvertierungsvorgang "CType".
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Compares the first four bytes with two fixed signatures. A file shorter than four bytes
    ''' leaves the rest of the buffer as zeros, and an unreadable file returns False.
    ''' </summary>
    Private Function Net2Format(filepath As String) As Boolean
        Try
            Using fs As New FileStream(filepath, FileMode.Open, FileAccess.Read)
                Dim bytes As Byte() = New Byte(3) {}
                fs.Read(bytes, 0, 4)

                Return bytes.SequenceEqual(New Byte() {&H5B, &HFD, &HAA, &HCF}) Or
                    bytes.SequenceEqual(New Byte() {&H1, &HEC, &HFE, &H84})
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
