Namespace Cylaza.Sysatro.CAS.Domain
    ''' <summary>
    ''' The row of the hospitalsettings table.
    ''' </summary>
    Public Class HospitalSettingsDto
        Public Property HospitalCode As String
    End Class
End Namespace
