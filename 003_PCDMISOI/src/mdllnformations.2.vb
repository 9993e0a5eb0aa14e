''' <summary>
''' Fills one license settings object that the caller passes in and returns it, so that license
''' checking code gets everything it needs from a single value. The object receives the license file
''' name, a code key and the product code. It also receives the startup and shared settings folders,
''' each made to end with a backslash, and the debug flag and major version. The fixed English
''' messages and localized texts from Lng are copied in, along with the main form, the logo and the
''' window position. Because the parameter is ByRef, the caller's variable is changed even when the
''' function ends early in its error handler.
''' </summary>
Module mdllnformations
    Public Function AllLicenseInformations(ByRef infos As Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations) As Engine_PCDLRN.License.MSGBoxComments_ApplicationInformations
        Try
            infos.LicenseOrLicenseRequestFile = "PCDOI_license.dat"
            infos.CodeKeyForReadLicenseOrLicenseRequest = 100
            infos.ApplicationPath = Application.StartupPath
            infos.FolderAlleUserSettings = APPSetting.FolderAlleUserEinstellungen
            ' Both folders get a trailing backslash, so a file name can be appended directly, for
            ' example "...\App" becomes "...\App\" before "PCDOI_license.dat" is added.
            If Not infos.ApplicationPath.EndsWith("\") Then infos.ApplicationPath &= "\"
            If Not infos.FolderAlleUserSettings.EndsWith("\") Then infos.FolderAlleUserSettings &= "\"
            infos.DebugMode = DebugMode
            infos.SoftwareCodeKey = License.gintProductCode
            infos.ApplicationMajorVersion = LicenseVersion


            ' These texts are fixed English, unlike the Lng strings below. The messages ending or
            ' starting with a space are a prefix and a suffix meant to surround a value.
            infos.CommentApplicationMajorVersionIsHigherThanInLicense = "The license you are using is not matching to the product"
            infos.CommentExpiryDateExceeded = "Expiry Date Exceeded"
            infos.CommentExpiryDateWillBeExceeded1 = "The license will expire in "
            infos.CommentExpiryDateIsExceeded = "The license is expire since "
            infos.CommentExpiryDateWillBeExceeded2 = " day(s)."
            infos.CommentFalsePortlockID = "Portlock ID doesn't match to the license"
            infos.CommentFalseSoftwareCodeKey = "Wrong Software Code Key"
            infos.CommentTitle = My.Application.Info.AssemblyName
            infos.CommentItIsNotALicenseFile = "It is not a license file"
            infos.MSGBOXInfoPCDMISHasToBeStarted = "PC-DMIS has to be started!"
            With infos.LanguageStrings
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
                ' A new empty list is made on each call, so options left from an earlier call are
                ' dropped.
                .AdditionalOptions = New List(Of String)


                ' The property numbering is one lower than the Lng index: InfoUeber0 takes entry 1
                ' and InfoUeber25 takes entry 26.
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
                .InfoUeberIsBETAVersion = APPSetting.IsBETAVersion
                .InfoUeberUsedCPU = APPSetting.UsedCPU
            End With
            infos.MainForm = FrmHaupt
            infos.LayoutOptionLight = False
            infos.PictureLogo = My.Resources.Hexagon_MI_RGB_hires

            infos.PictureAdditional = Nothing

            ' Top and Left are copied from FrmHaupt when this runs, so moving the form later does
            ' not update them.
            infos.Window.Top = FrmHaupt.Top
            infos.Window.Left = FrmHaupt.Left
            Return infos
        Catch ex As Exception
            ' After the stack trace is logged, the function returns the type's default value.
            ' Fields already set through the ByRef parameter stay set.
            WriteError(ex.StackTrace, True, False)
        End Try
    End Function
End Module
