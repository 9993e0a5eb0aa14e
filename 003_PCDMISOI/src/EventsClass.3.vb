Imports PCDOIAddOn_OnStartOfOperatorInterface
Imports PCDOIAddOn_AfterPartProgramWasOpen
Imports PCDOIAddOn_AfterCreatingFileForSettingsByPalletRun
Imports PCDOIAddOn_BeforeProgramStart
Imports PCDOIAddOn_BeforeClosingPartProgram
Imports PCDOIAddOn_AfterClosingPartProgram
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReader
Imports PCDOIAddOn_AfterReceivedDataFromBarCodeReaderByTextbox
Imports PCDOIAddOn_AfterClosingOfPictureForm

Partial Public Class EventsClass

#Region "AfterCreatingFileForSettingsByPalletRun"
    Public Class ClsDCAfterCreatingFileForSettingsByPalletRun

        Private Enum enmParam
            strPCDFilename
        End Enum
        Friend Shared objEventsClass As EventsClass
        ''' <summary>
        ''' Returns True only when the work list has entries and its count is a multiple of five.
        ''' Any other length leaves the entries in place and returns False.
        ''' </summary>
        Public Function hhhhSubInit(Optional ByVal blnMultiJob As Boolean = False) As Boolean
            Dim intLength As Integer
            Dim boolvorhanden As Boolean

            boolvorhanden = False
            If pobjWorkingList IsNot Nothing Then
                intLength = pobjWorkingList.Count
                If intLength > 0 Then
                    Dim i As Integer
                    Dim inta As Integer
                    Dim intsequenz As Integer
                    Dim strcomment As String
                    Dim blneinschub As Boolean

                    ' The last slot is overwritten with PCDScreenProgramList before the scan, so
                    ' that slot is never empty and is moved along with the rest. Any count that is
                    ' a multiple of five therefore returns True.
                    pobjWorkingList(intLength - 1) = AddressOf PCDScreenProgramList

                    ' CInt(n / 5) equals n / 5 only for multiples of five: 10 gives 2 = 2.0, while
                    ' 12 gives 2 against 2.4.
                    If CInt(intLength / 5) = (intLength / 5) Then

                        For inta = 1 To 5

                            ' Each non-empty slot i moves to i + intLength and slot i is emptied,
                            ' so writes reach index 2 × intLength − 1, past the current Count. Pass
                            ' inta moves the slots whose index Mod 5 equals inta − 1, with sequence
                            ' inta.
                            For i = inta - 1 To intLength - 1 Step 5

                                If pobjWorkingList(i) IsNot Nothing Then

                                    boolvorhanden = True

                                    intsequenz = -1
                                    blneinschub = False
                                    strcomment = ""

                                    Select Case inta
                                        Case 1
                                            strcomment = "SubInitVariablesAll"
                                            intsequenz = 1

                                        Case 2
                                            strcomment = "SubCheckPort"
                                            intsequenz = 2

                                        Case 3
                                            strcomment = "SubLadeStrukturen"
                                            intsequenz = 3

                                        Case 4
                                            strcomment = "SubLaodPalett"
                                            intsequenz = 4

                                        Case 5
                                            strcomment = "StartForm"
                                            intsequenz = 5

                                    End Select

                                    If intsequenz = -1 Then GoTo weitermachen

                                    ' The four parallel lists move in step: delegate, comment,
                                    ' sequence and insert flag. The source slot is reset to
                                    ' Nothing, "", 0 and False. With five entries, slot 4 ends up
                                    ' in slot 9 with sequence 5.
                                    pobjWorkingList(i + intLength) = pobjWorkingList(i)
                                    pobjWorkingList(i) = Nothing

                                    pobjWorkingListComment(i + intLength) = pobjWorkingListComment(i)
                                    pobjWorkingListComment(i) = ""

                                    pobjWorkingListSequenz(i + intLength) = intsequenz
                                    pobjWorkingListSequenz(i) = 0

                                    pobjWorkingListInsert(i + intLength) = blneinschub
                                    pobjWorkingListInsert(i) = False

weitermachen:

                                End If

                            Next

                        Next

                    Else



                    End If

                    ' The sort flag is raised whenever the list had entries, even when the count
                    ' was not a multiple of five and nothing moved.
                    pblnSortList = True

                End If
            End If

            Return boolvorhanden

        End Function
        Friend Shared pobjEventsClass As EventsClass
    End Class
#End Region

    Public Class ClsDCAfterPartProgramWasOpen

        Private Enum enmParam

            strPCDFilename
            strDestinations

            strNameVariable
            strValue1Variable

            strNameBatchFile
            strDestinationBatchFile

            strDirName
            strFileNames

            strParts
            strTasks
            [Character]

        End Enum
        ''' <summary>
        ''' A shared field, so one value holds for every ClsDCAfterPartProgramWasOpen and is
        ''' independent of the other nested class's fields.
        ''' </summary>
        Public Shared pobjEventsClass As EventsClass

    End Class

End Class
