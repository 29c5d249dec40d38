Namespace Cylaza.Mediware.CAS.Domain

    Public Class SettingsBLL

        ''' <summary>
        ''' Reads hospital_settings through TVDisplaySystemBLL.FillTable and copies the first row's
        ''' four columns; when there is no row, the new object comes back with its defaults
        ''' unchanged.
        ''' </summary>
        Public Function GetHospitalSettings() As Core.HospitalSettingsDto
            Dim _Settings As New Core.HospitalSettingsDto
            Dim dt As DataTable = TVDisplaySystemBLL.FillTable("SELECT hs_webimagepath, hs_ftpimagepath, hs_ftpusername, hs_ftppassword FROM hospital_settings LIMIT 1")
            If dt.Rows.Count > 0 Then
                ' ToString turns a database NULL (DBNull) into an empty string, so no property is
                ' left Nothing.
                _Settings.WebImagePath = dt.Rows(0)("hs_webimagepath").ToString()
                _Settings.FtpImagePath = dt.Rows(0)("hs_ftpimagepath").ToString()
                _Settings.FtpUserName = dt.Rows(0)("hs_ftpusername").ToString()
                _Settings.FtpPassword = dt.Rows(0)("hs_ftppassword").ToString()
            End If
            Return _Settings
        End Function

    End Class

End Namespace
