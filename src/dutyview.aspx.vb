Imports System
Imports System.Data
Imports System.IO
Imports System.Collections.Generic
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.HttpContext
Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class HK_DutyView
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '-------------------------------------------------------------------------------------------
        '   Purpose :To load the Schedule Details of selected Schedule
        '   
        '   Input   :Schedule id   as Dp_Slno
        '
        '   Output  : none 
        '-------------------------------------------------------------------------------------------

        If Not Page.IsPostBack Then
            Dim hkbll_obj As New HouseKeepingBLL
            Dim dtEmp As New DataTable
            ' Hides the message overlay on first load so no popup shows until a row command or
            ' save opens it.
            Me.RunScript("$('#divOverlaymsg').hide();")
            ' Sets hdnRights before the grid is bound, so the page knows from the start whether
            ' the user may mark duties completed.
            GetRights()
            ' Wrapping the query value with If(..., "") turns a missing dpSlno into an empty
            ' string. Without a schedule id the page renders with no grid and no dropdowns bound.
            If If(Request.QueryString("dpSlno"), "").Trim.Length > 0 Then
                Me.RunScript("calender();")
                hidDpslno.Value = Request.QueryString("dpSlno").Trim
                ' The schedule id is kept in Session because btnTransfer_ServerClick and
                ' btnSaveEx_ServerClick reload the grid from Session("DPSLNO"), not from the query
                ' string.
                Session("DPSLNO") = Request.QueryString("dpSlno").Trim
                Me.repeaterLoad(Session("DPSLNO").ToString.Trim)

                dtEmp.Dispose()
                dtEmp = New DataTable
                ' Fills the exchange shift dropdown. Its SH_CODE value is what
                ' cmbExShift.SelectedValue later puts into the exchange employee queries and into
                ' ExchangeDuty.
                dtEmp = hkbll_obj.GetHkShift()
                cmbExShift.DataSource = dtEmp
                cmbExShift.DataTextField = "SHC_NAME"
                cmbExShift.DataValueField = "SH_CODE"
                cmbExShift.DataBind()
                dtEmp.Dispose()
                dtEmp = New DataTable
                ' GetEmployee is called with only the module code, giving the unfiltered list used
                ' for extra duty. The transfer and exchange lists instead pass a SQL condition.
                dtEmp = hkbll_obj.GetEmployee("HK", , )
                cmbExtrDutyEmp.DataSource = dtEmp
                cmbExtrDutyEmp.DataTextField = "EMPNAME"
                cmbExtrDutyEmp.DataValueField = "EMPCODE"
                cmbExtrDutyEmp.DataBind()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Saves a transfer or extra duty for the row chosen in the transfer popup. It reads the
    ''' employee, date and shift that TransferDuty put into labels and hidden fields. It checks the
    ''' date, sends the request to HouseKeepingBLL.TransferDuty and shows the reply. Then it rebinds
    ''' the grid.
    ''' </summary>
    Protected Sub btnTransfer_ServerClick(sender As Object, e As System.EventArgs) Handles btnTransfer.ServerClick
        Dim hkbll_obj As New HouseKeepingBLL
        Dim TransferDate As DateTime
        Dim genclass_obj As New GenFunction
        Dim ErrMsg As String = ""
        Dim msg As String = ""
        Dim Status As String = ""
        Dim desc As String = ""
        ' lblTranferDate was filled from the repeater's command argument by TransferDuty, so its
        ' text is in dd/MM/yyyy form.
        Dim strDutyDate As String = lblTranferDate.Text.Trim
        Dim strNewEmployee As String = ""
        Try
            If (genclass_obj.ConvertToDate(strDutyDate, TransferDate, "dd/MM/yyyy") = False) Then
                RunScript("ShowError('Warning','Error in date format ')")
                RunScript("$('#btnTransfer').attr('disabled', false);")
                Exit Sub
            End If
            ' The parsed date has no time part but Date.Now does, so today's duty is rejected as
            ' well. For example, a duty dated today is midnight, which is earlier than a click at
            ' 09:30 the same day. Only dates from tomorrow onward pass.
            If (TransferDate <= Date.Now) Then
                RunScript("ShowError('Warning','Cannot possible to transfer previous days duty ')")
                RunScript("$('#btnTransfer').attr('disabled', false);")
                Exit Sub
            End If
            'Employee can be transfer to OWN. To Existing Employee in Same Schedule. To New Employee.
            'for new employee-EX, Existing Employee-TR, 
            If (Me.chkExDuty.Checked) Then
                strNewEmployee = cmbExtrDutyEmp.Value
                Status = "TX"
                desc = "EXTRA DUTY FROM " & lblEmployee.Text & ""
            ElseIf (Me.CmpEmp.Value.Trim.Length > 0) Then
                strNewEmployee = CmpEmp.Value
                Status = "TR"
                desc = "TRANSFERRED DUTY FROM " & lblEmployee.Text & ""
            Else
                ' A postback closes the popup on the client, so it and its overlay are reopened
                ' before the warning is shown.
                RunScript("$('#divTransfer').show();")
                RunScript("$('#divOverlaymsg').show();")
                RunScript("ShowError('Warning','No Employees Found ')")
                RunScript("$('#btnTransfer').attr('disabled', false);")
                Exit Sub
            End If


            ' When the row had one shift, the shift is the label text. With several shifts the
            ' label is hidden and the value the user picked in CmbShiftSch is sent instead.
            msg = hkbll_obj.TransferDuty(hidEmpCode.Value.Trim, TransferDate, If(lblShift.Visible, lblShift.Text, CmbShiftSch.Value), strNewEmployee.Trim, hidDpslno.Value, Status, desc)
            ' The reply is read as text whose last character is a status letter. "E" means error
            ' and "S" means success. An empty reply makes Substring throw, which lands in the
            ' Catch block.
            ErrMsg = msg.Trim.Substring(msg.Trim.Length - 1)
            If ErrMsg.Trim = "E" Then
                ' Substring(0, Length - 2) drops the status letter and the character before it.
                ' For example, "Duty moved-S" (12 characters) is shown as "Duty moved". The text
                ' is placed inside a quoted JavaScript string.
                RunScript("ShowError('Warning','" & msg.Trim.Substring(0, msg.Trim.Length - 2) & "')")
                RunScript("$('#divTransfer').show();")
                RunScript("$('#divOverlaymsg').show();")
                ' On error with extra duty ticked, the client-side state of the checkbox and the
                ' dropdown visibility is restored, so the reopened popup matches what the user had
                ' chosen.
                If (Me.chkExDuty.Checked = True) Then
                    RunScript("$('#cmbExtrDutyEmp').show();$('#CmpEmp').hide();")
                    RunScript("$('#chkExDuty').attr('Data-chkstatus','C')")
                End If
                RunScript(" calender();")
            ElseIf ErrMsg.Trim = "S" Then
                RunScript("ShowError('Info','" & msg.Trim.Substring(0, msg.Trim.Length - 2) & "')")
                RunScript("$('#cmbExtrDutyEmp').hide();")
                ' After a successful save the extra-duty option is cleared on the server and its
                ' dropdown is hidden on the client.
                Me.chkExDuty.Checked = False
            End If

            ' The grid is rebound after both error and success replies, so it always reflects the
            ' stored schedule.
            Me.repeaterLoad(Session("DPSLNO").ToString.Trim)
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            genclass_obj.RunScript(Me, "ShowError('Error','Failed :" & ex.Message & "')")
        Finally
            ' Finally also runs on the Exit Sub paths inside Try, so the transfer button is
            ' re-enabled on every outcome.
            RunScript("$('#btnTransfer').attr('disabled', false);")
        End Try

    End Sub
    ''' <summary>
    ''' Saves a duty exchange between the employee of the chosen row and a partner employee. It
    ''' checks both dates and the partner, calls HouseKeepingBLL.ExchangeDuty, and shows the
    ''' status-coded reply the same way the transfer save does.
    ''' </summary>
    Protected Sub btnSaveEx_ServerClick(sender As Object, e As System.EventArgs) Handles btnSaveEx.ServerClick
        Dim hkbll_obj As New HouseKeepingBLL
        Dim exFrom As DateTime
        Dim genclass_obj As New GenFunction
        Dim chkDate As DateTime
        Dim ExWithDate As DateTime
        ' "EX" is passed to ExchangeDuty as the status code of the exchange record.
        Dim ErrStatus As String = "EX"
        Dim ErrMsg As String = ""
        Dim msg As String = ""
        Dim strExDate As String = lblshexdate.Text
        Dim strExcol As String = ""
        Dim strExdesc As String = ""
        Try
            ' An unparsable first date exits without a message. Finally still re-enables the
            ' button.
            If (genclass_obj.ConvertToDate(strExDate, exFrom, "dd/MM/yyyy") = False) Then
                Exit Sub
            End If

            ' The same midnight-versus-now comparison as the transfer, so today's duty cannot be
            ' exchanged.
            If (exFrom <= Date.Now) Then
                RunScript("ShowError('Error','Cannot possible to exchange previous days duty ')")
                RunScript("$('#btnSaveEx').attr('disabled', false);")
                Exit Sub
            End If

            ' The partner list comes from ExchangeDuty or the shift and date handlers. An empty
            ' list means no employee qualified, so the popup is reopened with a warning.
            If (cmbExEmploye.Value.Trim.Length <= 0) Then
                RunScript("$('#divExchange').show();")
                RunScript("$('#divOverlaymsg').show();")
                RunScript(" calender();")
                cmbExEmploye.Focus()
                RunScript("ShowError('Error','No Employees Found ')")
                RunScript("$('#btnSaveEx').attr('disabled', false);")
                Exit Sub
            End If
            If (txtExDate.Text.Trim.Length <= 0) Then
                RunScript("$('#divExchange').show();")
                RunScript("$('#divOverlaymsg').show();")
                RunScript(" calender();")
                txtExDate.Focus()
                RunScript("ShowError('Error','Please Select A Date ')")
                RunScript("$('#btnSaveEx').attr('disabled', false);")
                Exit Sub
            End If

            ' strExcol carries the partner's employee code, while strExdesc carries the name of
            ' the employee shown in lblexemp. Both are passed through to ExchangeDuty.
            strExcol = "EXCHENGE DUTY WITH " & cmbExEmploye.Value.Trim & ""
            strExdesc = "EXCHANGE DUTY WITH " & Me.lblexemp.Text & ""
            ' The first date is parsed again into chkDate, which is the value actually sent.
            ' Failure throws, so the Catch block logs it and adds its own "Failed" message after
            ' this one.
            If (genclass_obj.ConvertToDate(lblshexdate.Text, chkDate, "dd/MM/yyyy") = False) Then
                genclass_obj.RunScript(Me, "ShowError('Error','Invalid First Date ')")
                RunScript("$('#btnSaveEx').attr('disabled', false);")
                Throw New Exception("Invalid First date")
            End If
            If (genclass_obj.ConvertToDate(txtExDate.Text, ExWithDate, "dd/MM/yyyy") = False) Then
                genclass_obj.RunScript(Me, "ShowError('Error','Invalid Second  Date ')")
                RunScript("$('#btnSaveEx').attr('disabled', false);")
                Throw New Exception("Invalid Second date")
            End If

            ' Argument order: first employee, first date, first shift (label or dropdown), partner
            ' code, schedule id, partner shift code, partner date, status, then the two
            ' descriptions.
            msg = hkbll_obj.ExchangeDuty(hidExEmpCode.Value.Trim, chkDate, If(lblexshift.Visible, lblexshift.Text, CmbShiftEx.Value), cmbExEmploye.Value.Trim, hidDpslno.Value, cmbExShift.SelectedValue, ExWithDate, ErrStatus, strExcol, strExdesc)
            ' Same reply format as the transfer: last character "E" or "S", with message text
            ' before a separator character.
            ErrMsg = msg.Trim.Substring(msg.Trim.Length - 1)
            If ErrMsg.Trim = "E" Then
                RunScript("$('#divExchange').show();")
                RunScript("$('#divOverlaymsg').show();")
                RunScript(" calender();")
                RunScript("ShowError('Error','" & msg.Trim.Substring(0, msg.Trim.Length - 2) & "')")
            ElseIf ErrMsg.Trim = "S" Then

                RunScript("ShowError('Info','" & msg.Trim.Substring(0, msg.Trim.Length - 2) & "')")
            End If
            Me.repeaterLoad(Session("DPSLNO").ToString.Trim)
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            genclass_obj.RunScript(Me, "ShowError('Error','Failed :" & ex.Message & "')")
        Finally
            RunScript("$('#btnSaveEx').attr('disabled', false);")
        End Try
    End Sub
    ''' <summary>
    ''' Refills the exchange partner dropdown when the partner shift changes. It uses the partner
    ''' date in txtExDate and the first employee's date and shift shown in the popup.
    ''' </summary>
    Protected Sub cmbExShift_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cmbExShift.SelectedIndexChanged
        Dim dtEmp As New DataTable
        Dim strCondition As String = ""
        Dim exdate As DateTime
        Dim exshdate As DateTime
        Dim shiftCode As String = ""
        Dim hkbll_obj As New HouseKeepingBLL
        Dim genclass_obj As New GenFunction

        Try
            ' Both dates must parse. A failure is thrown into the Catch block, so the partner list
            ' keeps its old items.
            If (genclass_obj.ConvertToDate(txtExDate.Text.Trim, exdate, "dd/MM/yyyy") = False) Then


                Throw New Exception("Invalid date conversion")
            End If
            If (genclass_obj.ConvertToDate(lblshexdate.Text.Trim, exshdate, "dd/MM/yyyy") = False) Then
                Throw New Exception("Invalid date conversion")
            End If
            ' The popup shows a shift name, while the duty table stores codes, so the name is
            ' turned into a code before it goes into the subquery.
            shiftCode = hkbll_obj.GETShiftCode(lblexshift.Text.Trim)
            ' The condition lists employees who hold the chosen shift on the partner date,
            ' excluding anyone who already holds the first employee's shift on the first date. For
            ' example, choosing shift N on date B for an employee on shift M on date A lists
            ' N-on-B workers without an M duty on A. Quotes inside values are doubled, and dates
            ' use the invariant culture to match to_date's mask.
            strCondition = strCondition & " and HK_DUTYPLANDETL.EM_CODE=EMPMASTER.EM_CODE and HK_DUTYPLANDETL.DPD_SDATE=to_date('" + exdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "','dd/MM/yyyy') and " +
                     "HK_DUTYPLANDETL.SH_CODE='" & cmbExShift.SelectedValue.Replace("'", "''") & "' " +
                    "and  HK_DUTYPLANDETL.EM_CODE not in (select distinct(EM_CODE) from HK_DUTYPLANDETL where " +
                    " HK_DUTYPLANDETL.DPD_SDATE = TO_DATE ('" & exshdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') and   HK_DUTYPLANDETL.SH_CODE='" & shiftCode.Trim.Replace("'", "''") & "')"


            dtEmp = hkbll_obj.GetEmployee("HK", strCondition)
            cmbExEmploye.DataSource = dtEmp
            cmbExEmploye.DataTextField = "EMPNAME"
            cmbExEmploye.DataValueField = "EMPCODE"
            cmbExEmploye.DataBind()
            dtEmp.Dispose()
            ' The postback closes the popup, so it and the date picker are set up again on the
            ' client.
            RunScript("shoExchangeDiv();")
            RunScript(" calender();")
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            genclass_obj.RunScript(Me, "ShowError('Error','Failed :" & ex.Message & "')")
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same partner query as cmbExShift_SelectedIndexChanged when the partner date
    ''' changes. The only difference is that here the shift name is upper-cased before the code
    ''' lookup.
    ''' </summary>
    Protected Sub tempDate_ServerClick(sender As Object, e As System.EventArgs) Handles tempDate.ServerClick
        Dim dtEmp As New DataTable
        Dim strCondition As String = ""
        Dim exdate As DateTime
        Dim exshdate As DateTime
        Dim genclass_obj As New GenFunction
        Dim hkbll_obj As New HouseKeepingBLL
        Dim shiftCode As String = ""
        Try

            shiftCode = hkbll_obj.GETShiftCode(lblexshift.Text.Trim.ToUpper)
            If (genclass_obj.ConvertToDate(txtExDate.Text.Trim, exdate, "dd/MM/yyyy") = False) Then

                Throw New Exception("Invalid date conversion")
            End If
            If (genclass_obj.ConvertToDate(lblshexdate.Text.Trim, exshdate, "dd/MM/yyyy") = False) Then
                Throw New Exception("Invalid date conversion")
            End If

            strCondition = strCondition & " and HK_DUTYPLANDETL.EM_CODE=EMPMASTER.EM_CODE and HK_DUTYPLANDETL.DPD_SDATE=to_date('" + exdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "','dd/MM/yyyy') and " +
                     "HK_DUTYPLANDETL.SH_CODE='" & cmbExShift.SelectedValue.Replace("'", "''") & "' " +
                    "and  HK_DUTYPLANDETL.EM_CODE not in (select distinct(EM_CODE) from HK_DUTYPLANDETL where " +
                    " HK_DUTYPLANDETL.DPD_SDATE = TO_DATE ('" & exshdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') and   HK_DUTYPLANDETL.SH_CODE='" & shiftCode.Trim.Replace("'", "''") & "')"


            dtEmp = hkbll_obj.GetEmployee("HK", strCondition)
            cmbExEmploye.DataSource = dtEmp
            cmbExEmploye.DataTextField = "EMPNAME"
            cmbExEmploye.DataValueField = "EMPCODE"
            cmbExEmploye.DataBind()
            dtEmp.Dispose()
            RunScript("shoExchangeDiv();")
            RunScript(" calender();")
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            genclass_obj.RunScript(Me, "ShowError('Error','Failed :" & ex.Message & "')")
        End Try

    End Sub
    Private Sub repeaterLoad(ByVal Dp_Slno As String)
        'To bind the values into datarepeater
        Dim hkbll_obj As New HouseKeepingBLL
        ' CreateDetailViewSchedule returns Nothing after logging and showing an error. In that
        ' case neither the grid nor the employee dropdown is rebound, and both keep their previous
        ' content.
        Dim dtCheck As DataTable = CreateDetailViewSchedule(Dp_Slno)
        If IsNothing(dtCheck) Then Exit Sub
        Dim view As New DataView(dtCheck)
        ' Sorting the view by DPD_SDATE lists the rows by duty date in ascending order, whatever
        ' order the table came back in.
        view.Sort = "DPD_SDATE ASC"
        Me.RepDetailView.DataSource = view
        Me.RepDetailView.DataBind()
        dtCheck.Dispose()
        'Employee status 
        Dim dtempStatus As New DataTable
        ' The blank-valued "All Employee" item is inserted after DataBind, because binding
        ' replaces the item list.
        Dim lstForAllEmployee As New ListItem("--------All Employee-------", "")
        ' The employee list uses Request("dpSlno"), which ASP.NET looks up across query string,
        ' form, cookies and server variables, not the Dp_Slno argument.
        dtempStatus = hkbll_obj.GetScheduleBasedEmp(Request("dpSlno"))
        If Not IsNothing(dtempStatus) AndAlso dtempStatus.Rows.Count > 0 Then
            Me.cmbEmpInSchedule.DataSource = dtempStatus
            Me.cmbEmpInSchedule.DataTextField = "EMC_NAME"
            Me.cmbEmpInSchedule.DataValueField = "EM_CODE"
            Me.cmbEmpInSchedule.DataBind()
            'by defalt insert
            Me.cmbEmpInSchedule.Items.Insert(0, lstForAllEmployee)
        End If

    End Sub
    ''' <summary>
    ''' Builds the table the repeater shows. Each row returned for the schedule gets four
    ''' comma-joined summaries: locations, beds, floors and remarks. These are gathered from that
    ''' row's detail lines for the same employee and date, with duplicates and blanks removed.
    ''' </summary>
    Private Function CreateDetailViewSchedule(ByVal Dp_Slno As String) As DataTable
        'purpose to create a detailviewSchedule
        'Scheduled date loop it with  
        Dim dtScheduleDetailDate As New DataTable
        Dim DetailViewTable As New DataTable
        Dim strFloor As String = ""
        Dim strBed As String = ""
        Dim strLoc As String = ""
        Dim strRem As String = ""
        Dim genfuc As New GenFunction
        Dim hkbll_obj As New HouseKeepingBLL
        Try
            Try
                ' Apostrophes in the id are doubled because it is placed inside a quoted SQL
                ' literal.
                dtScheduleDetailDate = hkbll_obj.GetDateEmpDistinctDtailTbl(" A.DP_SLNO = '" + Dp_Slno.Trim.Replace("'", "''") + "'", "N"c)
                If dtScheduleDetailDate.Rows.Count > 0 Then
                    ' Five columns are added, but the loop fills only the first four; DP_RNO stays
                    ' empty.
                    dtScheduleDetailDate.Columns.Add("Locations")
                    dtScheduleDetailDate.Columns.Add("BedNo")
                    dtScheduleDetailDate.Columns.Add("floor_desc")
                    dtScheduleDetailDate.Columns.Add("DPC_REMARKS")
                    dtScheduleDetailDate.Columns.Add("DP_RNO")
                    For Each dr As DataRow In dtScheduleDetailDate.Rows
                        ' The row's date is turned into dd/MM/yyyy text to match the TO_DATE mask
                        ' in the detail condition.
                        Dim sDate As String = genfuc.GetDateString(CDate(dr("DPD_SDATE")), "dd/MM/yyyy")
                        ' Fetches the detail lines that share this row's schedule, employee and
                        ' date.
                        DetailViewTable = hkbll_obj.GetDetailList("AND A.DP_SLNO ='" & dr("DP_SLNO").ToString.Trim.Replace("'", "''") & "' AND A.EM_CODE ='" & dr("EM_CODE").Trim.Replace("'", "''") & "' AND  A.DPD_SDATE=TO_DATE ('" & sDate & "', 'dd/MM/yyyy')")

                        Dim dtLocation As New DataTable

                        Dim dtBed As New DataTable
                        Dim dtFloor As New DataTable

                        Dim dtRemarks As New DataTable

                        ' Fresh single-column tables per row collect the non-blank values, so one
                        ' row's values never mix with the next.
                        dtLocation.Columns.Add("Location")
                        dtBed.Columns.Add("Room")
                        dtFloor.Columns.Add("floor_desc")
                        dtRemarks.Columns.Add("DPC_REMARKS")
                        For Each drdetcell As DataRow In DetailViewTable.Rows
                            If (drdetcell("HLC_LOCATION").ToString.Trim.Length > 0) Then
                                dtLocation.Rows.Add(drdetcell("HLC_LOCATION").ToString.Trim)
                            End If
                            ' A bed is listed only when BDC_NO is filled, and it is shown as
                            ' NSC_DESC, a dash, then BDC_NO. For example, "W2" and "14" give
                            ' "W2-14".
                            If (drdetcell("BDC_NO").ToString.Trim.Length > 0) Then
                                dtBed.Rows.Add(drdetcell("NSC_DESC").ToString.Trim & "-" & drdetcell("BDC_NO").ToString.Trim)
                            End If
                            If (drdetcell("floor_desc").ToString.Trim.Length > 0) Then
                                dtFloor.Rows.Add(drdetcell("floor_desc").ToString.Trim)
                            End If
                            If (drdetcell("DPC_REMARKS").ToString.Trim.Length > 0) Then
                                dtRemarks.Rows.Add(drdetcell("DPC_REMARKS").ToString.Trim)
                            End If
                        Next

                        Dim strind As String = ""
                        Dim dtLoc As New DataTable
                        Dim dtR As New DataTable
                        Dim dtF As New DataTable
                        Dim dtRem As New DataTable
                        ' ToTable(True) keeps distinct rows only. Two detail lines on the same
                        ' floor therefore add that floor once.
                        dtLoc = dtLocation.DefaultView.ToTable(True)
                        dtR = dtBed.DefaultView.ToTable(True)
                        dtF = dtFloor.DefaultView.ToTable(True)
                        dtRem = dtRemarks.DefaultView.ToTable(True)


                        If dtLoc.Rows.Count > 0 Then
                            For Each drlit As DataRow In dtLoc.Rows
                                ' Each value is followed by ", ". strind stays empty, so it adds
                                ' nothing to the text.
                                strLoc = strLoc + strind + drlit("Location").ToString.Trim + ", "
                            Next
                        End If

                        If dtR.Rows.Count > 0 Then
                            For Each drlbed As DataRow In dtR.Rows
                                strBed = strBed + strind + drlbed("Room").ToString.Trim + ", "
                            Next
                        End If

                        If dtF.Rows.Count > 0 Then
                            For Each drlF As DataRow In dtF.Rows
                                strFloor = strFloor + strind + drlF("floor_desc").ToString.Trim + ", "
                            Next
                        End If
                        If dtRem.Rows.Count > 0 Then
                            For Each drlit As DataRow In dtRem.Rows
                                strRem = strRem + strind + drlit("DPC_REMARKS").ToString.Trim + ", "
                            Next
                        End If


                        ' Trim removes the final space and TrimEnd removes the final comma. For
                        ' example, "Lobby, Lift, " becomes "Lobby, Lift". The accumulators are
                        ' declared outside the loop, so each is reset right after use.
                        dr("Locations") = strLoc.Trim.TrimEnd(",")
                        strLoc = ""
                        dr("BedNo") = strBed.Trim.TrimEnd(",")
                        strBed = ""
                        dr("floor_desc") = strFloor.Trim.TrimEnd(",")
                        strFloor = ""
                        dr("DPC_REMARKS") = strRem.Trim.TrimEnd(",")
                        strRem = ""
                        ' Committing each row leaves the table with no pending changes before it
                        ' is bound.
                        dtScheduleDetailDate.AcceptChanges()
                    Next

                    dtScheduleDetailDate.AcceptChanges()
                End If
                'DpDate data- of type(DataTable) will be returned here

                Return dtScheduleDetailDate
            Catch ex As Exception
                genfuc.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
                RunScript("showError('Error','Failed to Retrive Schedule Please try again...')")
                Return Nothing
            End Try
        Finally
            ' Finally runs on both the return and the failure paths, after the return value has
            ' been chosen.
            dtScheduleDetailDate.Dispose()
            DetailViewTable.Dispose()
            hkbll_obj = Nothing
            genfuc = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Sends JavaScript to the browser with the partial-page ScriptManager. Nearly every handler
    ''' here uses it to open popups, restore controls and show messages.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        '------------------------------------------------------------------
        'purpose  : TO run the scripts 
        'Input    : scripts -type(string)
        'Output   : none
        '------------------------------------------------------------------
        If addScriptTag Then
            ' The optional wrapper delays the script until the document is ready.
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key joins the current time to the second with a Rnd value, which keeps keys distinct
        ' when several scripts are registered in the same request. The final True has
        ' ScriptManager add the script tags itself.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)

    End Sub
    ''' <summary>
    ''' Opens the transfer or exchange popup for a grid row. It reads the row's comma-separated
    ''' command argument and turns the shift names at its end into a one-column table for the popup.
    ''' </summary>
    Protected Sub RepDetailView_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RepDetailView.ItemCommand
        'process the Columns 
        'for Transfer-Transfer is happend for a date range selected
        'for Exchange- Exchange  is happend for a date range selected for employee selected in the window


        Dim lineCount As Integer
        Dim sqlDtshift As DataTable

        Select Case e.CommandName
            Case "Transfer"
                'fecth duty id,start sdate,today date,shift data and employee id for transfer
                Dim commandArg As String()
                ' The fields are positional: schedule id, duty date, employee code, employee name,
                ' then one or more shift names. For example, "S1,<date>,E7,EmpName,DAY,NIGHT"
                ' gives two shifts. A comma inside a name would shift every later field.
                commandArg = e.CommandArgument.ToString.Split(",")
                Dim slnoForTransfer As String = commandArg(0)
                Dim empCode As String = commandArg(2)
                Dim empName As String = commandArg(3)
                Dim dutyDate As String = ""
                Dim sqlDtTime As DataRow
                Dim genfuc As New GenFunction
                lineCount = commandArg.Count
                sqlDtshift = New DataTable
                sqlDtshift.Columns.Add("Shift", GetType(String))
                ' Shifts start at index 4. An argument with only four fields gives an empty table,
                ' and TransferDuty's Rows(0) then throws into its own Catch.
                For i As Integer = 4 To lineCount - 1
                    sqlDtTime = sqlDtshift.NewRow

                    sqlDtTime("Shift") = commandArg(i)
                    sqlDtshift.Rows.Add(sqlDtTime)
                    sqlDtshift.AcceptChanges()
                Next i
                dutyDate = commandArg(1)
                ' Each new transfer starts with extra duty unticked, on both the server control
                ' and its client-side status attribute.
                Me.chkExDuty.Checked = False
                genfuc.RunScript(Me, "$('#chkExDuty').attr('Data-chkstatus','U')", True)
                Call TransferDuty(slnoForTransfer, dutyDate, empCode, empName, sqlDtshift)
                RunScript("showTrasferDiv();")
            Case "Exchange"
                Dim commandArg() As String
                commandArg = e.CommandArgument.ToString.Split(",")
                Dim slnoForExchange As String = commandArg(0)
                Dim dutyDate As String = ""
                ' Only the exchange path overwrites hidDpslno with the row's schedule id. The
                ' transfer path keeps the value set on first load.
                hidDpslno.Value = slnoForExchange
                Dim empCode As String = commandArg(2)
                Dim empName As String = commandArg(3)
                lineCount = commandArg.Count

                sqlDtshift = New DataTable
                sqlDtshift.Columns.Add("Shift", GetType(String))
                For i As Integer = 4 To lineCount - 1
                    Dim sqlDtTime As DataRow = sqlDtshift.NewRow
                    sqlDtTime("Shift") = commandArg(i)
                    sqlDtshift.Rows.Add(sqlDtTime)
                    sqlDtshift.AcceptChanges()
                Next i

                dutyDate = commandArg(1)
                Call ExchangeDuty(slnoForExchange, dutyDate, empCode, empName, sqlDtshift)

                sqlDtshift.Dispose()
                RunScript("calender();")
        End Select
    End Sub
    Private Sub TransferDuty(ByVal dpslno As String, ByVal Dutydate As String, ByVal EmpCode As String, ByVal empName As String, ByVal Shift As DataTable)
        'purpose to load popup window for transfer
        'empname -employee to whom the duty has to be assigned- arg
        'Dutydate -currentdate -arg
        'EmpCode -receiver employee to be assigned-arg
        Dim dtschHCEMPNM As New DataTable
        Dim strCondition As String = ""
        Dim TransferDate As DateTime
        Dim genclass_obj As New GenFunction
        Dim hkbll_obj As New HouseKeepingBLL

        ' These are set before Try, so the popup shows the employee and date even if the shift or
        ' employee lookup fails. btnTransfer_ServerClick later reads them back.
        lblEmployee.Text = empName.Trim
        lblTranferDate.Text = Dutydate
        hidEmpCode.Value = EmpCode.Trim
        Try
            If (genclass_obj.ConvertToDate(Dutydate.Trim, TransferDate, "dd/MM/yyyy") = False) Then

                Throw New Exception("Invalid  Transfer  date conversion")
            End If
            ' With several shifts the dropdown replaces the label. The label text is set to the
            ' dropdown's current value, which after binding is the first shift, so the employee
            ' query below uses that shift.
            If Shift.Rows.Count > 1 Then
                lblShift.Visible = False
                CmbShiftSch.Visible = True
                CmbShiftSch.DataSource = Shift
                CmbShiftSch.DataTextField = "Shift"
                CmbShiftSch.DataBind()
                lblShift.Text = CmbShiftSch.Value
            Else
                lblShift.Text = Shift.Rows(0)("Shift").ToString.Trim
                lblShift.Visible = True
                CmbShiftSch.Visible = False
            End If
            ' Lists employees who have a duty on the transfer date in a different shift, excluding
            ' anyone already holding the transferred shift that day. For example, moving a DAY
            ' duty lists people working NIGHT that date who have no DAY duty then.
            strCondition = "    AND HK_DUTYPLANDETL.EM_CODE = EMPMASTER.EM_CODE " &
                "AND (HK_DUTYPLANDETL.DPD_SDATE = TO_DATE ('" & TransferDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') AND HK_DUTYPLANDETL.SH_CODE <> '" & hkbll_obj.GETShiftCode(lblShift.Text.Trim).Replace("'", "''") & "') " +
                "AND HK_DUTYPLANDETL.EM_CODE not in(SELECT distinct(  EM_CODE )  " +
                "FROM HK_DUTYPLANDETL  " +
                "WHERE  SH_CODE = '" & hkbll_obj.GETShiftCode(lblShift.Text.Trim).Replace("'", "''") & "'  " +
                "AND DPD_SDATE = TO_DATE ('" & TransferDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy'))"
            dtschHCEMPNM = hkbll_obj.GetEmployee("HK", strCondition)
            CmpEmp.DataSource = dtschHCEMPNM
            CmpEmp.DataValueField = "EMPCODE"
            CmpEmp.DataTextField = "EMPNAME"
            CmpEmp.DataBind()
            dtschHCEMPNM.Dispose()
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            ' JavaScriptStringEncode escapes the exception text so it can sit inside the quoted
            ' string of the showError call.
            RunScript("showError('Error','Error in " & System.Web.HttpUtility.JavaScriptStringEncode(ex.ToString) & "...')")
        End Try
    End Sub
    ''' <summary>
    ''' Prepares the exchange popup. It shows the employee and shift, and sets the partner date to
    ''' today. It fills the partner list with the same query the shift and date handlers use, with
    ''' cmbExShift's current selection as the partner shift.
    ''' </summary>
    Private Sub ExchangeDuty(ByVal dpslno As String, ByVal Dutydate As String, ByVal EmpCode As String, ByVal empName As String, ByVal Shift As DataTable)
        'purpose :Exchange Purpose is to switch  selected date and shift for selected employee
        'condition - for the same day duty shift cannot be exchange
        Dim dtExwithEmpCode As New DataTable
        Dim strCondition As String = ""
        Dim exdate As DateTime
        Dim exshdate As DateTime
        Dim shiftCode As String = ""
        Dim hkbll_obj As New HouseKeepingBLL
        Dim genclass_obj As New GenFunction
        Try
            lblexemp.Text = empName.Trim
            If Shift.Rows.Count > 1 Then
                lblexshift.Visible = False
                CmbShiftEx.Visible = True
                CmbShiftEx.DataSource = Shift
                CmbShiftEx.DataTextField = "Shift"
                CmbShiftEx.DataBind()
                ' As in TransferDuty, several shifts leave the label holding the dropdown's first
                ' value, and that is what the shift code lookup uses.
                lblexshift.Text = CmbShiftEx.Value

            Else
                lblexshift.Text = Shift.Rows(0)("Shift").ToString.Trim

                lblexshift.Visible = True
                CmbShiftEx.Visible = False
            End If


            shiftCode = hkbll_obj.GETShiftCode(lblexshift.Text.Trim.ToUpper)

            lblshexdate.Text = Dutydate.Trim
            hidExEmpCode.Value = EmpCode.Trim
            ' The partner date defaults to today in dd/MM/yyyy and is parsed straight back for the
            ' query. The user changes it through the date control, which triggers
            ' tempDate_ServerClick.
            txtExDate.Text = genclass_obj.GetDateString(Date.Now(), "dd/MM/yyyy")


            If (genclass_obj.ConvertToDate(txtExDate.Text.Trim, exdate, "dd/MM/yyyy") = False) Then

                Throw New Exception("Invalid  Exchange From date conversion")
            End If

            If (genclass_obj.ConvertToDate(lblshexdate.Text.Trim, exshdate, "dd/MM/yyyy") = False) Then
                Throw New Exception("Invalid Exchange To date conversion")

            End If

            strCondition = strCondition & " and HK_DUTYPLANDETL.EM_CODE=EMPMASTER.EM_CODE and HK_DUTYPLANDETL.DPD_SDATE=to_date('" + exdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "','dd/MM/yyyy') and " +
                     "HK_DUTYPLANDETL.SH_CODE='" & cmbExShift.SelectedValue.Replace("'", "''") & "' " +
                      "and  HK_DUTYPLANDETL.EM_CODE not in (select distinct(EM_CODE) from HK_DUTYPLANDETL where " +
                    " HK_DUTYPLANDETL.DPD_SDATE = TO_DATE ('" & exshdate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "', 'dd/MM/yyyy') and   HK_DUTYPLANDETL.SH_CODE='" & shiftCode.Trim.Replace("'", "''") & "')"

            dtExwithEmpCode = hkbll_obj.GetEmployee("HK", strCondition)
            cmbExEmploye.DataSource = dtExwithEmpCode
            cmbExEmploye.DataTextField = "EMPNAME"
            cmbExEmploye.DataValueField = "EMPCODE"
            cmbExEmploye.DataBind()
            If (dtExwithEmpCode.Rows.Count > 0) Then
                dtExwithEmpCode.Dispose()
            End If
            RunScript("shoExchangeDiv();")
            RunScript(" calender();")
        Catch ex As Exception
            genclass_obj.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            RunScript("showError('Error','Error in " & System.Web.HttpUtility.JavaScriptStringEncode(ex.ToString) & "...')")
        End Try
    End Sub

    ''' <summary>
    ''' Records a leave for one employee, shift and date of the schedule. All keys come from hidden
    ''' fields, and each missing or unparsable key throws a named exception into the Catch.
    ''' </summary>
    Protected Sub btnSaveLeave_ServerClick(sender As Object, e As System.EventArgs) Handles btnSaveLeave.ServerClick
        '-----------------------------------------------------------------------
        '   Purpose-Leave mark is to be done for selected sdate--shift leaveType and particular employee   
        '-----------------------------------------------------------------------
        Dim gen_fuc As New GenFunction
        Dim res As Boolean
        Dim dpslno, leaveEmp, LeaveShift, LeaveCode, leaveDesc As String
        Dim leaveDate As DateTime
        Try
            Dim hkbll_obj As New HouseKeepingBLL
            res = False
            dpslno = hidDpslno.Value.Trim
            LeaveShift = hidleaveShiftCode.Value.Trim
            leaveEmp = hidLeaveEmpCode.Value.Trim
            LeaveCode = CmbleaveType.Value.Trim
            ' The description joins the leave type's display text, " Leave -" and the remark. For
            ' example, type "Casual" with remark "travel" gives "Casual Leave -travel".
            leaveDesc = CmbleaveType.Items(CmbleaveType.SelectedIndex).Text & " Leave -" & txtLeaveRemark.Value.Trim
            If (dpslno.Trim.Length <= 0) Then
                Throw New Exception("DP_SLNO Not Found")
            End If
            If (leaveEmp.Trim.Length <= 0) Then
                Throw New Exception("Em_Code Not Found")
            End If
            If (LeaveShift.Trim.Length <= 0) Then
                Throw New Exception("Shift Code Not Found")
            End If
            If (hidLeaveDate.Value.Trim.Length <= 0) Then
                Throw New Exception("Schedule Date Not Found")
            End If
            If (gen_fuc.ConvertToDate(hidLeaveDate.Value.Trim, leaveDate, "dd/MM/yyyy") = False) Then
                Throw New Exception("Not Valid Format For Schedule Date ")
            End If

            res = hkbll_obj.SaveLeaveMarkingForEmployee(dpslno, LeaveShift, leaveEmp, LeaveCode, leaveDesc, leaveDate)
            If (res = True) Then
                gen_fuc.RunScript(Me, "ShowError('Info','Data Saved Successfully');", True)
                ' The grid is reloaded from the query string here rather than from Session.
                Me.repeaterLoad(Request.QueryString("dpSlno").Trim)
            Else

                Throw New Exception("Error On Save")
            End If
            ' The overlay is hidden only when the save succeeds. On failure the Catch shows the
            ' error and leaves the overlay as it was.
            Me.RunScript("$('#divOverlaymsg').hide();")
        Catch ex As Exception
            gen_fuc.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)


            RunScript("showError('Error','Error in Leave Marking" & System.Web.HttpUtility.JavaScriptStringEncode(ex.ToString) & "...')")
        End Try

    End Sub


    Protected Sub RepDetailView_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles RepDetailView.ItemDataBound
        '------------------------------------------------------------------------------------------------------
        ' Purpose - Its to handle the data,design and functionality for each time of the datarepeater is binded. Row Values 
        '
        ' Output  : None
        '------------------------------------------------------------------------------------------------------
        If e.Item.ItemType = ListItemType.AlternatingItem Or e.Item.ItemType = ListItemType.Item Then
            DirectCast(e.Item.FindControl("trempname"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trempname"), HtmlTableCell).Style.Add("width", "15px")
            DirectCast(e.Item.FindControl("trempname"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trlocation"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trlocation"), HtmlTableCell).Style.Add("width", "15px")
            DirectCast(e.Item.FindControl("trlocation"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trfloor"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trfloor"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trfloor"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trBed"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trBed"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trBed"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trshcname"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trshcname"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trshcname"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trdutytype"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trdutytype"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trdutytype"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trdptremark"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trdptremark"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trdptremark"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trremark"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trremark"), HtmlTableCell).Style.Add("width", "10px")
            DirectCast(e.Item.FindControl("trremark"), HtmlTableCell).Style.Add("white-space", "normal")
            DirectCast(e.Item.FindControl("trempimg"), HtmlTableCell).Style.Add("word-wrap", "break-word")
            DirectCast(e.Item.FindControl("trempimg"), HtmlTableCell).Style.Add("width", "2px")
            DirectCast(e.Item.FindControl("trempimg"), HtmlTableCell).Style.Add("white-space", "normal")

            ' A stored "Y" ticks the row's completion box, and btSave_Click later reads that box
            ' back.
            If DirectCast(e.Item.FindControl("hdnCompleted"), HtmlInputHidden).Value = "Y" Then
                DirectCast(e.Item.FindControl("ChkCompleted"), HtmlInputCheckBox).Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the completed flag of every grid row in one call. Each row becomes one
    ''' HK_DutyPlanDetailDto built from the row's hidden employee, schedule and date fields and its
    ''' checkbox.
    ''' </summary>
    Protected Sub btSave_Click(sender As Object, e As System.EventArgs) Handles btSave.Click
        '-----------------------------------------------------------------------
        '   Purpose-save the complete or incomplete  
        '-----------------------------------------------------------------------
        Dim genfuc As New GenFunction
        Dim  HkBll_Obj As new HouseKeepingBLL
        Dim result As Boolean = False
        Dim lstDutyPlan As New List(Of HK_DutyPlanDetailDto)

        Try
            ' Rights are looked up again on the server at save time, so the posted value of
            ' hdnRights does not decide the outcome.
            GetRights()
            If Me.hdnRights.Value <> "Y" Then
                RunScript("ShowError('Warning','No rights to mark duties completed')")
                Exit Sub
            End If
            With RepDetailView
                For index As Integer = 0 To .Items.Count - 1
                    Dim dutyPlan_Dto As New HK_DutyPlanDetailDto
                    dutyPlan_Dto.EmployeeCode = CType(.Items(index).FindControl("hdnEmpId"), HtmlInputHidden).Value
                    dutyPlan_Dto.SerialNo = CType(.Items(index).FindControl("hdnDpSlno"), HtmlInputHidden).Value
                    ' The date text is parsed straight into the DTO's ScheduleDate. The Boolean
                    ' result of the parse is not checked.
                    genfuc.ConvertToDate(CType(.Items(index).FindControl("hdnDpDate"), HtmlInputHidden).Value, dutyPlan_Dto.ScheduleDate, "dd/MM/yyyy")
                    ' A ticked box is stored as "Y" and an unticked one as "N", so every row, not
                    ' just changed ones, is sent.
                    dutyPlan_Dto.sCompleted = IIf(CType(.Items(index).FindControl("ChkCompleted"), HtmlInputCheckBox).Checked = True, "Y", "N")
                    lstDutyPlan.Add(dutyPlan_Dto)
                Next
                ' An empty repeater produces the "No data to save" warning and no BLL call.
                If lstDutyPlan.Count > 0 Then
                    result = HkBll_Obj.SaveDutyPlanComplete(lstDutyPlan)
                    If result Then
                        RunScript("ShowError('Info','Data Saved Successfully')")
                        Me.repeaterLoad(Request.QueryString("dpSlno"))
                    Else
                        RunScript("ShowError('Error','Failed to Save')")
                    End If

                Else
                    RunScript("ShowError('Warning','No data to save')")

                End If
            End With

        Catch ex As Exception
            'Add to Log
            genfuc.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
            RunScript("ShowError('Error','Failed to Save')")

        End Try

    End Sub

    ''' <summary>
    ''' Sets hdnRights to "Y" only when the user's menu data for the "HK" module includes the
    ''' HK_COMPLETE_MARKING entry. Page_Load and btSave_Click both rely on it.
    ''' </summary>
    Public Sub GetRights()
        '-----------------------------------------------------
        'Purpose : To get the user's rights for complete marking
        '-----------------------------------------------------
        Dim dtAccess As New DataTable
        Try
            Dim session_HoCode As String = CType(Session.Item("HoCode"), String)
            Dim session_UserCode As String = CType(Session.Item("UserCode"), String)
            Dim session_UserName As String = CType(Session.Item("UserName"), String)
            Dim bllMenu As New MenuBLL
            Dim strResCond As String = ""
            '**********added multihospital facility
            dtAccess = bllMenu.GetUserMenuData(session_HoCode, session_UserCode, session_UserName, "HK", "S", strResCond)
            If dtAccess.Rows.Count > 0 Then

                ' DataTable.Select filters on the menu's unique id. One or more matches grant the
                ' right.
                If dtAccess.Select("CMENU_UNIQUEID='HK_COMPLETE_MARKING'", "").Length > 0 Then
                    Me.hdnRights.Value = "Y"
                Else
                    Me.hdnRights.Value = "N"
                End If
            Else
                Me.hdnRights.Value = "N"
            End If

            '***********ends here
        Catch ex As Exception
            ' Any failure, such as a missing session value or a failed lookup, leaves the right
            ' denied and logs the error.
            Me.hdnRights.Value = "N"
            Dim genfuc As New GenFunction
            genfuc.AddToLogFile("Method : " & Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex)
        End Try

    End Sub
End Class
