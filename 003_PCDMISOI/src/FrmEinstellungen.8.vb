Imports System.ComponentModel
Imports PCDMIS_OI.BarCodeStatus
Imports PCDMIS_OI.PalletRun
Imports PCDMIS_OI.PalletRun.Multi

Partial Public Class FrmEinstellungen
    Inherits System.Windows.Forms.Form

#Region " "
#End Region

#Region "Handles..."
    ''' <summary>
    ''' Commits the grid's offsets when DialogResult is OK; otherwise rolls offsets and flags back
    ''' to the snapshots. In both cases it then reconciles the multi-pallet state and shows the main
    ''' window.
    ''' </summary>
    Private Sub FormBeenden()
        Try

            Me.Close()
            SetBarcodeFocusIfNeeded()


            If DialogResult = DialogResult.OK Then

                Dim NewList As New BindingList(Of Cls_StartOffset)

                ' Rows with a null or empty ID are dropped, so a grid with three rows, one with a
                ' blank ID, yields a two-entry list.
                For Each offset As Cls_StartOffset In DgvStartOffsets.DataSource
                    If Not String.IsNullOrEmpty(offset.ID) Then
                        NewList.Add(offset)
                    End If

                Next
                MultiPallet.DefinedOffset = NewList

                ' Order-sensitive comparison using the type's equality, so merely reordering the
                ' offsets also counts as a change and rewrites the file.
                Dim hasChange = Not NewList.ToList.SequenceEqual(oriStartOffset)
                Dim useMPChange = Not (useMPDefaultOffset = MultiPallet.UseDefinedOffset)
                Dim PallUpdt As Boolean = False

                If hasChange Then Mdl_MultiPalletHelper.DefinedOffsetsToFile()
                ' When defined offsets were just switched off, each pallet gets a fresh empty
                ' offset. PallUpdt then stops the table being refreshed twice.
                If MultiPallet.UseDefinedOffset = False Then
                    If useMPChange Then
                        For Each itm In MultiPallet.Pallets
                            itm.StartOffset = New Multi.ClsStartOffset
                        Next
                        UpdateMultiPalletTable()
                        PallUpdt = True
                    End If
                End If
                If useMPChange Then
                    If MultiPallet.UseDefinedOffset Then
                        If Not PallUpdt = True Then UpdateMultiPalletTable()
                    Else
                        ' If Pallets is Nothing, the condition evaluates to Nothing, which If
                        ' treats as False, so this is skipped.
                        If Not MultiPallet.Pallets?.Count <= 0 Then
                            With FrmHaupt.DgvMultiPallet
                                Dim y = MultiPallet.Pallets(0)
                                ' Hides the main grid's StartOffset column when defined offsets
                                ' are turned off.
                                Dim x = .Columns("StartOffset").Index
                                .Columns(x).Visible = False
                            End With
                        End If
                    End If
                End If
            Else
                ' Rollback writes the original values to both the runtime state and the app
                ' settings so the two stay in step.
                MultiPallet.DefinedOffset = New BindingList(Of Cls_StartOffset)(oriStartOffset)
                MultiPallet.UseDefinedOffset = useMPDefaultOffset
                MultiPallet.PresetDefinedOffset = useMPPresetOffset
                APPSetting.MultiplePallet.UseDefinedStartOffset = useMPDefaultOffset
                APPSetting.MultiplePallet.PresetDefinedStartOffset = useMPPresetOffset
            End If
            If MultiPallet.Use Then
                If APPSetting.MultiplePallet.Enabled = True Then

                    '([darf in Palettenlauf Parameter geändert werden?])

                    FrmHaupt.PalletControlsEnableState(APPSetting.ParameterEingabemoeglichkeitBeiPalettenlaufSperren)

                Else

                    ' Multi-pallet is disabled in the settings, so the running and at-start flags
                    ' are cleared as well.
                    MultiPallet.Use = False
                    APPSetting.MultiplePallet.UseAtStart = False

                    FrmHaupt.Register_2()

                End If
            End If
            FrmHaupt.Show()
            FrmHaupt.Refresh()
        Catch ex As Exception
            ' Failures are only logged; the window change stays partly done.
            WriteError(ex.StackTrace, True, False)
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds the main grid and loads the values of pallet 0 only when at least one pallet exists.
    ''' </summary>
    Private Sub UpdateMultiPalletTable()
        Try
            If Not MultiPallet.Pallets?.Count <= 0 Then
                FrmHaupt.SetMultiPalletDgvSource(MultiPallet.Pallets, 0)
                FrmHaupt.SetPalletValues(0)
            End If
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub Frm_Einstellungen_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Barcode reading is reactivated only when it is not started by hand, restoring the
            ' last status is enabled, and that status was active.
            If APPSetting.StartBarcodeReadingByHand = False AndAlso
               APPSetting.BarCodeStatus.ActivateLastStatus AndAlso
               APPSetting.BarCodeStatus.LastStatus Then FrmHaupt.MenueBarcodeFileReadingActivateDoubleClick()
            FrmHaupt.Show()
        Catch ex As Exception
            WriteError(ex.StackTrace, True, False)
        End Try
    End Sub

    Private Sub BtChangePath_Click(sender As Object, e As EventArgs) Handles BtChangePath.Click
        ' Hiding instead of closing skips FormClosed, so barcode restore and showing the main
        ' window are left to the path window.
        Me.Hide()
        FrmChangePath.Show()
    End Sub

#End Region

End Class
