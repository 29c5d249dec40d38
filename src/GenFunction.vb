Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI

Public Class GenFunction

    ''' <summary>
    ''' Decrypts a Base64 text made with TripleDES (ECB, PKCS7) under the MD5 hash of strKey.
    ''' Returns "" when the text does not decrypt.
    ''' </summary>
    Public Function GetDecriptData(strData As String, strKey As String) As String
        Try
            Using md5 As New MD5CryptoServiceProvider, tdes As New TripleDESCryptoServiceProvider
                tdes.Key = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(strKey))
                tdes.Mode = CipherMode.ECB
                tdes.Padding = PaddingMode.PKCS7
                Dim bytData As Byte() = Convert.FromBase64String(strData)
                Return Text.Encoding.UTF8.GetString(tdes.CreateDecryptor().TransformFinalBlock(bytData, 0, bytData.Length))
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Runs the script after the page renders and after every async refresh. With blnOnce the key is the
    ''' script itself, so the same script registered twice in one request runs once.
    ''' </summary>
    Public Sub RunScript(page As Page, strScript As String, blnOnce As Boolean)
        Dim strKey As String = If(blnOnce, strScript, Guid.NewGuid().ToString())
        ScriptManager.RegisterStartupScript(page, page.GetType(), strKey, strScript, True)
    End Sub

    Public Sub AddToLogFile(strMessage As String, ex As Exception, str1 As String, str2 As String)
        Try
            Dim strFolder As String = HttpRuntime.AppDomainAppPath & "App_Data"
            IO.Directory.CreateDirectory(strFolder)
            IO.File.AppendAllText(IO.Path.Combine(strFolder, "ErrorLog.txt"), Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strMessage & " " & str1 & " " & str2 & " " & If(ex Is Nothing, "", ex.ToString()) & Environment.NewLine)
        Catch
        End Try
    End Sub

    Public Function GetClientIPAddress() As String
        Dim strForwarded As String = HttpContext.Current.Request.ServerVariables("HTTP_X_FORWARDED_FOR")
        If Not String.IsNullOrEmpty(strForwarded) Then
            Return strForwarded.Split(","c)(0).Trim()
        End If
        Return HttpContext.Current.Request.ServerVariables("REMOTE_ADDR")
    End Function

    Public Function GetConfiguration(strKey As String) As String
        Return System.Configuration.ConfigurationManager.AppSettings(strKey)
    End Function

    Public Function ConvertToDate(strDate As String, ByRef dtDate As Date, strFormat As String) As Boolean
        Return Date.TryParseExact(strDate, strFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtDate)
    End Function

End Class
