Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Drives the started site (start.sh) over HTTP as a browser posts it, each test on fresh sample data.
Public Class DutyViewTests
    Private ReadOnly site As New SiteClient
    ''' <summary>
    ''' This is Shared and computed once per run, so every test looks up rows of the same day even
    ''' if the run crosses midnight.
    ''' </summary>
    Private Shared ReadOnly Tomorrow As Date = Date.Today.AddDays(1)

    Public Sub New()
        ' xUnit builds a new instance for each test, so the sample data is reloaded before every
        ' test. The tests share one database, which is why the assembly attribute turns off
        ' parallel runs.
        SiteClient.ResetDatabase()
        ' Schedule 1 is the schedule whose rows the tests click, post and query.
        site.Open("DutyView.aspx?dpSlno=1")
    End Sub

    'Who holds the duty of that date and shift at that location, with its duty type and remarks.
    Private Shared Function Holder(ByVal dutyDate As Date, ByVal location As String) As String
        ' DISTINCT folds the rows of one duty at a location into one line. If the location had two
        ' different holders, Query would join them with ",", and an equality assertion would fail.
        ' A NULL remark gives an empty tail, as in "E001 NR ".
        Return SiteClient.Query("SELECT DISTINCT EM_CODE || ' ' || DUTYTYPE || ' ' || COALESCE(REMARKS, '') FROM HK_DUTYPLANDETL WHERE DPD_SDATE = @p0 AND HLC_LOCATION = @p1", dutyDate, location)
    End Function

    <Fact>
    Public Sub OpeningTheScheduleListsItsRowsInDateOrderWithRoomsAndLocations()
        ' Each grid row carries a hidden hdnDpDate field in dd/MM/yyyy form. The regex takes its
        ' value attribute so the row dates can be counted and ordered.
        Dim dates As List(Of Date) = (From m As Match In Regex.Matches(site.Html, "hdnDpDate""[^>]*value=""([^""]*)""")
                                      Select Date.ParseExact(m.Groups(1).Value, "dd/MM/yyyy", Nothing)).ToList()
        Assert.Equal(9, dates.Count)
        ' Comparing the list with its sorted copy proves the rows come in ascending date order.
        Assert.Equal(dates.OrderBy(Function(d) d), dates)
        Assert.Contains("WARD A, WARD B", site.Html)
        Assert.Contains("NS2-201, NS2-202", site.Html)

        ' An empty dpSlno must still render the page heading, but with no grid rows.
        site.Open("DutyView.aspx?dpSlno=")
        Assert.Contains("Schedule Detailed View", site.Html)
        Assert.DoesNotContain("hdnDpDate", site.Html)
    End Sub

    <Fact>
    Public Sub TransferHandsTheDutyToAnEmployeeOfTheSchedule()
        site.ClickRow(Tomorrow, "E001", "imBtnDtTra")
        Assert.Contains("showTrasferDiv();", site.Html)
        ' Assert.Equal on arrays checks the order of the options as well as their members.
        Assert.Equal({"E003", "E004", "E005"}, site.Options("CmpEmp"))
        site.Post("__EVENTTARGET", "btnTransfer", "CmpEmp", "E003")
        Assert.Contains("ShowError('Info','Duty Transferred Successfully')", site.Html)
        ' WARD A and WARD B must both change hands, because MoveDuty updates every row of E001's
        ' duty on that date and shift.
        Assert.Equal("E003 TR TRANSFERRED DUTY FROM ANITA JOSE", Holder(Tomorrow, "WARD B"))
        Assert.Equal("E003 TR TRANSFERRED DUTY FROM ANITA JOSE", Holder(Tomorrow, "WARD A"))
        Assert.Contains("TRANSFERRED DUTY FROM ANITA JOSE", site.Html)
    End Sub

    <Fact>
    Public Sub ExtraDutyHandsTheDutyToAnyHousekeepingEmployee()
        site.ClickRow(Tomorrow, "E001", "imBtnDtTra")
        ' Ticking chkExDuty takes the receiver from cmbExtrDutyEmp instead of CmpEmp. So E006, who
        ' is not on the schedule, gets the duty, with type TX.
        site.Post("__EVENTTARGET", "btnTransfer", "chkExDuty", "on", "cmbExtrDutyEmp", "E006")
        Assert.Contains("ShowError('Info','Duty Transferred Successfully')", site.Html)
        Assert.Equal("E006 TX EXTRA DUTY FROM ANITA JOSE", Holder(Tomorrow, "WARD A"))
        Assert.Contains("GEORGE PAUL", site.Html)
    End Sub

    <Fact>
    Public Sub ExchangeSwapsTwoDuties()
        site.ClickRow(Tomorrow, "E001", "imBtnDtExchange")
        Assert.Contains("shoExchangeDiv();", site.Html)
        ' Posting with tempDate as the event target sets the other side's date and shift E before
        ' the swap partner list is read.
        site.Post("__EVENTTARGET", "tempDate", "txtExDate", SiteClient.Day(Tomorrow), "cmbExShift", "E")
        Assert.Equal({"E003", "E004", "E005"}, site.Options("cmbExEmploye"))
        site.Post("__EVENTTARGET", "btnSaveEx", "cmbExEmploye", "E003")
        Assert.Contains("ShowError('Info','Duty Exchanged Successfully')", site.Html)
        Assert.Equal("E003 EX EXCHANGE DUTY WITH ANITA JOSE", Holder(Tomorrow, "WARD A"))
        ' Each side of the swap gets its own remark: E003 takes WARD A, and E001 takes E003's ICU
        ' duty with a different text.
        Assert.Equal("E001 EX EXCHENGE DUTY WITH E003", Holder(Tomorrow, "ICU"))
    End Sub

    <Fact>
    Public Sub LeaveMarksTheDutyOnLeave()
        Dim day2 As Date = Date.Today.AddDays(2)
        ' The leave goes in through the hidden fields, without clicking a row: E003, two days
        ' ahead, shift E.
        site.Post("__EVENTTARGET", "btnSaveLeave", "hidDpSlnoLeave", "1", "hidLeaveEmpCode", "E003", "hidleaveShiftCode", "E",
                  "hidLeaveDate", SiteClient.Day(day2), "CmbleaveType", "HALF_DAY", "txtLeaveRemark", "DOCTOR VISIT")
        Assert.Contains("ShowError('Info','Data Saved Successfully');", site.Html)
        ' The stored description joins the leave type's display text to the typed remark with "
        ' -".
        Assert.Equal("Y HALF_DAY Half Day Leave -DOCTOR VISIT", SiteClient.Query(
            "SELECT HDC_ONLEAVE || ' ' || HDC_LEAVETYPE || ' ' || HDC_LEAVEDESC FROM HK_DUTYPLANDETL WHERE EM_CODE = 'E003' AND DPD_SDATE = @p0", day2))
        ' Once a duty is on leave, its row no longer renders a Transfer button.
        Assert.DoesNotContain(site.RowPrefix(day2, "E003") & "imBtnDtTra", site.Html)
    End Sub

    <Fact>
    Public Sub CompleteMarkingSavesTheTickedDuties()
        site.Open("SignIn.aspx")
        ' Signing in as the supervisor grants the right to save complete marks. The clerk's
        ' refused save in the next test shows the contrast.
        site.Post("UserCode", "SUP1", "UserName", "SUPERVISOR")
        Dim day3 As Date = Date.Today.AddDays(3)
        ' E002's box for tomorrow is ticked. E004's box for day 3 is given as Nothing, so it is
        ' dropped from the form like an unticked box, and that duty stays N.
        site.Post("__EVENTTARGET", "btSave", site.RowPrefix(Tomorrow, "E002") & "ChkCompleted", "on", site.RowPrefix(day3, "E004") & "ChkCompleted", Nothing)
        Assert.Contains("ShowError('Info','Data Saved Successfully')", site.Html)
        Assert.Equal("Y", SiteClient.Query("SELECT HDC_COMPLETED FROM HK_DUTYPLANDETL WHERE EM_CODE = 'E002' AND DPD_SDATE = @p0", Tomorrow))
        Assert.Equal("N", SiteClient.Query("SELECT HDC_COMPLETED FROM HK_DUTYPLANDETL WHERE EM_CODE = 'E004' AND DPD_SDATE = @p0", day3))
        ' The re-rendered grid must show the saved box as checked.
        Assert.Contains("checked", Regex.Match(site.Html, "<input[^>]*" & Regex.Escape(site.RowPrefix(Tomorrow, "E002") & "ChkCompleted") & "[^>]*>").Value)
    End Sub

    <Fact>
    Public Sub SignedInUsersGetTheCompleteMarkingRightThatTheDatabaseGives()
        site.Open("SignIn.aspx")
        site.Post("UserCode", "SUP1", "UserName", "SUPERVISOR")
        ' hdnRights carries the right from the database: Y for this supervisor and N for the clerk
        ' below.
        Assert.Equal("Y", site.Fields()("hdnRights"))
        ' A second SiteClient has its own cookie container, so the clerk signs in on a separate
        ' session.
        Dim clerk As New SiteClient
        clerk.Open("SignIn.aspx")
        clerk.Post("UserCode", "CLK1", "UserName", "CLERK")
        Assert.Equal("N", clerk.Fields()("hdnRights"))

        'The server itself refuses the clerk's save, whatever the page posts.
        clerk.Post("__EVENTTARGET", "btSave", clerk.RowPrefix(Tomorrow, "E002") & "ChkCompleted", "on")
        Assert.Equal("N", SiteClient.Query("SELECT HDC_COMPLETED FROM HK_DUTYPLANDETL WHERE EM_CODE = 'E002' AND DPD_SDATE = @p0", Tomorrow))
    End Sub

    <Fact>
    Public Sub TransferAndExchangeRefuseWhatTheRulesRuleOut()
        ' A duty dated yesterday must be refused at transfer.
        site.ClickRow(Date.Today.AddDays(-1), "E001", "imBtnDtTra")
        site.Post("__EVENTTARGET", "btnTransfer")
        Assert.Contains("Cannot possible to transfer previous days duty", site.Html)

        site.Open("DutyView.aspx?dpSlno=1")
        site.ClickRow(Date.Today.AddDays(4), "E001", "imBtnDtTra")
        ' The duty four days ahead has no candidate employees, so the list is empty and the post
        ' is refused with a warning.
        Assert.Empty(site.Options("CmpEmp"))
        site.Post("__EVENTTARGET", "btnTransfer")
        Assert.Contains("ShowError('Warning','No Employees Found ')", site.Html)

        'Another supervisor moves E003 into the morning shift while the transfer fields are open.
        site.Open("DutyView.aspx?dpSlno=1")
        site.ClickRow(Tomorrow, "E001", "imBtnDtTra")
        ' Changing the database between page load and post means HasDuty finds the clash inside
        ' TransferDuty's transaction. That transaction is never committed, so WARD A keeps E001
        ' with no remark.
        SiteClient.Execute("UPDATE HK_DUTYPLANDETL SET SH_CODE = 'M' WHERE EM_CODE = 'E003' AND DPD_SDATE = @p0", Tomorrow)
        site.Post("__EVENTTARGET", "btnTransfer", "CmpEmp", "E003")
        Assert.Contains("ShowError('Warning','The employee already has a duty in this shift on that day')", site.Html)
        Assert.Equal("E001 NR ", Holder(Tomorrow, "WARD A"))

        site.Open("DutyView.aspx?dpSlno=1")
        site.ClickRow(Tomorrow, "E002", "imBtnDtExchange")
        site.Post("__EVENTTARGET", "tempDate", "txtExDate", SiteClient.Day(Tomorrow), "cmbExShift", "E")
        ' Clearing txtExDate before saving must be caught by the date check, and PHARMACY stays
        ' with E002.
        site.Post("__EVENTTARGET", "btnSaveEx", "txtExDate", "")
        Assert.Contains("Please Select A Date", site.Html)
        Assert.Equal("E002 NR ", Holder(Tomorrow, "PHARMACY"))
    End Sub
End Class
