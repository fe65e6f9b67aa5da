''' <summary>Front reports, the export of sale data (frmExportDataOption), the airport and AOT links, through the public class.</summary>
Public Class ReportAndExportTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly standInLog As New StandInLogFile()

    <Fact>
    Public Sub ExportFile_ExportSaleToTextFile_OffersUsageStockAndSaleInTheDialog()
        UseAirport()
        ' This is shared static state, so Dispose sets it back to False. Otherwise the next test
        ' would start with the usage-stock option still on.
        clsUtilData.CMCPMS_ExportUsageStockToTextFile = True
        Dim manager As POSMainManageTransaction = db.NewManager()
        Assert.True(manager.ExportFile_HasDisplayExportSaleToTextFileButton())

        Dim shown As Boolean = False
        ' The answer is keyed by the form name. The handler records that the dialog appeared,
        ' clicks the airport export and then cancels to close the form. So the log should hold
        ' only the airport export.
        Answering(Sub() manager.ExportFile_ExportSaleToTextFile(),
                  Answer("frmExportDataOption", Sub(f)
                                                    shown = True
                                                    Control(Of Button)(f, "xcmdExportTextFileToAirport").PerformClick()
                                                    Control(Of Button)(f, "xcmdCancel").PerformClick()
                                                End Sub))

        Assert.True(shown)
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("Airport_ExportSaleDataToTextFile"))
        ' The usage-stock button was never pressed, so the manual usage-stock export must not
        ' appear even though its option was offered.
        Assert.DoesNotContain(standInLog.Lines(), Function(l) l.Contains("PMSComanche_ManualExportUsageStock"))
    End Sub

    <Fact>
    Public Sub ExportFile_ExportSaleToTextFile_NothingConfiguredNoButtonAndNoExport()
        ' No airport property, flag or export system type is set, so there is no export option at
        ' all.
        Dim manager As POSMainManageTransaction = db.NewManager()

        Assert.False(manager.ExportFile_HasDisplayExportSaleToTextFileButton())
        manager.ExportFile_ExportSaleToTextFile()

        ' The log is empty, which shows the export call did nothing when the button is not
        ' offered.
        Assert.Empty(standInLog.Lines())
    End Sub

    <Fact>
    Public Sub ExportFile_ExportSaleToTextFile_OneOptionRunsWithoutTheDialog()
        ' AOT export is the only configured option, so the call runs at once and no dialog answer
        ' is supplied.
        clsUtilData.POSExportToOtherSystem.ExportForSystemType = ExportDataToOtherSystemType.AOT_Export
        Dim manager As POSMainManageTransaction = db.NewManager()

        Assert.True(manager.ExportFile_HasDisplayExportSaleToTextFileButton())
        manager.ExportFile_ExportSaleToTextFile()

        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("AOT_SetConfigSetting"))
    End Sub

    <Fact>
    Public Sub Airport_ExportSaleDataToTextFile_RunsOnlyWhenThePropertyIsOn()
        ' The same manager is used before and after UseAirport. The feature check therefore
        ' follows the front state reloaded by UseAirport, not state captured when the manager was
        ' made.
        Dim manager As POSMainManageTransaction = db.NewManager()
        Assert.False(manager.Airport_HasExportSaleDataFeature())
        manager.Airport_ExportSaleDataToTextFile()
        Assert.Empty(standInLog.Lines())

        UseAirport()
        Assert.True(manager.Airport_HasExportSaleDataFeature())
        manager.Airport_ExportSaleDataToTextFile()
        Assert.Contains(standInLog.Lines(), Function(l) l.Contains("Airport_ExportSaleDataToTextFile"))
    End Sub

    <Fact>
    Public Sub AOT_LogInLogOutAndConfig_GoThroughTheAOTLink()
        Dim manager As POSMainManageTransaction = db.NewManager()

        Assert.True(manager.AOT_LogInToAOTSystem())
        Assert.True(manager.AOT_LogOutToAOTSystem())
        manager.AOT_SetShopAndComputerConfig()

        ' Each log line is split on tabs. The part after the last dot of the second field is the
        ' member that ran, so a second field "x.AOT_SendLogIn" gives "AOT_SendLogIn". The three
        ' names must appear in call order.
        Assert.Equal({"AOT_SendLogIn", "AOT_SendLogOut", "AOT_SetConfigSetting"}, standInLog.Lines().Select(Function(l) l.Split(ControlChars.Tab)(1).Split("."c).Last()).ToArray())
    End Sub

    <Fact>
    Public Sub Reports_OpenEachReportForTheLoggedInStaff()
        Dim manager As POSMainManageTransaction = db.NewManager()
        ' There are fourteen report calls, run in turn with the manager's logged-in staff.
        Dim calls As New List(Of Action) From {
            AddressOf manager.DisplayFrontReport, AddressOf manager.Report_HistoryOfOrder, AddressOf manager.Report_PrintBillDetail,
            AddressOf manager.Report_FrontStock, AddressOf manager.Report_TelralixFrontStock, AddressOf manager.Report_CompleteSession,
            AddressOf manager.Report_AllSessionInOneDay, AddressOf manager.Report_OrderBookRecord, AddressOf manager.Report_ReturnProduct,
            AddressOf manager.Report_SumamrySaleByTimeRange, AddressOf manager.Report_SaleByProduct, AddressOf manager.Report_Philippines_POSXReading,
            AddressOf manager.Report_Philippines_POSZReading, AddressOf manager.Deposit_DisplayProductFromDepositReport}

        For Each c As Action In calls
            c()
        Next

        Dim lines As String() = standInLog.Lines()
        ' There must be exactly one log line per call, all going to POSDisplayFrontReport and each
        ' ending with the logged-in staff's ID.
        Assert.Equal(calls.Count, lines.Length)
        Assert.All(lines, Sub(l) Assert.Contains("POSDisplayFrontReport.", l))
        Assert.All(lines, Sub(l) Assert.EndsWith("iStaffID=" & FrontDatabase.StaffID, l))
        ' The second fields are distinct, so no two report calls land on the same member.
        Assert.Equal(calls.Count, lines.Select(Function(l) l.Split(ControlChars.Tab)(1)).Distinct().Count())
    End Sub

    Private Sub UseAirport()
        ' This writes the Using_Airport_PMS program property with value 1, then reloads the front
        ' state so managers see the new property.
        db.Execute("Insert Into ProgramProperty(PropertyID, PropertyValue, PropertyTextValue) Values(@p0, 1, '')", CInt(POSProgramPropertyType.Using_Airport_PMS))
        db.LoadFrontState()
    End Sub


    ''' <summary>
    ''' Dispose also resets the static CMCPMS flag that one test sets, because static values outlive
    ''' this instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        standInLog.Dispose()
        clsUtilData.CMCPMS_ExportUsageStockToTextFile = False
        db.Dispose()
    End Sub
End Class
