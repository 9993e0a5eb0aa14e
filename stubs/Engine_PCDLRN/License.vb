' Stand-in for the maker's host engine library Engine_PCDLRN: class License, the product licence
' of the program. The licence stays in force: this stand-in has no licence format, reads no key and
' accepts no file, setting, date or argument. CheckLicense always answers "not valid"; the dialogs
' say so. Nested records: LicenseInfos (the answer) and MSGBoxComments_ApplicationInformations
' (what the program hands over for the dialogs).
Namespace Engine_PCDLRN

    Public Class License

        ''' <summary>Product code of the program (the program keeps its own copy in LicenseData).</summary>
        Public Shared gintProductCode As Integer
        ''' <summary>Result-converter licence; nothing here ever sets it.</summary>
        Public Shared EKLizenzGueltig As Boolean

        ''' <summary>The answer of a licence check.</summary>
        Public Structure LicenseInfos
            Public Valid As Boolean
            ''' <summary>1 channel, 2 location, 3 company; 0 none.</summary>
            Public Volume As Integer
            ''' <summary>1 OI, 2 developer, 3 trial; 0 none.</summary>
            Public Type As Integer
            Private _expiryDate As String
            Public Property ExpiryDate As String
                Get
                    Return If(_expiryDate, "")
                End Get
                Set(value As String)
                    _expiryDate = value
                End Set
            End Property
        End Structure

        Public Structure MSGBoxComments_ApplicationInformations
            Public LicenseOrLicenseRequestFile, ApplicationPath, FolderAlleUserSettings, CommentApplicationMajorVersionIsHigherThanInLicense As String
            Public CommentExpiryDateExceeded, CommentExpiryDateWillBeExceeded1, CommentExpiryDateWillBeExceeded2 As String
            Public CommentExpiryDateIsExceeded, CommentFalsePortlockID, CommentFalseSoftwareCodeKey, CommentTitle As String
            Public CommentItIsNotALicenseFile, MSGBOXInfoPCDMISHasToBeStarted As String
            Public CodeKeyForReadLicenseOrLicenseRequest, SoftwareCodeKey, ApplicationMajorVersion As Integer
            Public DebugMode, LayoutOptionLight As Boolean
            Public MainForm As Form
            Public PictureLogo, PictureAdditional As Image
            Public LanguageStrings As MessageTexts
            Public Window As WindowPosition

            Public Structure MessageTexts
                Public Lizenz1, Lizenz2, Lizenz3, LicenseRequest1, LicenseRequest2, LicenseRequest3, LicenseRequest4 As String
                Public LicenseRequest5, LicenseRequest6, LicenseRequest7, LicenseRequest8, LicenseRequest9 As String
                Public LicenseRequest10, LicenseRequest11, LicenseRequest12, LicenseRequest13, LicenseRequest14 As String
                Public LicenseRequest15, LicenseRequest16, LicenseRequest17, InfoUeber0, InfoUeber1, InfoUeber2 As String
                Public InfoUeber3, InfoUeber4, InfoUeber5, InfoUeber6, InfoUeber7, InfoUeber8, InfoUeber9 As String
                Public InfoUeber10, InfoUeber11, InfoUeber12, InfoUeber13, InfoUeber14, InfoUeber15, InfoUeber16 As String
                Public InfoUeber17, InfoUeber18, InfoUeber19, InfoUeber20, InfoUeber21, InfoUeber22, InfoUeber23 As String
                Public InfoUeber24, InfoUeber25, InfoUeberIsBETAVersion, InfoUeberUsedCPU As String
                Public AdditionalOptions As List(Of String)
            End Structure

            Public Structure WindowPosition
                Public Top, Left As Integer
            End Structure
        End Structure

        ''' <summary>Always refuses: Valid False, no volume, no type, no expiry date.</summary>
        Public Function CheckLicense(ByRef infos As MSGBoxComments_ApplicationInformations) As LicenseInfos
            Return New LicenseInfos With {.Valid = False, .Volume = 0, .Type = 0, .ExpiryDate = ""}
        End Function

        ''' <summary>Shows that no valid licence is present and why; returns False (not licensed).</summary>
        Public Function ShowLicenseInformations(infos As MSGBoxComments_ApplicationInformations) As Boolean
            Dim file = LicenseFile(infos)
            Dim reason = If(file <> "",
                            $"{If(infos.CommentItIsNotALicenseFile, "It is not a license file")}: {file}",
                            $"No license file found ({If(infos.LicenseOrLicenseRequestFile, "")}).")
            Show(infos, "No valid license." & Environment.NewLine & reason, MessageBoxIcon.Warning)
            Return CheckLicense(infos).Valid
        End Function

        ''' <summary>About box: program, version, CPU, the about texts handed over, and the licence state.</summary>
        Public Function ShowApplicationInfos(infos As MSGBoxComments_ApplicationInformations) As Boolean
            Dim texts = infos.LanguageStrings
            Dim lines As New List(Of String) From {$"{infos.CommentTitle} {infos.ApplicationMajorVersion} ({texts.InfoUeberUsedCPU})"}
            For Each f In GetType(MSGBoxComments_ApplicationInformations.MessageTexts).GetFields()
                If f.Name.StartsWith("InfoUeber") AndAlso f.Name <> "InfoUeberUsedCPU" AndAlso f.Name <> "InfoUeberIsBETAVersion" Then
                    Dim t = CStr(f.GetValue(texts))
                    If Not String.IsNullOrWhiteSpace(t) Then lines.Add(t)
                End If
            Next
            If texts.AdditionalOptions IsNot Nothing Then lines.AddRange(texts.AdditionalOptions)
            lines.Add("License: not valid")
            Show(infos, String.Join(Environment.NewLine, lines), MessageBoxIcon.Information)
            Return True
        End Function

        Private Shared Function LicenseFile(infos As MSGBoxComments_ApplicationInformations) As String
            If String.IsNullOrEmpty(infos.LicenseOrLicenseRequestFile) Then Return ""
            For Each folder In {infos.ApplicationPath, infos.FolderAlleUserSettings}
                If Not String.IsNullOrEmpty(folder) Then
                    Dim candidate = IO.Path.Combine(folder.TrimEnd("\"c, "/"c), infos.LicenseOrLicenseRequestFile)
                    If IO.File.Exists(candidate) Then Return candidate
                End If
            Next
            Return ""
        End Function

        Private Shared Sub Show(infos As MSGBoxComments_ApplicationInformations, text As String, icon As MessageBoxIcon)
            Dim caption = If(String.IsNullOrEmpty(infos.CommentTitle), "License", infos.CommentTitle)
            If infos.MainForm IsNot Nothing AndAlso Not infos.MainForm.IsDisposed Then
                MessageBox.Show(infos.MainForm, text, caption, MessageBoxButtons.OK, icon)
            Else
                MessageBox.Show(text, caption, MessageBoxButtons.OK, icon)
            End If
        End Sub

    End Class

End Namespace
