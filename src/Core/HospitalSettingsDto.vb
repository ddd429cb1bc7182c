Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Holds the first HOSPITAL_SETTINGS row, as filled by SettingsBLL.GetHospitalSettings.
    ''' </summary>
    Public Class HospitalSettingsDto
        Public Property PacsLink As String
        Public Property PacsUserName As String
        Public Property PacsPassword As String
        Public Property PacsLinkFormat As String
        Public Property WebImagePath As String
    End Class
End Namespace
