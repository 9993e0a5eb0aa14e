Imports System.IO
Imports Engine_PCDLRN.License

''' <summary>
''' Fills the licence-settings object it receives by reference and hands it back, so the caller's
''' variable and the return value carry the same data. It first works out the licence file name and
''' normalizes two folders, then copies flags, codes and the version from shared settings. Next it
''' sets fixed English messages and pulls localized texts from Lng. Last it sets the main form, the
''' images and the window position. Any exception is logged and the function returns Nothing.
''' </summary>
Partial Module mdllnformations

    Public Function AllLicenseInformations(ByRef infos As MSGBoxComments_ApplicationInformations) As MSGBoxComments_ApplicationInformations
        Try


            ' The name is chosen by checking only the application's start folder: if
            ' PCDOI_license.lic exists there it is used, otherwise the .dat name is used.
            Dim PathLicenseFile As String = IO.Path.Combine(Application.StartupPath, "PCDOI_license.lic")
            If IO.File.Exists(PathLicenseFile) = True Then
                infos.LicenseOrLicenseRequestFile = "PCDOI_license.lic"
            Else
                infos.LicenseOrLicenseRequestFile = "PCDOI_license.dat"
            End If

            infos.CodeKeyForReadLicenseOrLicenseRequest = 100
            infos.ApplicationPath = Application.StartupPath
            infos.FolderAlleUserSettings = APPSetting.FolderAlleUserEinstellungen

            ' Both folders get a trailing backslash so a file name can be appended directly, e.g.
            ' "C:\App" becomes "C:\App\", while "C:\App\" stays unchanged.
            If Not infos.ApplicationPath.EndsWith("\") Then
                infos.ApplicationPath &= "\"
            End If

            If Not infos.FolderAlleUserSettings.EndsWith("\") Then
                infos.FolderAlleUserSettings &= "\"
            End If

            infos.DebugMode = DebugMode
            infos.SoftwareCodeKey = License.gintProductCode
            infos.ApplicationMajorVersion = LicenseVersion

            infos.CommentApplicationMajorVersionIsHigherThanInLicense = "The license you are using is not matching to the product"

            infos.CommentExpiryDateExceeded = "Expiry Date Exceeded"
            ' Part 1 ends with a space and part 2 starts with one, so a number placed between them
            ' reads e.g. "The license will expire in 5 day(s).".
            infos.CommentExpiryDateWillBeExceeded1 = "The license will expire in "
            infos.CommentExpiryDateIsExceeded = "The license is expire since "
            infos.CommentExpiryDateWillBeExceeded2 = " day(s)."

            infos.CommentFalsePortlockID = "Portlock ID doesn't match to the license"

            infos.CommentFalseSoftwareCodeKey = "Wrong Software Code Key"

            ' The message title is the assembly name, so it follows the built assembly rather than
            ' a fixed text.
            infos.CommentTitle = My.Application.Info.AssemblyName
            infos.CommentItIsNotALicenseFile = "It is not a license file"
            infos.MSGBOXInfoPCDMISHasToBeStarted = "PC-DMIS has to be started!"

            With infos.LanguageStrings
                ' Lizenz and LicenseRequest fields take the same index as their suffix, e.g.
                ' LicenseRequest17 takes Lng.LicenseRequest(17).
                .Lizenz1 = Lng.Lizenz(1)
                .Lizenz2 = Lng.Lizenz(2)
                .Lizenz3 = Lng.Lizenz(3)
                .LicenseRequest1 = Lng.LicenseRequest(1)
                .LicenseRequest2 = Lng.LicenseRequest(2)
                .LicenseRequest3 = Lng.LicenseRequest(3)
                .LicenseRequest4 = Lng.LicenseRequest(4)
                .LicenseRequest5 = Lng.LicenseRequest(5)
                .LicenseRequest6 = Lng.LicenseRequest(6)
                .LicenseRequest7 = Lng.LicenseRequest(7)
                .LicenseRequest8 = Lng.LicenseRequest(8)
                .LicenseRequest9 = Lng.LicenseRequest(9)
                .LicenseRequest10 = Lng.LicenseRequest(10)
                .LicenseRequest11 = Lng.LicenseRequest(11)
                .LicenseRequest12 = Lng.LicenseRequest(12)
                .LicenseRequest13 = Lng.LicenseRequest(13)
                .LicenseRequest14 = Lng.LicenseRequest(14)
                .LicenseRequest15 = Lng.LicenseRequest(15)
                .LicenseRequest16 = Lng.LicenseRequest(16)
                .LicenseRequest17 = Lng.LicenseRequest(17)

                ' A new empty list is created on every call, so nothing from an earlier fill
                ' carries over.
                .AdditionalOptions = New List(Of String)

                ' InfoUeber fields are shifted by one: InfoUeberN takes index N+1, e.g. InfoUeber0
                ' takes 1 and InfoUeber25 takes 26.
                .InfoUeber0 = Lng.InfoUeber(1)
                .InfoUeber1 = Lng.InfoUeber(2)
                .InfoUeber2 = Lng.InfoUeber(3)
                .InfoUeber3 = Lng.InfoUeber(4)
                .InfoUeber4 = Lng.InfoUeber(5)
                .InfoUeber5 = Lng.InfoUeber(6)
                .InfoUeber6 = Lng.InfoUeber(7)
                .InfoUeber7 = Lng.InfoUeber(8)
                .InfoUeber8 = Lng.InfoUeber(9)
                .InfoUeber9 = Lng.InfoUeber(10)
                .InfoUeber10 = Lng.InfoUeber(11)
                .InfoUeber11 = Lng.InfoUeber(12)
                .InfoUeber12 = Lng.InfoUeber(13)
                .InfoUeber13 = Lng.InfoUeber(14)
                .InfoUeber14 = Lng.InfoUeber(15)
                .InfoUeber15 = Lng.InfoUeber(16)
                .InfoUeber16 = Lng.InfoUeber(17)
                .InfoUeber17 = Lng.InfoUeber(18)
                .InfoUeber18 = Lng.InfoUeber(19)
                .InfoUeber19 = Lng.InfoUeber(20)
                .InfoUeber20 = Lng.InfoUeber(21)
                .InfoUeber21 = Lng.InfoUeber(22)
                .InfoUeber22 = Lng.InfoUeber(23)
                .InfoUeber23 = Lng.InfoUeber(24)
                .InfoUeber24 = Lng.InfoUeber(25)
                .InfoUeber25 = Lng.InfoUeber(26)


                ' The setting is converted to its string form with CStr before it is stored.
                .InfoUeberIsBETAVersion = CStr(APPSetting.IsBETAVersion)
                .InfoUeberUsedCPU = APPSetting.UsedCPU

            End With

            infos.MainForm = FrmHaupt
            infos.LayoutOptionLight = False
            infos.PictureLogo = My.Resources.Hexagon_MI_RGB_hires
            ' The additional picture is cleared explicitly, so only the logo is supplied.
            infos.PictureAdditional = Nothing


            'Fix Small - Info by license check about "... form is closing, it will not exit PC-DMIS"
            infos.Window.Top = FrmHaupt.Top
            ' Records the main form's current upper-left corner in infos.Window, read at the time
            ' of this call.
            infos.Window.Left = FrmHaupt.Left


            ' The object is returned in addition to being changed through ByRef, so either one can
            ' be used.
            Return (infos)

        Catch ex As Exception
            ' Fields set before the failure stay set in the caller's infos because it is passed
            ' ByRef, even though Nothing is returned.
            Call WriteError(ex.StackTrace, True, False)
        End Try

        ' Reached only after the Catch block, so a Nothing result always means an error was
        ' logged.
        Return (Nothing)

    End Function


End Module
