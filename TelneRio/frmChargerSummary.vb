Imports TorvaNo
Imports TorvaNo.Charging
Imports TorvaNo.Utilities
Imports TorvaNo.Communications
Imports TorvaNo.Communications.AbstractCharger

''' <summary>
''' Shows a charger's summary from its latest charge record: the lifetime totals the charger
''' keeps and the outcome of the last charge. Captions are the grids' HDCOL_* column headers and
''' values are formatted as the event grids show them.
''' </summary>
Public Class frmChargerSummary

    ''' <summary>
    ''' Fills the form; call once, before ShowDialog.
    ''' </summary>
    Public Sub InitializeValue(ByVal serialNumber As String, ByVal chargeEvent As QuiQClubDataBase.ChargeEventStruct)
        Dim sts As StatusStrings = StatusStrings.GetSingleton()
        Dim ls As New LangString

        lblSerialNumber.Text = ls.GetString("HDCOL_CHRG_SN") & ":  " & serialNumber

        With chargeEvent
            AddLine(tlpTotals, "HDCOL_TOT_CHARGES", .nTotCharges)
            AddLine(tlpTotals, "HDCOL_TOT_COMPLETE_CHARGES", .nTotCompleteCharges)
            AddLine(tlpTotals, "HDCOL_TOT_COMPLETE_EQCHARGES", .nTotCompleteEqCharges)
            AddLine(tlpTotals, "HDCOL_TOT_AH", String.Format("{0:F2}", TorvaNo.Utilities.Q2(.nTotChgAH)))
            ' Lifetime duration in days to six decimals, as in the grids.
            AddLine(tlpTotals, "HDCOL_TOT_CHARGEDURSEC", String.Format("{0:F6}", .nTotChgDurationSec / NUMSECSINDAY))
            AddLine(tlpTotals, "HDCOL_TOT_TERMALG_DISABLE", .nTotTerminatedAlgDisable)
            AddLine(tlpTotals, "HDCOL_TOT_TERMAC_FAIL", .nTotTerminatedACFail)
            AddLine(tlpTotals, "HDCOL_TOT_TERMEXT_DISABLE", .nTotTerminatedExtDisable)
            AddLine(tlpTotals, "HDCOL_TOT_TERMDC_OUTOFRANGE", .nTotTerminatedDCOutOfRange)
            AddLine(tlpTotals, "HDCOL_TOT_MAINT_CYCLE", .nTotMaintenanceCycles)
            AddLine(tlpTotals, "HDCOL_TOT_EXCEP_ACBROWNOUT", .nTotExceptionACBrownout)
            AddLine(tlpTotals, "HDCOL_TOT_EXCEP_ACOUTOFRANGE", .nTotExceptionACOutOfRange)
            AddLine(tlpTotals, "HDCOL_TOT_EXCEP_ACUNDERTEMP", .nTotExceptionACUnderTemp)
            AddLine(tlpTotals, "HDCOL_TOT_EXCEP_THERMCUTBACK", .nTotExceptionThermalCutback)
            AddLine(tlpTotals, "HDCOL_TOT_EXCEP_THERMSHUTDOWN", .nTotExceptionThermalShutdown)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_LOWBATTVOLT", .nTotFaultLowBatteryVoltage)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_HIGHBATTVOLT", .nTotFaultHighBatteryVoltage)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_CHARGETIMEOUT", .nTotFaultChgTimeout)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_OVERTEMP", .nTotFaultOverTemp)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_BATTERYDEFECTIVE", .nTotFaultBatteryDefective)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_QUIQINTERNAL", .nTotFaultQuiQInternal)
            AddLine(tlpTotals, "HDCOL_TOT_FAULT_BATTERYTEMP", .nTotFaultBatteryTemp)

            AddLine(tlpLastCharge, "HDCOL_EVENT_NUM", .nEventNum)
            AddLine(tlpLastCharge, "HDCOL_TIMEDOWNLOAD", .timeUpload)
            AddLine(tlpLastCharge, "HDCOL_ALG_IDVER", SortedDataGridView.GetAlgIDVerString(.nAlgID, .nAlgVer))
            ' Duration in hours to five decimals, as in the grids.
            AddLine(tlpLastCharge, "HDCOL_CHARGEDURSEC", String.Format("{0:F5}", .nChgDurationSec / NUMSECSINHOUR))
            AddLine(tlpLastCharge, "HDCOL_CHARGE_AH", String.Format("{0:F2}", TorvaNo.Utilities.Q2(.nChgAH)))
            AddLine(tlpLastCharge, "HDCOL_CHG_STATUSFINAL", sts.GetChargeStatusString(CType(.nChgStatusFinal, QuiqCharger.ChargeStatus)))
            AddLine(tlpLastCharge, "HDCOL_CHG_FAULTSFINAL", sts.GetChargeFaultString(CType(.nChgFaultsFinal, QuiqCharger.ChargeFaults)))
            AddLine(tlpLastCharge, "HDCOL_CHG_EXCEPTIONSFINAL", sts.GetChargeExceptionString(CType(.nChgExceptionsFinal, QuiqCharger.ChargeExceptions)))
            AddLine(tlpLastCharge, "HDCOL_TERMINATION_REASON", sts.GetTerminationReason(.nTerminationReason))
        End With
    End Sub

    ''' <summary>
    ''' Appends one caption/value row; the caption is the LangString text of strKey.
    ''' </summary>
    Private Sub AddLine(ByVal tlp As TableLayoutPanel, ByVal strKey As String, ByVal value As Object)
        Dim ls As New LangString
        Dim lblCaption As New Label
        lblCaption.AutoSize = True
        lblCaption.Text = ls.GetString(strKey)
        Dim lblValue As New Label
        lblValue.AutoSize = True
        lblValue.ForeColor = Color.White
        lblValue.Text = CStr(value)
        tlp.Controls.Add(lblCaption)
        tlp.Controls.Add(lblValue)
    End Sub

End Class
