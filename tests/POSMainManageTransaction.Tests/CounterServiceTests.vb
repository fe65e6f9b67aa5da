''' <summary>The GARLARIA counter-service and privilege screens and the PTT loyalty calls, through the public class.</summary>
Public Class CounterServiceTests
    Implements IDisposable

    Private ReadOnly db As New FrontDatabase()
    Private ReadOnly logPath As String = Path.Combine(Path.GetTempPath(), "pos-standin-" & Guid.NewGuid().ToString("N") & ".log")
    Private ReadOnly previousLogPath As String = Environment.GetEnvironmentVariable("POS_STANDIN_LOG")

    Public Sub New()
        Environment.SetEnvironmentVariable("POS_STANDIN_LOG", logPath)
    End Sub

    <Fact>
    Public Sub PTT_Loyalty_CallsTheLoyaltySystemOnlyWhenTheFeatureIsOn()
        Dim manager = db.NewManager()
        manager.PTT_Loyalty_ManageLoyalty()
        Assert.Empty(LogLines())

        clsUtilData.POSPTTProperty.HasLoyaltyFeature = True
        manager.PTT_Loyalty_ManageLoyalty()
        manager.PTT_Loyalty_ReSendUnSuccessDataToLoyaltySystem()
        Dim lines = LogLines()
        Assert.Equal(2, lines.Length)
        Assert.Contains("PTTLoyalty_ManagePTTLoyalty", lines(0))
        Assert.Contains("PTTLoyalty_RunReSendUnSuccessDataToLoyaltyProcess", lines(1))
    End Sub

    <Fact>
    Public Sub GARLARIA_CounterServiceFeature_AsksForTheInvoiceNumberBeforeSearching()
        Dim message As String = Nothing
        OnForm("frmCounterService", Sub(f)
                                        OnForm("frmPOSMessage", Sub(m)
                                                                    message = Control(Of Label)(m, "lblMessage").Text
                                                                    Control(Of Button)(m, "btnOK").PerformClick()
                                                                End Sub)
                                        Control(Of TextBox)(f, "txtInvoiceNo").Text = ""
                                        Control(Of Button)(f, "xcmdSearchInvoice").PerformClick()
                                        Control(Of Button)(f, "cmdClose").PerformClick()
                                    End Sub)

        db.NewManager().GARLARIA_CounterServiceFeature()

        Assert.Equal("กรุณาใส่หมายเลข Invoice No. ก่อน", message)
        Assert.Empty(LogLines())
    End Sub

    <Fact>
    Public Sub GARLARIA_MemberUsePrivilege_RefusesToSaveWithNoPrivilegePicked()
        Dim message As String = Nothing
        OnForm("frmGARLARIAUsePrivilege", Sub(f)
                                              OnForm("frmPOSMessage", Sub(m)
                                                                          message = Control(Of Label)(m, "lblMessage").Text
                                                                          Control(Of Button)(m, "btnOK").PerformClick()
                                                                      End Sub)
                                              Control(Of Button)(f, "xcmdUsePrivilege").PerformClick()
                                              Control(Of Button)(f, "xcmdClose").PerformClick()
                                          End Sub)

        db.NewManager().GARLARIA_MemberUsePrivilege()

        Assert.Contains("คุณยังไม่ได้ใส่รายการที่ใช้", message)
        Assert.Equal(0L, CLng(db.Query("Select Count(*) From OrderTransactionFront").Rows(0)(0)))
    End Sub

    Private ReadOnly timers As New List(Of Timer)

    Private Sub OnForm(ByVal formName As String, ByVal answer As Action(Of Form))
        Dim timer As New Timer With {.Interval = 100}
        timers.Add(timer)
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If f.Name = formName Then
                                           timer.Stop()
                                           answer(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function Control(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Private Function LogLines() As String()
        Return If(File.Exists(logPath), File.ReadAllLines(logPath), New String() {})
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each t In timers
            t.Dispose()
        Next
        Environment.SetEnvironmentVariable("POS_STANDIN_LOG", previousLogPath)
        If File.Exists(logPath) Then File.Delete(logPath)
        db.Dispose()
    End Sub
End Class
