Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The TV page over HTTP on the started site (start.sh), as a TV uses it, with the sample data loaded afresh
''' for each test. Each test is a new TV: its own cookies, so its own session.
''' </summary>
Public Class TVFullScreenTests

    Const strPageUrl As String = "http://127.0.0.1:8080/TV/TVFullScreen.aspx"
    Const strConnection As String = "Host=127.0.0.1;Database=tvdisplay;Username=tvdisplay;Password=tvdisplay"
    ' USR101 (user USR1, centre 01) as the page's verification code; the README tells how to make one
    Const strVerificationCode As String = "cS%2Bn%2F%2FGs9EA%3D"

    ''' <summary>
    ''' Resolved once, when the class is first used; the paths to sample.sql and to the error log
    ''' are built from it.
    ''' </summary>
    Shared ReadOnly strRoot As String = FindRoot()
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets a fresh HttpClient
    ''' and cookie container.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})
    ' The client address a TV's request comes from (X-Forwarded-For); Nothing is this machine's own
    Private _strForwardedFor As String

    Public Sub New()
        ' Because of that, this runs before every test; the whole script goes to the server as one
        ' command, so it may hold many statements.
        RunSql(IO.File.ReadAllText(IO.Path.Combine(strRoot, "db", "sample.sql")))
    End Sub

    Private Shared Function FindRoot() As String
        Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs one directory per pass until db/sample.sql is found. TrimEnd matters: on
        ' "/r/tests/bin/" GetDirectoryName would only drop the slash, but on "/r/tests/bin" it
        ' gives "/r/tests".
        Do Until IO.File.Exists(IO.Path.Combine(strDir, "db", "sample.sql"))
            strDir = IO.Path.GetDirectoryName(strDir.TrimEnd("/"c))
        Loop
        Return strDir
    End Function

    Private Shared Sub RunSql(strSql As String)
        ' Runs as the tvdisplay role, which is the role the permission test revokes and regrants.
        Using con As New NpgsqlConnection(strConnection), cmd As New NpgsqlCommand(strSql, con)
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Send(request As HttpRequestMessage) As String
        ' Without the header the page sees the loopback address; with it, the page takes the first
        ' comma-separated entry, as GetClientIPAddress does.
        If _strForwardedFor IsNot Nothing Then request.Headers.Add("X-Forwarded-For", _strForwardedFor)
        Using response As HttpResponseMessage = _client.SendAsync(request).Result
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Return response.Content.ReadAsStringAsync().Result
        End Using
    End Function

    Private Function GetPage(Optional strQuery As String = "") As String
        ' strQuery is appended as it is, so it must begin with "?" and already be URL-encoded, as
        ' the verification code constant is.
        Return Send(New HttpRequestMessage(HttpMethod.Get, strPageUrl & strQuery))
    End Function

    ''' <summary>What the page's timer does: clicks btnrefreshs, an async postback of updPanel1.</summary>
    Private Function Refresh(strPage As String, Optional strQuery As String = "", Optional dicChanges As Dictionary(Of String, String) = Nothing) As String
        Dim dicFields As New Dictionary(Of String, String)
        ' Collects every hidden and text input, including the view state and event validation
        ' fields, so the postback carries the state the page sent. Name and value are matched
        ' separately, so attribute order does not matter. Values are HTML-decoded here and
        ' URL-encoded again when the body is built.
        For Each m As Match In Regex.Matches(strPage, "<input\b[^>]*\btype=""(?:hidden|text)""[^>]*>")
            Dim strName As String = Regex.Match(m.Value, "\bname=""([^""]*)""").Groups(1).Value
            dicFields(strName) = WebUtility.HtmlDecode(Regex.Match(m.Value, "\bvalue=""([^""]*)""").Groups(1).Value)
        Next
        ' The ScriptManager's field, under the name the page gives it, takes "panel|control":
        ' updPanel1 is refreshed, and btnrefreshs is the control that posted.
        dicFields("ScriptManger1") = "updPanel1|btnrefreshs"
        dicFields("__EVENTTARGET") = "btnrefreshs"
        dicFields("__ASYNCPOST") = "true"
        ' Changes are applied last so that they replace scraped values, as the hdnCallTime
        ' override in the midnight test does.
        For Each change In If(dicChanges, New Dictionary(Of String, String))
            dicFields(change.Key) = change.Value
        Next
        Dim strBody As String = String.Join("&", dicFields.Select(Function(f) f.Key & "=" & WebUtility.UrlEncode(f.Value)))
        Dim request As New HttpRequestMessage(HttpMethod.Post, strPageUrl & strQuery) With {
            .Content = New StringContent(strBody, Text.Encoding.UTF8, "application/x-www-form-urlencoded")}
        ' Together with __ASYNCPOST, this asks for the partial-rendering reply: the pipe-separated
        ' "|updatePanel|id|" delta that the refresh tests match.
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Return Send(request)
    End Function

    Private Shared Function ItemSelection(strPage As String) As String
        ' Lazy and single-line, this takes everything from the list div's id to the first "<input
        ' onclick". If the marker is missing the result is empty, so DoesNotContain checks on it
        ' pass.
        Return Regex.Match(strPage, "id=""divItemSelection""(.*?)<input onclick", RegexOptions.Singleline).Groups(1).Value
    End Function

    Private Shared Function News(strPage As String) As String
        ' Stops at the first </div> after divData, so a nested div would cut the news text short.
        Return Regex.Match(strPage, "id=""divData""(.*?)</div>", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub DisplayIsFoundByTheClientAddress()
        Dim strList As String = ItemSelection(GetPage())
        Assert.Contains("Ravi Shankar", strList)
        ' Only the first entry of the header counts: it picks its unit, and the second entry is
        ' ignored.
        _strForwardedFor = "127.0.0.2, 127.0.0.9"
        Assert.Contains("Dr.Mary Thomas", ItemSelection(GetPage()))
    End Sub

    <Fact>
    Public Sub DisplayNamedInTheUrlIsSignedInByItsCode()
        ' Slno and type in the URL, with a code that decrypts, choose unit 2 even though the
        ' request comes from the address of unit 1.
        Assert.Contains("Dr.Mary Thomas", ItemSelection(GetPage("?Slno=2&type=OP&verificationcode=" & strVerificationCode)))
    End Sub

    <Fact>
    Public Sub CodeThatDoesNotDecryptIsRefusedAndTheRightCodeStillSignsIn()
        ' A valid Base64 value that does not decrypt is refused. The third request, on the same
        ' session cookie, shows that a refusal does not block a later correct code.
        Dim strPage As String = GetPage("?Slno=2&type=OP&verificationcode=bm90LWEtY29kZQ%3D%3D")
        Assert.Contains("ShowError('Error','Failed to load from direct url');", strPage)
        Assert.DoesNotContain("Mary Thomas", ItemSelection(strPage))
        Assert.Contains("Dr.Mary Thomas", ItemSelection(GetPage("?Slno=2&type=OP&verificationcode=" & strVerificationCode)))
    End Sub

    <Fact>
    Public Sub FillMethodErrorIsShownAndLogged()
        Dim strLog As String = IO.Path.Combine(strRoot, "src", "App_Data", "ErrorLog.txt")
        ' Only log text written after this length is checked, so older entries cannot satisfy the
        ' assertion; the path assumes the site runs from src, since AddToLogFile writes under the
        ' app's App_Data.
        Dim lngLogLength As Long = If(IO.File.Exists(strLog), New IO.FileInfo(strLog).Length, 0)
        ' Makes the call query fail with PostgreSQL's 42501; the SQLSTATE and message are expected
        ' verbatim in the page's ShowError call.
        RunSql("REVOKE SELECT ON patient_call FROM tvdisplay")
        Try
            Assert.Contains("ShowError('Error','42501: permission denied for table patient_call');", GetPage())
        Finally
            RunSql("GRANT SELECT ON patient_call TO tvdisplay")
        End Try
        Assert.Contains("Method : fillGrid", IO.File.ReadAllText(strLog).Substring(CInt(lngLogLength)))
    End Sub

    <Fact>
    Public Sub StandardLayoutShowsTodaysCallsWithTheirRoomOrCounter()
        Dim strList As String = ItemSelection(GetPage())
        Assert.Matches("Token.*Bill#.*Patient#.*Name.*Room", strList)
        ' Without (?s) the dot stops at line breaks, so each expected sequence must sit on one
        ' line of markup. Token 12 before token 5 is the oldest-first order of LoadTokensinTV.
        Assert.Matches("'DispTokenID'>12<.*B501.*P1001.*Ravi Shankar.*M/45.*Room 1.*'DispTokenID'>5<.*B502.*Lakshmi Nair.*Counter 1", strList)
        ' A call from before today falls outside the calltime >= current_date filter.
        Assert.DoesNotContain("Yesterday Patient", strList)
    End Sub

    <Fact>
    Public Sub StandardLayoutKeepsToTheUnitsNumberOfTokensAndFlags()
        ' A cap of 1 keeps only the newest call, token 5, and the two 'N' flags hide the bill
        ' number and the patient name.
        RunSql("UPDATE display_unit SET tdn_notokens = 1, tdc_billno = 'N', tdc_pname = 'N' WHERE tdn_slno = 1")
        Dim strList As String = ItemSelection(GetPage())
        Assert.Contains("'DispTokenID'>5<", strList)
        Assert.DoesNotContain("'DispTokenID'>12<", strList)
        Assert.DoesNotContain("B502", strList)
        Assert.DoesNotContain("Lakshmi Nair", strList)
    End Sub

    <Fact>
    Public Sub DisplayWithoutCallsShowsItsInfoDiv()
        RunSql("DELETE FROM patient_call")
        Assert.Contains("$('#infodiv').show();$('#divItemSelection').hide();", GetPage())
    End Sub

    <Fact>
    Public Sub DoctorLayoutShowsRoomDoctorAndToken()
        _strForwardedFor = "127.0.0.2"
        Assert.Matches("OPD ROOM.*DOCTOR.*TOKEN.*Room 2.*Dr.Mary Thomas.*'DispTokenID'>7<", ItemSelection(GetPage()))
    End Sub

    <Fact>
    Public Sub NextPatientsLayoutShowsTheDoctorsWaitingPatients()
        _strForwardedFor = "127.0.0.3"
        Dim strList As String = ItemSelection(GetPage())
        ' Token 3 is the current call; 4 and 5 are today's visits that have no call yet, as
        ' LoadNextTokensinTV lists them.
        Assert.Matches("Room 3.*'pnumber'>3<.*P3001.*Meera Pillai.*Next Patients.*'npnumber'>4<.*P3002.*'npnumber'>5<.*P3003", strList)
        Assert.DoesNotContain("'npnumber'>3<", strList)
    End Sub

    <Fact>
    Public Sub LabResultLayoutShowsTheOneCall()
        _strForwardedFor = "127.0.0.4"
        Assert.Matches("Next Lab Result Delivery.*'DispTokenIDForLR'>21<.*P4001.*George Mathew.*M/52", ItemSelection(GetPage()))
    End Sub

    <Fact>
    Public Sub ReceptionDisplayShowsTokenNumbersWithTheirRoom()
        _strForwardedFor = "127.0.0.5"
        Dim strPage As String = GetPage()
        ' Reception calls come from op_token_call through GetOPCallsDisplay, oldest first, so 1
        ' comes before 102.
        Assert.Matches("'DispTokenID changesizeOP'>1<.*Reception 1.*'DispTokenID changesizeOP'>102<.*Reception 2", ItemSelection(strPage))
        ' The speech value spells token 102 digit by digit, whereas the patient call in the
        ' refresh test reads "13" whole.
        Assert.Contains("value=""Token Number   1 0 2""", strPage)
    End Sub

    <Fact>
    Public Sub HeaderAndLayoutFollowTheUnitsSettings()
        Dim strPage As String = GetPage()
        Assert.Matches("id=""divTitle"">Outpatient Calls</div>", strPage)
        Assert.Matches("id=""divItemSelection""[^>]*width:69%;float:left;font-size:20px;", strPage)
        Assert.Matches("id=""mediaWindow""[^>]*height:40%;width:29%;margin-left:70%", strPage)
        Assert.Contains("id=""hdnnewsduration"" type=""hidden"" value=""30000""", strPage)
        ' Setting tdc_showheader to 'N' must drop the title div entirely, not only hide it.
        RunSql("UPDATE display_unit SET tdc_showheader = 'N' WHERE tdn_slno = 1")
        Assert.DoesNotContain("id=""divTitle""", GetPage())
    End Sub

    <Fact>
    Public Sub NewsTickerShowsTheMessagesScheduledForThisDisplayNow()
        Dim strPage As String = GetPage()
        Dim strNews As String = News(strPage)
        Assert.Contains("Welcome to the outpatient department", strNews)
        Assert.Contains("Pharmacy is open all day", strNews)
        Assert.Contains("Display one notice", strNews)
        ' Per-display and expired notices are left out, even though LoadTVMessages returns every
        ' schedule row.
        Assert.DoesNotContain("Display two notice", strNews)
        Assert.DoesNotContain("Old notice", strNews)
        Assert.Contains("newsTicker();newsTicker1();", strPage)
    End Sub

    <Fact>
    Public Sub DailyMessageOutsideItsWindowAndOtherCentresMessagesAreNotShown()
        ' Two statements run in one command: the daily message's window is moved to have ended two
        ' minutes ago, and one notice moves to centre 02. Both must drop out.
        RunSql("UPDATE tv_schedule SET tsd_starttime = now() - interval '3 minutes', tsd_endtime = now() - interval '2 minutes' " &
               "WHERE tsc_textmessage = 'Pharmacy is open all day'; UPDATE tv_schedule SET mh_code = '02' WHERE tsc_textmessage = 'Display one notice'")
        Dim strNews As String = News(GetPage())
        Assert.Contains("Welcome to the outpatient department", strNews)
        Assert.DoesNotContain("Pharmacy is open all day", strNews)
        Assert.DoesNotContain("Display one notice", strNews)
    End Sub

    <Fact>
    Public Sub DisplayWithoutNewsHasNoTickers()
        _strForwardedFor = "127.0.0.2"
        Dim strPage As String = GetPage()
        Assert.DoesNotContain("id=""divScroller""", strPage)
        Assert.DoesNotContain("is on leave today", strPage)
    End Sub

    <Fact>
    Public Sub DoctorsOnLeaveTodayScroll()
        Dim strPage As String = GetPage()
        Assert.Contains("Dr. John Varghese(Orthopaedics)     is on leave today", strPage)
        Assert.DoesNotContain("Mary Thomas(Paediatrics)", strPage)
        Assert.Contains("$('#divScroller1').newsTicker({ base: {time: 25000 } });", strPage)
    End Sub

    <Fact>
    Public Sub VideoWindowPlaysTheScheduledFileOrUrl()
        Assert.Contains("<source src='/Media/PatientDocs/TVVideo/welcome.mp4' >", GetPage())
        ' File type 'U' switches from a video tag to an iframe. The player options are joined with
        ' "&" when the URL already has "?", and with "?" otherwise, as the two checks show.
        RunSql("UPDATE tv_schedule SET tsc_filetype = 'U', tsc_filename = 'http://localhost/clip?v=1' WHERE tsc_filename IS NOT NULL")
        Assert.Contains("<iframe id='videot'  src='http://localhost/clip?v=1&loop=1&autoplay=1&controls=1'", GetPage())
        RunSql("UPDATE tv_schedule SET tsc_filename = 'http://localhost/clip' WHERE tsc_filename IS NOT NULL")
        Assert.Contains("<iframe id='videot'  src='http://localhost/clip?loop=1&autoplay=1&controls=1'", GetPage())
    End Sub

    <Fact>
    Public Sub RefreshShowsAndAnnouncesANewCall()
        Dim strPage As String = GetPage()
        Dim strQuietDelta As String = Refresh(strPage)
        ' With no new call, the refresh must neither announce anything nor reload.
        Assert.DoesNotContain("soundDisp();tokenvoice();", strQuietDelta)
        Assert.DoesNotContain("reloadPage();", strQuietDelta)
        ' pcd_calltime is left out, so the row shows up only if the column's default puts it
        ' today.
        RunSql("INSERT INTO patient_call (mh_code, trc_code, pcc_type, vsn_token, pt_no, pcc_patientname, pcc_pgenderage) " &
               "VALUES ('01', 'R1', 'OP', 13, 'P1003', 'new patient', 'M/20')")
        ' The same first page is posted again, so the new call is judged against the list that
        ' page held.
        Dim strDelta As String = Refresh(strPage)
        ' The name was inserted in lower case and is expected to appear title-cased.
        Assert.Matches("(?s)\|updatePanel\|updPanel1\|.*'DispTokenID'>13<.*New Patient", strDelta)
        Assert.Contains("soundDisp();tokenvoice();", strDelta)
        Assert.Contains("value=""Token Number 13""", strDelta)
    End Sub

    <Fact>
    Public Sub RefreshPicksUpANewMessage()
        Dim strPage As String = GetPage()
        RunSql("INSERT INTO tv_schedule (tsc_displaytype, tsc_textmessage, tsc_displayin, tsc_schtype, tsd_starttime, tsd_endtime) " &
               "VALUES ('TT', 'Flu clinic opens today', 'AC', 'P', now() - interval '1 hour', now() + interval '1 hour')")
        Dim strDelta As String = Refresh(strPage)
        ' The message arrives in the uplDetail panel of the delta, and the tickers are restarted.
        Assert.Matches("(?s)\|updatePanel\|uplDetail\|.*Flu clinic opens today", strDelta)
        Assert.Contains("newsTicker();newsTicker1();", strDelta)
    End Sub

    <Fact>
    Public Sub RefreshAfterMidnightClearsTheListAndReloads()
        Dim strYesterday As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        ' Posting the previous day in hdnCallTime, as dd/MM/yyyy in the invariant culture, makes
        ' the page see that the day has changed.
        Dim strDelta As String = Refresh(GetPage(), "", New Dictionary(Of String, String) From {{"hdnCallTime", strYesterday}})
        Assert.Contains("reloadPage();", strDelta)
        Assert.DoesNotContain("Ravi Shankar", strDelta)
    End Sub

    <Fact>
    Public Sub RefreshInFormatOneBlinksTheNewToken()
        Dim strPage As String = GetPage("?Format=1")
        RunSql("INSERT INTO patient_call (mh_code, trc_code, pcc_type, vsn_token, pt_no, pcc_patientname, do_code) " &
               "VALUES ('01', 'R1', 'OP', 14, 'P1004', 'blink patient', 'D1')")
        ' The Format query must be repeated on the postback, which goes to the same URL.
        Dim strDelta As String = Refresh(strPage, "?Format=1")
        Assert.Contains("'DispTokenID pulsetv14D1'>14<", strDelta)
        Assert.Contains("tokenvoice('14');", strDelta)
        ' The pulse class joins the token and the doctor code (14 and D1 give 14D1), so the blink
        ' reaches only the new row's token, name and id.
        Assert.Contains("$('.pulsetv14D1,.pname14D1,.pid14D1').addClass('TokenBlink');", strDelta)
    End Sub

    <Fact>
    Public Sub ConvertToDateRefusesADateThatDoesNotExist()
        Dim dtDate As Date
        ' TryParseExact with an exact format refuses a day the month does not have, such as the
        ' 31st of February; on success, the ByRef argument receives the parsed date.
        Assert.False(New GenFunction().ConvertToDate("31/02/2026", dtDate, "dd/MM/yyyy"))
        Assert.True(New GenFunction().ConvertToDate("28/02/2026", dtDate, "dd/MM/yyyy"))
        Assert.Equal(New Date(2026, 2, 28), dtDate)
    End Sub

End Class
