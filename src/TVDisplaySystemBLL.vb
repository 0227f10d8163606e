Namespace Cylaza.Sysatro.CAS.Core
    Public Class TVDisplaySystemBLL
        ''' <summary>
        ''' The rows of the database routine DisplayTheatreStatus_TV for the hospital and theatre
        ''' ("" for all its theatres).
        ''' </summary>
        Public Function DisplayTheatreStatus_TV(ByVal HoCode As String, ByVal ThCode As String) As DataTable
            Return Query("SELECT * FROM DisplayTheatreStatus_TV(@p0, @p1)", HoCode, ThCode)
        End Function
    End Class
End Namespace
