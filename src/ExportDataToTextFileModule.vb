' Decides which export actions the current POS setup allows, then runs them.
' ExportDataFromPOSToTextFile builds an array of enabled actions. Comanche usage stock is added
' when its flag is set. Then either the Airport sale export is added, when the Airport PMS program
' property is nonzero, or, only if that is off, the AOT config setup. One action runs directly;
' two open frmExportDataOption, whose buttons call back into the Airport and AOT subs here.
' HasDisplayExportSaleToTextFileButton applies the same enabling checks to decide whether the
' entry button is shown.
Imports System.Windows.Forms

Module ExportDataToTextFileModule
    ''' <summary>
    ''' Identifies one export action; arrays of these are built by ExportDataFromPOSToTextFile and
    ''' handed to frmExportDataOption.
    ''' </summary>
    Friend Enum ExportDataTo
        Comanche_UsageStock
        Airport_ExportToTextFile
        AOT_SetShopAndComputerConfig
    End Enum


#Region "Airport"

    Friend Function Airport_HasExportSaleDataFeature(ByVal clsVariable As ClassGlobalVariable) As Boolean

        ' Reads Using_Airport_PMS from the main-category program property list; any nonzero value
        ' enables the feature and only 0 disables it.
        Dim pPMSUsed As Integer = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, CInt(POSTypeClass.POSProgramPropertyType.Using_Airport_PMS), CInt(POSTypeClass.POSIsMainORDocumentProgramProperty.IsMainCategory))
        If pPMSUsed = 0 Then
            Return False
        End If
        Return True

    End Function

    Friend Sub Airport_ExportSaleDataToTextFile(ByVal clsVariable As ClassGlobalVariable)
        ' Repeats the property check so the export is also skipped when this sub is reached from
        ' the option form with the feature off.
        Dim pPMSUsed As Integer = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, CInt(POSTypeClass.POSProgramPropertyType.Using_Airport_PMS), CInt(POSTypeClass.POSIsMainORDocumentProgramProperty.IsMainCategory))
        If pPMSUsed = 0 Then
            Exit Sub
        End If
        ' The exporter works through the database utility and connection carried by clsVariable.
        Dim clsPMS As POSExportDataToOtherSystem.POSExportDataToOtherSystem = New POSExportDataToOtherSystem.POSExportDataToOtherSystem(clsVariable.POSDBUtil, clsVariable.POSConn)
        clsPMS.Airport_ExportSaleDataToTextFile()
    End Sub


#End Region

#Region "AOT"
    Friend Sub AOT_SetShopAndConfigSetting(ByVal clsVariable As ClassGlobalVariable)
        FrontUtil.clsUtilData.POSExportToOtherSystem.AOT_SetConfigSetting()
    End Sub
#End Region

#Region "Display button"
    Friend Function HasDisplayExportSaleToTextFileButton(ByVal clsVariable As ClassGlobalVariable) As Boolean
        Dim hasDisplay As Boolean = False
        ' The Comanche flag alone decides the result when set; the Airport/AOT test runs only when
        ' it is off, e.g. Comanche off and PMS property 1 gives True.
        Dim pComanche As Boolean = FrontUtil.clsUtilData.CMCPMS_ExportUsageStockToTextFile

        If pComanche = True Then
            hasDisplay = True
        Else
            Dim pAirport As Boolean = Airport_HasExportSaleDataFeature(clsVariable) Or FrontUtil.clsUtilData.POSExportToOtherSystem.ExportForSystemType = POSTypeClass.ExportDataToOtherSystemType.AOT_Export

            If pAirport = True Then
                hasDisplay = True
            End If

        End If
        Return hasDisplay
    End Function

#End Region

    Friend Sub ExportDataFromPOSToTextFile(ByVal clsVariable As ClassGlobalVariable)

        ' Starts empty and grows by one slot per enabled action, so Length always equals the
        ' number of entries filled.
        Dim canExportFunction As ExportDataTo() = New ExportDataTo() {}
        If FrontUtil.clsUtilData.CMCPMS_ExportUsageStockToTextFile = True Then
            ' ReDim with the old Length as the new upper bound adds exactly one slot, e.g. length
            ' 0 becomes 1 and index 0 is then filled.
            ReDim Preserve canExportFunction(canExportFunction.Length)
            canExportFunction(canExportFunction.Length - 1) = ExportDataTo.Comanche_UsageStock
        End If
        ' Airport takes precedence over AOT: when both apply only Airport is added, so the array
        ' never holds more than two entries.
        If Airport_HasExportSaleDataFeature(clsVariable) = True Then
            ReDim Preserve canExportFunction(canExportFunction.Length)
            canExportFunction(canExportFunction.Length - 1) = ExportDataTo.Airport_ExportToTextFile
        ElseIf FrontUtil.clsUtilData.POSExportToOtherSystem.ExportForSystemType = POSTypeClass.ExportDataToOtherSystemType.AOT_Export Then
            ReDim Preserve canExportFunction(canExportFunction.Length)
            canExportFunction(canExportFunction.Length - 1) = ExportDataTo.AOT_SetShopAndComputerConfig
        End If

        ' No enabled action makes the call do nothing; a single action runs without asking; two
        ' (Comanche plus Airport or AOT) open the choice dialog.
        If canExportFunction.Length = 0 Then
            Exit Sub
        ElseIf canExportFunction.Length = 1 Then
            Select Case canExportFunction(0)
                Case ExportDataTo.Airport_ExportToTextFile
                    Airport_ExportSaleDataToTextFile(clsVariable)
                Case ExportDataTo.AOT_SetShopAndComputerConfig
                    AOT_SetShopAndConfigSetting(clsVariable)

                Case ExportDataTo.Comanche_UsageStock
                    POSLinkToComanche.POSLinkToComanche.PMSComanche_ManualExportUsageStock(clsVariable.POSDBUtil, clsVariable.POSConn)
            End Select
        Else
            ' Using disposes the dialog once the modal ShowDialog returns.
            Using clsFormExportData As frmExportDataOption = New frmExportDataOption(clsVariable, canExportFunction)
                clsFormExportData.ShowDialog()
            End Using
        End If
    End Sub

End Module
