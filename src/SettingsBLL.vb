Imports Cylaza.Sysatro.CAS.Domain

Namespace Cylaza.Sysatro.CAS.Core
    Public Class SettingsBLL
        ''' <summary>
        ''' Reads the row of the hospitalsettings table.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim _HospitalSettingsDto As New HospitalSettingsDto
            ' Only the first row is read; if the table has no rows, Rows(0) throws, so the
            ' hospitalsettings table must hold at least one row.
            _HospitalSettingsDto.HospitalCode = Query("SELECT hospitalcode FROM hospitalsettings").Rows(0)("hospitalcode")
            Return _HospitalSettingsDto
        End Function
    End Class
End Namespace
