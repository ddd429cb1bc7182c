Namespace Cylaza.Mediware.CAS.Domain
    Public Class SettingsBLL
        ''' <summary>
        ''' Always returns an object. With no HOSPITAL_SETTINGS row every property stays Nothing,
        ''' and with several rows only the first row returned counts.
        ''' </summary>
        Public Function GetHospitalSettings() As Cylaza.Mediware.CAS.Core.HospitalSettingsDto
            Dim _dto As New Cylaza.Mediware.CAS.Core.HospitalSettingsDto
            Dim dt As DataTable = DataAccess.GetTable("SELECT PACS_LINK, PACS_USERNAME, PACS_PASSWORD, PACS_LINKFORMAT, WEB_IMAGEPATH FROM HOSPITAL_SETTINGS")
            If dt.Rows.Count > 0 Then
                ' Convert.ToString maps a NULL column to an empty string, so a setting that exists
                ' but is empty reads as an empty string, not Nothing.
                _dto.PacsLink = Convert.ToString(dt.Rows(0)("PACS_LINK"))
                _dto.PacsUserName = Convert.ToString(dt.Rows(0)("PACS_USERNAME"))
                _dto.PacsPassword = Convert.ToString(dt.Rows(0)("PACS_PASSWORD"))
                _dto.PacsLinkFormat = Convert.ToString(dt.Rows(0)("PACS_LINKFORMAT"))
                _dto.WebImagePath = Convert.ToString(dt.Rows(0)("WEB_IMAGEPATH"))
            End If
            Return _dto
        End Function
    End Class
End Namespace
