Namespace Cylaza.Mediware.CAS.Domain
    'One employee's duty of a schedule on a date, as the page's complete marking saves it.
    Public Class HK_DutyPlanDetailDto
        Public Property EmployeeCode As String
        Public Property SerialNo As String
        Public Property ScheduleDate As Date
        Public Property sCompleted As String
    End Class
End Namespace
