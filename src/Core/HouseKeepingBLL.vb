Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    'The housekeeping duty plan: schedules (DP_SLNO) of HK_DUTYPLANDETL rows, one row a location or room of an employee's duty on a date and shift.
    Public Class HouseKeepingBLL
        Private Const DutyOfDate As String = " DP_SLNO = @p0 AND EM_CODE = @p1 AND DPD_SDATE = @p2"

        Public Function GetHkShift() As DataTable
            Return GetTable("SELECT SH_CODE, SHC_NAME FROM HK_SHIFT ORDER BY SH_CODE")
        End Function

        Public Function GETShiftCode(ByVal shiftName As String) As String
            Dim dt As DataTable = GetTable("SELECT SH_CODE FROM HK_SHIFT WHERE UPPER(SHC_NAME) = UPPER(@p0)", shiftName.Trim)
            Return If(dt.Rows.Count > 0, dt.Rows(0)("SH_CODE").ToString, "")
        End Function

        'A department's employees; a condition (given SQL starting with AND) joins HK_DUTYPLANDETL to EMPMASTER.
        Public Function GetEmployee(ByVal deptCode As String, Optional ByVal strCondition As String = "", Optional ByVal strOrderBy As String = "EMPNAME") As DataTable
            Return GetTable("SELECT DISTINCT EMPMASTER.EM_CODE AS EMPCODE, EMPMASTER.EMC_NAME AS EMPNAME FROM EMPMASTER" &
                            If(strCondition.Length > 0, ", HK_DUTYPLANDETL", "") & " WHERE EMPMASTER.DEPT_CODE = @p0 " & strCondition & " ORDER BY " & strOrderBy, deptCode)
        End Function

        Public Function GetScheduleBasedEmp(ByVal dpSlno As String) As DataTable
            Return GetTable("SELECT DISTINCT A.EM_CODE, E.EMC_NAME FROM HK_DUTYPLANDETL A JOIN EMPMASTER E ON E.EM_CODE = A.EM_CODE WHERE A.DP_SLNO = @p0 ORDER BY E.EMC_NAME", dpSlno)
        End Function

        'One row for each date, employee and shift of the duties that match strCondition (given SQL on A) whose HDC_CANCELLED is the flag given ('N': the live duties).
        Public Function GetDateEmpDistinctDtailTbl(ByVal strCondition As String, ByVal cancelled As Char) As DataTable
            Return GetTable("SELECT A.DP_SLNO, A.DPD_SDATE, A.EM_CODE, E.EMC_NAME, A.SH_CODE, S.SHC_NAME, MAX(A.DUTYTYPE) AS DUTYTYPE, MAX(A.REMARKS) AS REMARKS, " &
                            "MAX(A.HDC_ONLEAVE) AS HDC_ONLEAVE, MAX(A.HDC_COMPLETED) AS HDC_COMPLETED " &
                            "FROM HK_DUTYPLANDETL A JOIN EMPMASTER E ON E.EM_CODE = A.EM_CODE JOIN HK_SHIFT S ON S.SH_CODE = A.SH_CODE " &
                            "WHERE " & strCondition & " AND A.HDC_CANCELLED = @p0 " &
                            "GROUP BY A.DP_SLNO, A.DPD_SDATE, A.EM_CODE, E.EMC_NAME, A.SH_CODE, S.SHC_NAME", cancelled.ToString)
        End Function

        'The location, room and remark rows behind the duties that strCondition (given SQL on A, starting with AND) selects.
        Public Function GetDetailList(ByVal strCondition As String) As DataTable
            Return GetTable("SELECT A.HLC_LOCATION, A.NSC_DESC, A.BDC_NO, A.FLOOR_DESC, A.DPC_REMARKS FROM HK_DUTYPLANDETL A WHERE 1 = 1 " & strCondition & " ORDER BY A.DPD_ID")
        End Function

        'Hands an employee's duty to newEmpCode; the answer is a message, "|", then S (done) or E (refused, nothing changed).
        Public Function TransferDuty(ByVal empCode As String, ByVal dutyDate As DateTime, ByVal shiftName As String, ByVal newEmpCode As String, ByVal dpSlno As String, ByVal status As String, ByVal description As String) As String
            Dim shiftCode As String = GETShiftCode(shiftName)
            Using con As NpgsqlConnection = OpenConnection(), tran As NpgsqlTransaction = con.BeginTransaction()
                If HasDuty(con, newEmpCode, dutyDate, shiftCode) Then Return "The employee already has a duty in this shift on that day|E"
                If MoveDuty(con, dpSlno, empCode, dutyDate, shiftCode, newEmpCode, status, description) = 0 Then Return "No such duty to transfer|E"
                tran.Commit()
            End Using
            Return "Duty Transferred Successfully|S"
        End Function

        'Swaps an employee's duty with otherEmpCode's duty of otherDate and otherShiftCode; answers as TransferDuty does.
        Public Function ExchangeDuty(ByVal empCode As String, ByVal dutyDate As DateTime, ByVal shiftName As String, ByVal otherEmpCode As String, ByVal dpSlno As String, ByVal otherShiftCode As String, ByVal otherDate As DateTime, ByVal status As String, ByVal description As String, ByVal otherDescription As String) As String
            Dim shiftCode As String = GETShiftCode(shiftName)
            Using con As NpgsqlConnection = OpenConnection(), tran As NpgsqlTransaction = con.BeginTransaction()
                If HasDuty(con, empCode, otherDate, otherShiftCode) OrElse HasDuty(con, otherEmpCode, dutyDate, shiftCode) Then Return "Both employees must be free in the shift they take over|E"
                If MoveDuty(con, dpSlno, empCode, dutyDate, shiftCode, otherEmpCode, status, otherDescription) = 0 Then Return "No such duty to exchange|E"
                If MoveDuty(con, Nothing, otherEmpCode, otherDate, otherShiftCode, empCode, status, description) = 0 Then Return "No duty to exchange with|E"
                tran.Commit()
            End Using
            Return "Duty Exchanged Successfully|S"
        End Function

        Public Function SaveLeaveMarkingForEmployee(ByVal dpSlno As String, ByVal shiftCode As String, ByVal empCode As String, ByVal leaveCode As String, ByVal leaveDescription As String, ByVal leaveDate As DateTime) As Boolean
            Using con As NpgsqlConnection = OpenConnection()
                Return NewCommand(con, "UPDATE HK_DUTYPLANDETL SET HDC_ONLEAVE = 'Y', HDC_LEAVETYPE = @p3, HDC_LEAVEDESC = @p4 WHERE" & DutyOfDate & " AND SH_CODE = @p5",
                                  {dpSlno, empCode, leaveDate.Date, leaveCode, leaveDescription, shiftCode}).ExecuteNonQuery() > 0
            End Using
        End Function

        Public Function SaveDutyPlanComplete(ByVal lstDutyPlan As List(Of HK_DutyPlanDetailDto)) As Boolean
            Using con As NpgsqlConnection = OpenConnection(), tran As NpgsqlTransaction = con.BeginTransaction()
                For Each dto As HK_DutyPlanDetailDto In lstDutyPlan
                    NewCommand(con, "UPDATE HK_DUTYPLANDETL SET HDC_COMPLETED = @p3 WHERE" & DutyOfDate, {dto.SerialNo, dto.EmployeeCode, dto.ScheduleDate.Date, dto.sCompleted}).ExecuteNonQuery()
                Next
                tran.Commit()
            End Using
            Return True
        End Function

        Private Function HasDuty(ByVal con As NpgsqlConnection, ByVal empCode As String, ByVal dutyDate As DateTime, ByVal shiftCode As String) As Boolean
            Return CLng(NewCommand(con, "SELECT COUNT(*) FROM HK_DUTYPLANDETL WHERE EM_CODE = @p0 AND DPD_SDATE = @p1 AND SH_CODE = @p2", {empCode, dutyDate.Date, shiftCode}).ExecuteScalar()) > 0
        End Function

        'Gives the rows of one duty (in schedule dpSlno, or in any schedule when it is Nothing) to newEmpCode; returns how many moved.
        Private Function MoveDuty(ByVal con As NpgsqlConnection, ByVal dpSlno As String, ByVal empCode As String, ByVal dutyDate As DateTime, ByVal shiftCode As String, ByVal newEmpCode As String, ByVal status As String, ByVal description As String) As Integer
            Return NewCommand(con, "UPDATE HK_DUTYPLANDETL SET EM_CODE = @p4, DUTYTYPE = @p5, REMARKS = @p6 WHERE (DP_SLNO = @p0 OR @p0 IS NULL) AND EM_CODE = @p1 AND DPD_SDATE = @p2 AND SH_CODE = @p3",
                              {dpSlno, empCode, dutyDate.Date, shiftCode, newEmpCode, status, description}).ExecuteNonQuery()
        End Function
    End Class
End Namespace
