Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Configuration

Partial Class DisplaySystem_TVFullScreen
    Inherits System.Web.UI.Page
    Dim _genFun As New GenFunction
    Dim _dt As New DataTable
    Private _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
    Private strSlno As String = ""
    Dim needSound As Boolean = False

    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' A missing session entry is Nothing, and in VB Nothing compares equal to "", so this
        ' branch runs for a brand-new session as well as for values that were set to empty
        ' strings. Or evaluates both session reads before combining them.
        If Session("UserCode") = "" Or Session("HoCode") = "" Then


            ' Direct-URL entry: when the request carries a verificationcode, it is trimmed and
            ' passed with the "A" argument to GetDecriptData, and the session is seeded from the
            ' result. A value that is present but blank is skipped, and the page goes on with
            ' whatever the session already holds.
            If Not IsNothing(Request("verificationcode")) Then
                If Len(Trim(Request("verificationcode"))) > 0 Then
                    Dim retData As String
                    retData = _genFun.GetDecriptData(Trim(Request("verificationcode")), "A")
                    ' The decoded text is split by position: its first four characters become
                    ' UserCode and its last two become HoCode, each trimmed. For a decoded value
                    ' "ABCD-XY" this gives UserCode "ABCD" and HoCode "XY". A decoded value
                    ' shorter than six characters gives pieces that overlap, such as "ABC" and
                    ' "BC" from "ABC".
                    Session("UserCode") = Trim(Left(retData, 4))
                    Session("HoCode") = Trim(Right(retData, 2))
                    ' If either piece is empty after trimming, an error dialog is scripted and the
                    ' whole load stops. No grid, message, video or layout is built for this
                    ' request.
                    If Session("UserCode") = "" OrElse Session("HoCode") = "" Then
                        _genFun.RunScript(Me, "ShowError('Error','Failed to load from direct url');", True)
                        Return
                    End If
                End If

            End If
        End If
        ' First-request build, and the order matters. The hidden flags start at "N". fillsession
        ' puts Slno, HoCode and type into the session. setDivs reads the display unit with those
        ' values and may turn the flags on. Only then do the fill methods run, because
        ' fillMessages, fillVideo and filldoctorLeave return early while their flag is still "N".
        If Not Page.IsPostBack Then
            Try
                ' hdnscrollnews gates both ticker methods and hdnvideodispyn gates fillVideo. Both
                ' are hidden fields, so the "Y" that setDivs may write survives into later
                ' postbacks and is read again by btnrefreshs_ServerClick.
                hdnscrollnews.Value = "N"
                hdnvideodispyn.Value = "N"
                fillsession()
                setDivs()
                ' fillGrid runs after setDivs so that hdnfontperc already holds the font size it
                ' applies to the call list.
                fillGrid()
                fillMessages()
                fillVideo()
                filldoctorLeave()
                _genFun.RunScript(Me, "changeTitle();", True)
            Catch ex As Exception
                ' An exception escaping one of these steps skips every step after it. setDivs and
                ' filldoctorLeave have no handler of their own, so their failures land here. The
                ' error is only logged, with the method name, message and raw URL, and no error
                ' dialog is scripted from this block.
                Dim _genFun As New GenFunction

                _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try
        End If
        ' Runs on every request, postbacks included, so the layout styles from the display unit
        ' are applied again each time. On a first request setDivs therefore runs twice.
        setDivs()
        _genFun.RunScript(Me, "changeTitle();", True)
        ' Requests a click on #btnFullscreen and a page-height recalculation after every request,
        ' including refresh postbacks.
        _genFun.RunScript(Me, "$('#btnFullscreen').click();setpageheight();", True)

    End Sub
    ''' <summary>
    ''' Decides which display this page serves. An explicit Slno in the query string wins; otherwise
    ''' the display is looked up by the client's IP address. Most fill methods call this at their
    ''' start, so the session is re-resolved on every build and refresh rather than once per visit.
    ''' </summary>
    Private Sub fillsession()
        Try
            Dim dt As DataTable
            Dim _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
            ' Slno and type are copied together from the query string. A missing type leaves
            ' Session("type") as Nothing, which later compares equal to "" rather than to "OPR",
            ' so the page takes the non-OPR path.
            If Request.QueryString("Slno") <> "" Then
                Session("Slno") = Request.QueryString("Slno")
                If Request.QueryString("Slno") <> "" Then
                    Session("type") = Request.QueryString("type")

                End If
            Else
                ' IP-based lookup: only the first returned row is used. It overwrites HoCode in
                ' the session as well as Slno and type, replacing any hospital code set earlier by
                ' the verificationcode path. If no row matches, the session keeps its earlier
                ' values unchanged.
                Dim strip As String = _genFun.GetClientIPAddress()
                dt = _TVDisplayBll.GetDISPDetails(strip)
                If dt.Rows.Count > 0 Then
                    Session("Slno") = dt.Rows(0)("TDN_SLNO").ToString()
                    Session("HoCode") = dt.Rows(0)("MH_CODE").ToString()
                    Session("type") = dt.Rows(0)("TDC_TYPE").ToString()
                End If


            End If
            _genFun.RunScript(Me, "setpageheight();", True)

        Catch ex As Exception
            ' Failures are shown on screen through ShowError and logged with the method name and
            ' raw URL. The caller carries on with whatever session values were set before the
            ' failure.
            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the call list for displays of type "OPR". It reads the display unit's settings, then
    ''' the current calls from GetOPCallsDisplay, and renders one block per call up to the unit's
    ''' token limit into divItemSelection. It plays the chime and voice only when the combined token
    ''' and call-count signature differs from the last one shown. When the display unit has no row,
    ''' nothing on screen changes, ticker visibility included.
    ''' </summary>
    Private Sub fillgridOPRecp()
        Dim strCallData As String = ""

        Dim strSlno As String = ""
        Dim i As Integer = 0
        Dim dt As New DataTable
        Dim strNewToken As String = ""
        strSlno = ""
        strSlno = Session("Slno")
        Dim strToken As String = ""
        ' dt carries the display-unit settings, TDN_NOTOKENS and the TDC_ flags, and only its
        ' first row is ever read. dtToken holds one row per call to be shown.
        dt = _TVDisplayBll.LoadDisplayUnit(Session("HoCode"), strSlno)

        Dim dtToken As DataTable
        dtToken = _TVDisplayBll.GetOPCallsDisplay(Session("HoCode"), strSlno)
        ' Both tables must have rows for calls to be drawn. With a unit but no calls, the inner
        ' block is skipped. The list is then cleared by the empty assignment below and ticker
        ' visibility is still updated, but no sound check runs.
        If dt.Rows.Count > 0 Then
            If dtToken.Rows.Count > 0 Then
                Dim intNoTokens As Integer = 0
                ' TDN_NOTOKENS caps how many calls are drawn. A null leaves intNoTokens at 0.
                ' Because the exit test below compares i + 1 with it, 0 never matches and every
                ' call row is rendered.
                If Not IsDBNull(dt.Rows(0)("TDN_NOTOKENS")) Then
                    intNoTokens = dt.Rows(0)("TDN_NOTOKENS")
                End If
                ' QMSTokenGenerateType from configuration chooses the token text. "S" shows the
                ' TokenNumber column as it is. Any other value shows TTN_TOKEN with hyphens and
                ' spaces stripped, so "OP - 12" becomes "OP12".
                Dim strTokenGenerationType As String = _genFun.GetConfiguration("QMSTokenGenerateType")
                Dim j As Integer

                For i = 0 To dtToken.Rows.Count - 1
                    strToken = ""
                    If strTokenGenerationType = "S" Then
                        strToken = dtToken.Rows(i)("TokenNumber").ToString()
                    Else
                        strToken = dtToken.Rows(i)("TTN_TOKEN").ToString.Replace("-", "").Replace(" ", "")
                    End If


                    ' Builds the signature of what is on screen. Each row appends its TTN_TOKEN
                    ' followed by its NoOfcalls, so token "A12" called twice contributes "A122". A
                    ' recall raises NoOfcalls and changes the signature even when the token list
                    ' itself is the same, which lets a repeated call ring again.
                    strNewToken = strNewToken & dtToken.Rows(i)("TTN_TOKEN") & dtToken.Rows(i)("NoOfcalls")

                    ' Block markup is produced only when token view is on. With it off,
                    ' strCallData stays empty and divItemSelection is cleared, yet the signature
                    ' is still built and compared, so sound can still play.
                    If dt.Rows(0)("TDC_TOKENVIEW") = "Y" Then


                        strCallData = strCallData + "<div  class='MainDiv OPMainDiv changeHeightOP' >"
                        strCallData = strCallData + "<div  id='TokenViewDiv'  style='float:left;' class='TokenViewDiv TokenViewOP'>"
                        ' For a null TTN_TOKEN the token div and the speech phrase are skipped.
                        ' The surrounding block and the room cell are still written.
                        If Not IsDBNull(dtToken.Rows(i)("TTN_TOKEN")) Then
                            strCallData = strCallData + "<div  id='divTKview' class='DispTokenID changesizeOP'>" + strToken + "</div>"

                            ' VText carries the phrase the client voice script reads. It is reset
                            ' to a single space for every row that has a token, so after the loop
                            ' it holds the phrase for the last rendered row.
                            VText.Value = " "

                            If dt.Rows(0)("TDC_TOKENSPEECH") = "Y" Then
                                If strTokenGenerationType = "S" Then
                                    strToken = dtToken.Rows(i)("TokenNumber").ToString()
                                    ' For "S" tokens longer than two characters, the digits are
                                    ' spelled out one by one. Starting from the single space set
                                    ' above, "123" builds "  1 2 3", which gives "Token Number   1
                                    ' 2 3". Tokens of one or two characters, such as "12", are
                                    ' read whole as "Token Number 12".
                                    If strToken.Length > 2 Then

                                        For j = 0 To strToken.Length - 1
                                            If VText.Value <> "" Then
                                                VText.Value = VText.Value + " "
                                            End If

                                            VText.Value = VText.Value + strToken.Substring(j, 1)
                                        Next
                                        VText.Value = "Token Number " + VText.Value
                                    Else
                                        VText.Value = "Token Number " + strToken
                                    End If
                                Else

                                    VText.Value = "Token Number " + strToken
                                End If


                            End If
                        End If


                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='float:left;' class='RoomDiv ChangeRoomOP'>"
                        ' The room name appears only when the unit enables room display and the
                        ' row's ROOMNAME is not null. StrConv with ProperCase turns "CONSULT ROOM
                        ' 3" into "Consult Room 3".
                        If dt.Rows(0)("TDC_PCALLROOM") = "Y" Then
                            If Not IsDBNull(dtToken.Rows(i)("ROOMNAME")) Then
                                strCallData = strCallData + "<div id='ptRoom' class='DispDivRoom changesizeOP'>" + StrConv(dtToken.Rows(i)("ROOMNAME").ToString(), VbStrConv.ProperCase) + "</div>"

                            End If
                        End If

                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "</div>"

                    End If
                    If strCallData <> "" Then
                        ' The font size from setDivs is applied only when some markup exists.
                        ' hdnfontperc holds a plain number that is sent as pixels, so 28 becomes
                        ' font-size 28px.
                        If hdnfontperc.Value <> "" Then
                            divItemSelection.Style.Add("font-size", hdnfontperc.Value + "px")
                        End If
                        _genFun.RunScript(Me, "setpageheight();", True)
                    End If

                    ' The limit check comes after the row is rendered. TDN_NOTOKENS = 3 with five
                    ' call rows draws rows 0 to 2 and then stops. The clear div is appended only
                    ' after this check, so the last drawn row has no trailing clear div.
                    If (i + 1 = intNoTokens) Then

                        Exit For
                    End If
                    strCallData = strCallData + "  <div class='clear' ></div>"
                Next
                ' prvNRToken is a hidden field, so the previous signature survives postbacks.
                ' Sound plays on the first build and afterwards only when the signature changes,
                ' and the stored value is updated at the same moment.
                If strNewToken <> prvNRToken.Value Then
                    _genFun.RunScript(Me, "soundDisp();tokenvoice();", False)
                    _genFun.RunScript(Me, "setpageheight();", True)
                    prvNRToken.Value = strNewToken
                End If
            End If

            ' This assignment also runs when strCallData is empty, which clears any earlier list,
            ' but only when the display unit exists.
            divItemSelection.InnerHtml = strCallData.ToString()
            ' TDC_SCROLLNEWS shows or hides both tickers together. Hiding them also strips the
            ' "hid" attribute from both.
            If dt.Rows(0)("TDC_SCROLLNEWS") = "Y" Then

                divScroller.Visible = True
                divScroller1.Visible = True

            Else

                divScroller.Visible = False
                divScroller1.Visible = False
                divScroller1.Attributes.Remove("hid")
                divScroller.Attributes.Remove("hid")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the call list for every display type except "OPR", which it hands entirely to
    ''' fillgridOPRecp. It loads the current calls with LoadTokensinTV and picks one of four
    ''' layouts: a single lab-result card, a doctor table, a per-doctor card with next patients, or
    ''' a plain grid. It writes the markup into divItemSelection and sounds the chime when needSound
    ''' ends True. Finally it re-reads the display unit to set ticker visibility.
    ''' </summary>
    Private Sub fillGrid()
        Dim strCallData As String = ""
        Dim i As Integer = 0
        ' Hospital settings are fetched only on the non-OPR path, and they supply WebImagePath for
        ' patient photos.
        Dim _Settings As Cylaza.Mediware.CAS.Core.HospitalSettingsDto = New Cylaza.Mediware.CAS.Core.HospitalSettingsDto
        Dim _SettingsBll As Cylaza.Mediware.CAS.Domain.SettingsBLL = New Cylaza.Mediware.CAS.Domain.SettingsBLL
        Try
            ' needSound is reset for each build. Only the lab-result patient check and the per-row
            ' serial comparisons below set it.
            needSound = False
            Dim _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
            Dim dtLoadBulletin As DataTable
            Dim strSlno As String = ""
            Dim dt As New DataTable
            Dim sTypes As String
            dtLoadBulletin = New DataTable
            strSlno = ""
            Dim strTokendata As String = ""

            ' txtslnos is cleared at the start, so a build with no serial rows leaves it empty.
            ' The refresh handler falls back to this field when Session("SlnoToken") is empty.
            txtslnos.Value = ""
            ' fillsession runs first so that Slno, HoCode and type reflect the query string or the
            ' client address for this build.
            fillsession()
            strSlno = Session("Slno")
            sTypes = Session("type")
            If Session("type") = "OPR" Then
                fillgridOPRecp()
            Else


                _Settings = _SettingsBll.GetHospitalSettings
                txtslnos.Value = ""
                ' The third argument is empty here. btnrefreshs_ServerClick passes the
                ' comma-joined serials from the last build instead. Layout flags such as
                ' TDC_TOKENVIEW come back on every row and are read per row below.
                dt = _TVDisplayBll.LoadTokensinTV(Session("HoCode"), strSlno, "")
                If dt.Rows.Count > 0 Then
                    ' With rows present, the info panel is hidden. The Else branch at the end
                    ' shows it and hides the list when there are no calls.
                    _genFun.RunScript(Me, "$('#infodiv').hide();", True)
                    _genFun.RunScript(Me, "setpageheight();", True)
                    Dim intNoTokens As Integer = 0
                    If Not IsDBNull(dt.Rows(0)("TDN_NOTOKENS")) Then
                        intNoTokens = dt.Rows(0)("TDN_NOTOKENS")
                    End If

                    ' The lab-result card is used only when exactly one row comes back and its
                    ' type is "LR". Two or more rows, even if all are "LR", fall through to the
                    ' table layouts. And evaluates both operands, so row 0 is always inspected.
                    If dt.Rows(0)("PCC_TYPE") = "LR" And dt.Rows.Count = 1 Then
                        strCallData = strCallData + "<div class='MainDivforLR' style='overflow:hidden;'>"
                        strCallData = strCallData + "<div class='MainDiv' style='overflow:hidden;'>"
                        strCallData = strCallData + "<div  class='DispDivTitleForLR'>"
                        strCallData = strCallData + "Next Lab Result Delivery"
                        strCallData = strCallData + "</div>"

                        strCallData = strCallData + "</div>"

                        ' The card emits label rows and value rows as separate divs. Each label,
                        ' "Token", "Patient Number", "Patient Name" or "Gender/Age", appears only
                        ' when its TDC_ flag is "Y" and its value is not null. The surrounding div
                        ' is always written, so a hidden field leaves an empty line.
                        strCallData = strCallData + "<div id='' style='padding-top: 1%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_TOKENVIEW") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("VSN_TOKEN")) Then
                                strCallData = strCallData + "<span  class='DispLabelForLR' >"
                                strCallData = strCallData + "Token"
                                strCallData = strCallData + "</span>"
                                ' Both the label block and the value block set VText for the lab
                                ' token, so the phrase comes out the same. With speech off, VText
                                ' stays a single space.
                                VText.Value = " "

                                If dt.Rows(0)("TDC_TOKENSPEECH") = "Y" Then
                                    VText.Value = "Token Number " & dt.Rows(0)("VSN_TOKEN")

                                End If
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='TokenViewDiv'  class='PatientNameDivForLR'>"

                        If dt.Rows(0)("TDC_TOKENVIEW") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("VSN_TOKEN")) Then
                                strCallData = strCallData + "<div id='divTKview'  class='DispTokenIDForLR'>"
                                strCallData = strCallData + dt.Rows(0)("VSN_TOKEN").ToString()
                                strCallData = strCallData + "</div>"
                                VText.Value = " "

                                If dt.Rows(0)("TDC_TOKENSPEECH") = "Y" Then
                                    VText.Value = "Token Number " & dt.Rows(0)("VSN_TOKEN").ToString()

                                End If
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div style='float:right; padding: 2% 0%;'>"
                        ' With photo display on, a stored image name is served from WebImagePath
                        ' plus "/PatientPhoto/". With no image name, a placeholder picture is used
                        ' instead.
                        If dt.Rows(0)("TDC_PPHOTO") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PTC_PATIENTIMAGENAME")) Then

                                strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(0)("PTC_PATIENTIMAGENAME").ToString() + "' style='height: 100px;margin-top: -35px;' id='imgPatient'/>"
                            Else
                                strCallData = strCallData + "<img src='img/nophoto.png' style='width:70%;height:1%;' id='imgPatient'/>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PID") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PT_NO")) Then
                                ' For the lab card, sound depends on the patient number. It plays
                                ' only when PT_NO differs from prvPtid, which is then updated.
                                ' Equal numbers leave needSound False, so redrawing the same
                                ' patient stays silent.
                                If dt.Rows(0)("PT_NO") = prvPtid.Value Then
                                Else
                                    needSound = True
                                    prvPtid.Value = dt.Rows(0)("PT_NO")
                                End If
                                strCallData = strCallData + "<span  class='DispLabelForLR'>"
                                strCallData = strCallData + "Patient Number"
                                strCallData = strCallData + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PID") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PT_NO")) Then
                                strCallData = strCallData + "<div id='ptid' class='DispDivPTID'>" + dt.Rows(0)("PT_NO").ToString() + "</div>"

                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        strCallData = strCallData + "<div id='' class='DispLabelForLR'>"
                        If dt.Rows(0)("TDC_PNAME") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PATIENTNAME")) Then
                                strCallData = strCallData + "Patient Name"
                            End If
                        End If
                        strCallData = strCallData + "</div>"

                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='float:left;width:100%;' class='PatientNameDiv'>"
                        strCallData = strCallData + "<div id='ptname' class='DispDivPTName'>"
                        If dt.Rows(0)("TDC_PNAME") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PATIENTNAME")) Then
                                strCallData = strCallData + "" + StrConv(dt.Rows(0)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PGENDERAGE") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PGENDERAGE")) Then
                                strCallData = strCallData + "<span id='ptAge' class='DispLabelForLR'>"
                                strCallData = strCallData + "Gender/Age"
                                strCallData = strCallData + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PGENDERAGE") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PGENDERAGE")) Then
                                strCallData = strCallData + "<span id='ptAge' class='DispDivGdrForLR'>" + StrConv(dt.Rows(0)("PCC_PGENDERAGE").ToString(), VbStrConv.ProperCase) + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"


                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div class='divTvNormal' style='height:5px;background-color:white;'></div>"
                    Else


                        ' Flags for the multi-row layouts are read once, from the first row, since
                        ' i is still 0 here. doctorname "Y" selects the doctor table. Otherwise
                        ' doctortokenview "Y" selects the per-doctor card with next patients.
                        ' Otherwise the plain grid is used.
                        Dim doctortokenview = "N"
                        Dim doctorname As String = ""
                        Dim esttokenview As String = "N"

                        If Not IsDBNull(dt.Rows(0)("TDC_DOCTORVIEW")) Then

                            If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" Then
                                doctorname = "Y"
                            End If
                        End If

                        If Not IsDBNull(dt.Rows(0)("TDC_OPNEXTTOKENVIEW")) Then
                            If dt.Rows(i)("TDC_OPNEXTTOKENVIEW") = "Y" Then
                                doctortokenview = "Y"
                            End If
                        End If
                        ' Every row compares its PCN_SLNO with the PCN_SLNO hidden field and then
                        ' stores its own. After the loop, needSound therefore holds only the
                        ' result for the last processed row, and the field keeps that row's
                        ' serial.
                        For i = 0 To dt.Rows.Count - 1
                            If doctorname = "Y" Then
                                If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                    If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                        needSound = False
                                    Else
                                        needSound = True
                                        PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()

                                    End If

                                    ' strTokendata joins the serials of processed rows with
                                    ' commas, for example "101,102,103". It is copied to txtslnos
                                    ' and Session("SlnoToken") after each row so the refresh
                                    ' handler can pass it back to LoadTokensinTV. hdnCallTime
                                    ' keeps the CallTime of the last processed row for the
                                    ' day-change check.
                                    If Trim(strTokendata) <> "" Then
                                        strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                    Else
                                        strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                    End If
                                    txtslnos.Value = strTokendata.ToString()
                                    hdnCallTime.Value = dt.Rows(i)("CallTime").ToString()
                                    Session("SlnoToken") = strTokendata.ToString()
                                End If
                                ' The header row is written once, before the first data row. Its
                                ' columns follow the same flags as the row cells. A "PB" call type
                                ' labels the room column COUNTER instead of OPD ROOM.
                                If i = 0 Then
                                    strCallData = strCallData + "<div class='Headdiv' style='overflow:hidden;width:100%;'>"
                                    strCallData = strCallData + "<table>"



                                    strCallData = strCallData + "<tr>"
                                    If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                        If dt.Rows(i)("PCC_TYPE") = "PB" Then
                                            strCallData = strCallData + "<td  class='divDisplayHead Roomhead'>COUNTER</td>"
                                        Else
                                            strCallData = strCallData + "<td  class='divDisplayHead Roomhead'>OPD ROOM</td>"
                                        End If

                                    End If

                                    ' The DOCTOR heading is left out for "PB" calls. The doctor
                                    ' cell below is written whenever doctor view is on, whatever
                                    ' the call type.
                                    If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" And dt.Rows(i)("PCC_TYPE") <> "PB" Then
                                        strCallData = strCallData + "<td   class='divDisplayHead DoctorHead'>DOCTOR</td>"

                                    End If
                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        strCallData = strCallData + "<td class='divDisplayHead TokenHead'>TOKEN</td>"

                                    End If
                                    strCallData = strCallData + "</tr>"

                                    strCallData = strCallData + "</table>"
                                    strCallData = strCallData + "</div>"
                                End If
                                ' Each doctor-table row holds the room cell, the doctor cell with
                                ' a "Dr." prefix, an optional photo and the token cell. The room
                                ' cell's div is always present and is filled only when room
                                ' display is on. A thin white divider div follows each row.
                                strCallData = strCallData + "<div class='MainDiv' style='overflow:hidden;'>"
                                strCallData = strCallData + "<div id='' style='float:left;' class='RoomDiv'>"
                                If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("TRC_DISPLAYNAME")) Then
                                        strCallData = strCallData + "<div id='ptRoom' class='DispDivRoom'>" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase) + "</div>"

                                    End If
                                End If

                                strCallData = strCallData + "</div>"
                                If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" Then
                                    strCallData = strCallData + "<div id='' style='float:left;' class='PatientNameDiv'>"
                                    If Not IsDBNull(dt.Rows(i)("DOC_NAME")) Then


                                        strCallData = strCallData + "<div id='ptRoom' class='DispDivPTName'>" + "Dr." & StrConv(dt.Rows(i)("DOC_NAME").ToString(), VbStrConv.ProperCase) + "</div>"
                                    End If

                                    strCallData = strCallData + "</div>"
                                End If

                                If dt.Rows(i)("TDC_PPHOTO") = "Y" Then
                                    strCallData = strCallData + "<div style='float:left;'>"
                                    If Not IsDBNull(dt.Rows(i)("PTC_PATIENTIMAGENAME")) Then
                                        strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(i)("PTC_PATIENTIMAGENAME").ToString() + "' style='width:50px;' id='imgPatient'/>"
                                    Else
                                        strCallData = strCallData + "<img src='img/nophoto.png' style='width:50px;' id='imgPatient'/>"
                                    End If
                                    strCallData = strCallData + "</div>"

                                End If


                                strCallData = strCallData + "<div id='TokenViewDiv' style='float:left;' class='TokenViewDiv'>"
                                If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                        strCallData = strCallData + "<div id='divTKview' class='DispTokenID'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                        ' For "PB" rows the phrase also names TRC_DISPLAYNAME so
                                        ' the counter is announced. This If/Else runs whether or
                                        ' not TDC_TOKENSPEECH is "Y", and its result replaces the
                                        ' one set just above.
                                        VText.Value = " "

                                        If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                            VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()

                                        End If
                                        If dt.Rows(i)("PCC_TYPE") = "PB" Then
                                            VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString() & " " & dt.Rows(i)("TRC_DISPLAYNAME").ToString()
                                        Else
                                            VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()
                                        End If

                                    End If
                                End If
                                strCallData = strCallData + "</div>"

                                strCallData = strCallData + "</div>"
                                strCallData = strCallData + "<div class='divTvNormal' style='height:5px;background-color:white;'></div>"

                            Else
                                ' Per-doctor card layout. When the row has a CS_CODE, the doctor's
                                ' upcoming tokens are fetched with LoadNextTokensinTV using the
                                ' hospital code, DO_CODE and CS_CODE. Without a CS_CODE,
                                ' dtLoadBulletin keeps the table from the previous row, or the
                                ' empty table it started with.
                                If doctortokenview = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("CS_CODE")) Then
                                        dtLoadBulletin = _TVDisplayBll.LoadNextTokensinTV(Session("HoCode"), dt.Rows(i)("DO_CODE"), dt.Rows(i)("CS_CODE"))
                                    End If
                                    If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                        If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                            needSound = False
                                        Else
                                            needSound = True
                                            PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        If Trim(strTokendata) <> "" Then
                                            strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                        Else
                                            strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        txtslnos.Value = strTokendata.ToString()
                                        hdnCallTime.Value = dt.Rows(i)("CallTime").ToString()
                                        Session("SlnoToken") = strTokendata.ToString()
                                    End If
                                    ' The card shows the room display name as its heading, then
                                    ' the token, the patient id and the name, each under its own
                                    ' flag.
                                    strCallData = strCallData + "<div class='dr1main' style='overflow:hidden; margin-top: 4px;'>"
                                    strCallData = strCallData + "<div class='drname'>" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase) + "</div>"

                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                            strCallData = strCallData + "<div id='divTKview' style='' class='pnumber'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                            VText.Value = " "

                                            If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                                VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()

                                            End If
                                        End If
                                    End If
                                    If dt.Rows(i)("TDC_PID") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PT_NO")) Then
                                            strCallData = strCallData + "<div id='ptid' style='' class='pid'>" + dt.Rows(i)("PT_NO").ToString() + "</div>"

                                        End If
                                    End If

                                    strCallData = strCallData + "<div id='ptname' style='/*padding: 3px 245px !important;overflow:none !important;*/' class='pname'>"
                                    If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PATIENTNAME")) Then
                                            ' Long names are shortened to fit the card. A name
                                            ' over 28 characters keeps its first 25 and gains
                                            ' "...", so a 30-character name shows as 28
                                            ' characters. Names of 26 to 28 characters are shown
                                            ' whole.
                                            If Len(dt.Rows(i)("PCC_PATIENTNAME").ToString()) > 28 Then
                                                strCallData = strCallData + StrConv((Left(dt.Rows(i)("PCC_PATIENTNAME").ToString(), 25) + "..."), VbStrConv.ProperCase)
                                            Else
                                                strCallData = strCallData + StrConv(dt.Rows(i)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                                            End If
                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "</div>"


                                    Dim j1 As Integer = 0

                                    ' Next-patients strip. The first upcoming row gets class np1
                                    ' and every later one np2, floated right, since j1 only moves
                                    ' from 0 to 1. Token numbers come from the upcoming rows. The
                                    ' null check and the patient-id flag come from the current
                                    ' call row.
                                    If dtLoadBulletin.Rows.Count > 0 Then
                                        strCallData = strCallData + "<div style='background-color:#F0F0F0;line-height:30px;' class='next'>Next Patients</div>" & " <div style='background-color:#F0F0F0;float:left;width: 100%;'>"
                                        For Each r1 As DataRow In dtLoadBulletin.Rows
                                            If j1 = 0 Then
                                                strCallData = strCallData + "<div class='np1'>"
                                                j1 = j1 + 1
                                            Else
                                                strCallData = strCallData + "<div style='float:right;' class='np2'>"
                                            End If
                                            If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                                strCallData = strCallData + "<div id='divTKview' style='' class='npnumber'>" + r1("VSN_TOKEN").ToString() + "</div>"
                                            End If
                                            If dt.Rows(i)("TDC_PID") = "Y" Then
                                                If Not IsDBNull(r1("PT_NO")) Then
                                                    strCallData = strCallData + "<div id='ptid' style='' class='npid'>" + r1("PT_NO").ToString() + "</div>"

                                                End If
                                            End If
                                            strCallData = strCallData + "</div>"

                                        Next
                                        strCallData = strCallData + "</div>"
                                    End If


                                Else
                                    ' Plain grid layout, used when neither doctor view nor the
                                    ' next-token view is on. Serial and call-time tracking work as
                                    ' in the doctor table.
                                    If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                        If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                            needSound = False
                                        Else
                                            needSound = True
                                            PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()

                                        End If
                                        If Trim(strTokendata) <> "" Then
                                            strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                        Else
                                            strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        txtslnos.Value = strTokendata.ToString()
                                        hdnCallTime.Value = dt.Rows(i)("CallTime").ToString()
                                        Session("SlnoToken") = strTokendata.ToString()
                                    End If

                                    ' The header strip is built once and mirrors the row columns.
                                    ' It holds an empty photo placeholder, then Token, Bill#,
                                    ' Patient# and Name grouped together, then Room. Each heading
                                    ' is written only when its flag is on.
                                    If i = 0 Then
                                        strCallData = strCallData + "<div class='Headdiv' style='overflow:hidden;width:100%;'>"
                                        strCallData = strCallData + "<table style='width:100%'>"
                                        strCallData = strCallData + "<tr>"
                                        strCallData = strCallData + "<td class='divDisplayHead' style='width:100%'>"
                                        If dt.Rows(i)("TDC_PPHOTO") = "Y" Then
                                            strCallData = strCallData + "<div style='float:left;'>"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "<div id='TokenHeadView' style='float:left;' class='TokenHeadView'>"
                                        If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                            strCallData = strCallData + "<div id='divTKview'>Token"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "<div id='BillHeadView' style='float:left;' class='BillHeadView'>"
                                        If dt.Rows(i)("Tdc_Billno") = "Y" Then
                                            strCallData = strCallData + "<div id='divBillview'>Bill#"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "<div id='' style='float:left;' class='PatientHeadView'>"
                                        strCallData = strCallData + "<div id='PatientNoHeadView' style='float:left;' class='PatientNoHeadView'>"
                                        If dt.Rows(i)("TDC_PID") = "Y" Then
                                            strCallData = strCallData + "<div id='ptid' class='NoHead'>Patient#"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "<div id='PatientHeadView' style='float:left;' class='PatientNameHeadView'>"
                                        If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                            strCallData = strCallData + "<div id='ptname' class='NameHead'>"
                                            strCallData = strCallData + "Name"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "<div id='RoomHeadView' style='float:left;' class='RoomHeadView'>"
                                        If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                            strCallData = strCallData + "<div id='ptRoom'>Room"
                                            strCallData = strCallData + "</div>"
                                        End If
                                        strCallData = strCallData + "</div>"
                                        strCallData = strCallData + "</td>"
                                        strCallData = strCallData + "</tr>"
                                        strCallData = strCallData + "</table>"
                                        strCallData = strCallData + "</div>"
                                    End If


                                    ' Plain grid rows run in this order: photo, token, bill
                                    ' number, patient block, room, then the divider. This matches
                                    ' the header strip above.
                                    strCallData = strCallData + "<div class='MainDiv' style='overflow:hidden;'>"
                                    If dt.Rows(i)("TDC_PPHOTO") = "Y" Then
                                        strCallData = strCallData + "<div style='float:left;'>"
                                        If Not IsDBNull(dt.Rows(i)("PTC_PATIENTIMAGENAME")) Then
                                            strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(i)("PTC_PATIENTIMAGENAME").ToString() + "' style='width:50px;' id='imgPatient'/>"
                                        Else
                                            strCallData = strCallData + "<img src='img/nophoto.png' style='width:50px;' id='imgPatient'/>"
                                        End If
                                        strCallData = strCallData + "</div>"

                                    End If


                                    strCallData = strCallData + "<div id='TokenViewDiv' style='float:left;' class='TokenViewDiv'>"
                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                            strCallData = strCallData + "<div id='divTKview' class='DispTokenID'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                            VText.Value = " "

                                            If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                                ' For "PB" calls the spoken phrase adds COUNTERNAME.
                                                ' Other types read only the token.
                                                If dt.Rows(i)("PCC_TYPE") = "PB" Then
                                                    VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString() & " " & dt.Rows(i)("COUNTERNAME").ToString()
                                                Else
                                                    VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()
                                                End If

                                            End If

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "<div id='BillViewDiv' style='float:left;' class='BillViewDiv'>"
                                    ' The bill number appears only when Tdc_Billno is "Y" and
                                    ' Pcc_Billno is not null. The empty BillViewDiv is still
                                    ' written so the columns keep their places.
                                    If dt.Rows(i)("Tdc_Billno") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("Pcc_Billno")) Then
                                            strCallData = strCallData + "<div id='divBillview' class='DispBillNo'>" + dt.Rows(i)("Pcc_Billno").ToString() + "</div>"

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    ' The patient wrapper div is opened only when at least one of
                                    ' id, name or gender/age is enabled. The matching close below
                                    ' tests the same three flags, so the opening and closing tags
                                    ' stay paired.
                                    If dt.Rows(i)("TDC_PID") = "Y" Or dt.Rows(i)("TDC_PNAME") = "Y" Or dt.Rows(i)("TDC_PGENDERAGE") = "Y" Then
                                        strCallData = strCallData + "<div id='' style='float:left;' class='PatientNameDiv'>"
                                    End If

                                    If dt.Rows(i)("TDC_PID") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PT_NO")) Then
                                            strCallData = strCallData + "<div id='ptid' class='DispDivPTID'>" + dt.Rows(i)("PT_NO").ToString() + "</div>"

                                        End If
                                    End If

                                    strCallData = strCallData + "<div id='ptname' class='DispDivPTName'>"
                                    If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PATIENTNAME")) Then
                                            strCallData = strCallData + "" + StrConv(dt.Rows(i)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                                        End If
                                    End If
                                    ' Gender/age is written as a span inside the name div, so it
                                    ' follows the name on the same line.
                                    If dt.Rows(i)("TDC_PGENDERAGE") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PGENDERAGE")) Then
                                            strCallData = strCallData + "<span id='ptAge' class='DispDivPTAge'>" + StrConv(dt.Rows(i)("PCC_PGENDERAGE").ToString(), VbStrConv.ProperCase) + "</span>"

                                        End If
                                    End If


                                    strCallData = strCallData + "</div>"

                                    If dt.Rows(i)("TDC_PID") = "Y" Or dt.Rows(i)("TDC_PNAME") = "Y" Or dt.Rows(i)("TDC_PGENDERAGE") = "Y" Then


                                        strCallData = strCallData + "</div>"
                                    End If


                                    ' The room text is written when TRC_DISPLAYNAME is not null.
                                    ' For "PB" rows the text is COUNTERNAME; for other rows it is
                                    ' TRC_DISPLAYNAME.
                                    strCallData = strCallData + "<div id='' style='float:left;' class='RoomDiv'>"
                                    If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("TRC_DISPLAYNAME")) Then
                                            strCallData = strCallData + "<div id='ptRoom' class='DispDivRoom'>"
                                            If dt.Rows(i)("PCC_TYPE") = "PB" Then
                                                strCallData = strCallData + "" + StrConv(dt.Rows(i)("COUNTERNAME").ToString(), VbStrConv.ProperCase)
                                            Else
                                                strCallData = strCallData + "" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase)
                                            End If


                                            strCallData = strCallData + "</div>"

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"

                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "<div class='divTvNormal' style='height:5px;background-color:white;'></div>"
                                End If

                            End If

                            ' This is the same cap as in fillgridOPRecp, checked after drawing.
                            ' TDN_NOTOKENS = 4 shows at most four rows, and 0 or null shows every
                            ' row.
                            If (i + 1 = intNoTokens) Then

                                Exit For
                            End If

                        Next
                    End If
                    If strCallData <> "" Then
                        If hdnfontperc.Value <> "" Then
                            divItemSelection.Style.Add("font-size", hdnfontperc.Value + "px")
                        End If
                        _genFun.RunScript(Me, "setpageheight();", True)
                    End If

                    ' This assignment also runs when strCallData is empty, which clears the
                    ' previous list.
                    divItemSelection.InnerHtml = strCallData.ToString()
                    ' Chime and voice play at most once per build, after the markup is in place.
                    ' The voice script therefore reads the VText left by the last rendered row.
                    If needSound = True Then
                        _genFun.RunScript(Me, "soundDisp();tokenvoice();", False)
                        _genFun.RunScript(Me, "setpageheight();", True)
                    End If

                    If dt.Rows(0)("TDC_PCALLROOM") = "Y" _
                        And dt.Rows(0)("TDC_PGENDERAGE") = "Y" _
                        And dt.Rows(0)("TDC_PNAME") = "Y" _
                        And dt.Rows(0)("TDC_PID") = "Y" _
                        And dt.Rows(0)("TDC_PPHOTO") = "Y" Then
                    ElseIf dt.Rows(0)("TDC_PID") = "N" Then
                    End If


                Else
                    _genFun.RunScript(Me, "$('#infodiv').show();$('#divItemSelection').hide();", True)
                    _genFun.RunScript(Me, "setpageheight();", True)
                End If
                ' The display unit is read again, through the page-level table, to decide ticker
                ' visibility. A missing unit row hides both tickers. AndAlso keeps row 0 from
                ' being read when the table is empty.
                _dt.Clear()
                _dt = _TVDisplayBll.LoadDisplayUnit(Session("HoCode"), strSlno)
                If _dt.Rows.Count > 0 AndAlso _dt.Rows(0)("TDC_SCROLLNEWS") = "Y" Then

                    divScroller.Visible = True
                    divScroller1.Visible = True

                Else

                    divScroller.Visible = False
                    divScroller.Attributes.Remove("hid")
                    divScroller1.Attributes.Remove("hid")
                    divScroller1.Visible = False
                End If

            End If
        Catch ex As Exception

            ' Errors surface through ShowError and the log. Any markup already assigned to
            ' divItemSelection stays on screen.
            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the scrolling text ticker. It returns early when news scrolling is off. Otherwise it
    ''' loads all messages, keeps those of display type "TT" and filters them by scope and schedule.
    ''' It then pads the text to more than 1000 characters and restarts the ticker script only when
    ''' the last message text has changed.
    ''' </summary>
    Private Sub fillMessages()
        Dim i As Integer = 0
        Try
            Dim _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
            Dim dtTVMsg As New DataTable
            Dim HoCode As String = Session("HoCode")
            Dim dtfrom, dtfrom2, dtto2, dtTime As Date
            Dim _HoCode As String = ""
            Dim _Slno As String = ""

            Dim scrollData As New StringBuilder
            Dim strMsgSlno As String = ""
            Dim currDate As Date
            Dim strSlno As String = ""
            ' strSlno is taken before fillsession runs, so the scope filter uses the serial that
            ' was in the session when this method started.
            strSlno = Session("Slno")
            fillsession()
            Dim dtNew As New DataTable
            ' hdnscrollnews comes from setDivs. With "N", both ticker bodies are cleared and
            ' hidden, including the doctor-leave ticker that filldoctorLeave fills.
            If hdnscrollnews.Value = "N" Then
                divData.InnerHtml = ""
                divData1.InnerHtml = ""
                divScroller.Visible = False
                divScroller1.Visible = False
                divScroller1.Attributes.Remove("hid")
                divScroller.Attributes.Remove("hid")
                Return
            End If

            dtNew = _TVDisplayBll.LoadTVMessages("")
            If dtNew.Rows.Count > 0 Then
                ' CopyToDataTable throws on an empty row set, so the filter is checked for matches
                ' first. With no "TT" rows, dtTVMsg stays an empty table and nothing is added.
                If dtNew.Select("TSC_DISPLAYTYPE='TT'").Count > 0 Then
                    dtTVMsg = dtNew.Select("TSC_DISPLAYTYPE='TT'").CopyToDataTable
                End If

            End If

            If dtTVMsg.Rows.Count > 0 Then

                scrollData = New StringBuilder
                scrollData.Clear()
                For i = 0 To dtTVMsg.Rows.Count - 1
                    ' txtmsgslno collects the message texts themselves, comma-joined.
                    ' btnrefreshs_ServerClick passes it to LoadTVMessages and checks whether
                    ' divData still contains it.
                    If Not IsDBNull(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE").ToString()) Then
                        If Trim(strMsgSlno) <> "" Then
                            strMsgSlno = strMsgSlno + "," + dtTVMsg.Rows(i)("TSC_TEXTMESSAGE").ToString()
                        Else
                            strMsgSlno = strMsgSlno + dtTVMsg.Rows(i)("TSC_TEXTMESSAGE").ToString()
                        End If
                        txtmsgslno.Value = strMsgSlno.ToString()
                    End If
                    ' Scope rules: "AC" messages show on every display. "SD" messages show only
                    ' when MH_CODE matches the session hospital and TDN_SLNO matches this display.
                    ' "SC" messages show when only MH_CODE matches. Rows with any other value are
                    ' skipped.
                    If dtTVMsg.Rows(i)("TSC_DISPLAYIN") = "AC" Then
                        ' Schedule "P" compares the full date and time, so the message shows only
                        ' between the exact start and end moments.
                        If dtTVMsg.Rows(i)("TSC_SCHTYPE") = "P" Then
                            If Date.Now >= CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")) Then
                                scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                            End If
                        Else
                            ' Other schedules repeat daily. Start, end and now are formatted as
                            ' "HH:mm" and converted back to Date, which drops the day part, so
                            ' only hours and minutes are compared. A 09:00 to 17:30 window shows
                            ' the message at 14:05 on any day. A window whose end is earlier than
                            ' its start, such as 22:00 to 02:00, never matches.
                            dtfrom = CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            dtfrom2 = CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            If dtTime >= dtfrom And dtTime <= dtfrom2 Then
                                scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                            End If
                        End If
                        ' hdnNewMsg is overwritten by every row that carries one of the three
                        ' scope values, whether or not its hospital or time window matched. It
                        ' ends as the text of the last such row and is the change marker tested
                        ' below.
                        hdnNewMsg.Value = If(IsDBNull(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")) = True, "", CStr(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")))

                    ElseIf dtTVMsg.Rows(i)("TSC_DISPLAYIN") = "SD" Then
                        If dtTVMsg.Rows(i)("MH_CODE").ToString() = HoCode AndAlso dtTVMsg.Rows(i)("TDN_SLNO").ToString() = strSlno Then
                            If dtTVMsg.Rows(i)("TSC_SCHTYPE") = "P" Then

                                If Date.Now >= CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")) Then

                                    scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                    scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                                End If
                            Else
                                dtfrom = CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtfrom2 = CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                If dtTime >= dtfrom And dtTime <= dtfrom2 Then
                                    scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                    scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                                End If
                            End If
                        End If

                        hdnNewMsg.Value = If(IsDBNull(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")) = True, "", CStr(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")))

                    ElseIf dtTVMsg.Rows(i)("TSC_DISPLAYIN") = "SC" Then

                        If dtTVMsg.Rows(i)("MH_CODE").ToString() = HoCode Then
                            If dtTVMsg.Rows(i)("TSC_SCHTYPE") = "P" Then
                                If Date.Now >= CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")) Then
                                    scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                    scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                                End If
                            Else
                                dtfrom = CDate(dtTVMsg.Rows(i)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtfrom2 = CDate(dtTVMsg.Rows(i)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)

                                If dtTime >= dtfrom And dtTime <= dtfrom2 Then
                                    scrollData.AppendLine("<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>")
                                    scrollData.AppendLine(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE"))
                                End If
                            End If
                        End If

                        hdnNewMsg.Value = If(IsDBNull(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")) = True, "", CStr(dtTVMsg.Rows(i)("TSC_TEXTMESSAGE")))
                    End If

                Next


            End If

            ' Padding: a ticker text under 1000 characters is appended to itself until its length
            ' passes 1000. A 300-character text becomes 602 characters (300 + 300 + a line break),
            ' then 1206, and the loop ends. A text of 1000 characters or more is left as it is.
            If scrollData.ToString <> "" Then
                Dim strl As Integer = 0
                Dim prtl As Integer = 0
                strl = Len(scrollData.ToString())
                If Len(StrConv(scrollData.ToString(), VbStrConv.ProperCase)) < 1000 Then
                    For prtl = strl To 1000
                        scrollData.AppendLine(scrollData.ToString())
                        prtl = Len(scrollData.ToString())

                    Next
                End If
                divData.InnerHtml = Nothing
                divData.InnerHtml = ""
                divData.InnerHtml = scrollData.ToString()
                divScroller.Visible = True
                divScroller.Attributes("class") &= " hid"
                ' The ticker scripts are restarted and the update panel refreshed only when the
                ' last message text differs from hdnOldMsg. An unchanged message set keeps
                ' scrolling without a restart.
                If hdnOldMsg.Value <> hdnNewMsg.Value Then
                    uplDetail.Update()
                    divScroller.Visible = True

                    divData.InnerHtml = scrollData.ToString()
                    _genFun.RunScript(Me, "newsTicker();newsTicker1();", False)

                    hdnOldMsg.Value = hdnNewMsg.Value
                End If
                _genFun.RunScript(Me, "setpageheight();", True)

            Else
                divData.InnerHtml = Nothing
                divScroller.Visible = False
                divScroller.Attributes.Remove("hid")
            End If

        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the second ticker, listing doctors on leave today. It parses today's date, loads
    ''' leave rows for it, composes one bulletin per doctor, pads the text as fillMessages does, and
    ''' starts the ticker with the duration set by setDivs. It also moves the news scroller between
    ''' its top and bottom classes depending on whether leave rows exist. It has no handler of its
    ''' own, so its exceptions go to the caller's handler.
    ''' </summary>
    Private Sub filldoctorLeave()
        Dim dtdrLeave As Date
        Dim dtLeave As DataTable
        Dim strold As New StringBuilder
        dtLeave = New DataTable
        ' Today is formatted as dd/MM/yyyy with the invariant culture and parsed back through
        ' ConvertToDate with the same pattern, giving today's date for LoadDrLeave. A failed parse
        ' throws "Invalid From Date".
        Dim sdate As String = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        If (hdnscrollnews.Value = "N") Then


            divData.InnerHtml = ""
            divData1.InnerHtml = ""
            divScroller.Visible = False
            divScroller1.Visible = False
            divScroller1.Attributes.Remove("hid")
            divScroller.Attributes.Remove("hid")
            Return
        End If

        If Not _genFun.ConvertToDate(sdate, dtdrLeave, "dd/MM/yyyy") Then
            Throw New Exception("Invalid From Date")

        End If

        dtLeave = _TVDisplayBll.LoadDrLeave(dtdrLeave)

        If dtLeave.Rows.Count > 0 Then
            divScroller1.Visible = True
            _genFun.RunScript(Me, "$('#divScroller').removeClass('divScrollerbottom').addClass('divScrollertop');", True)
            Dim strMsg As String = ""
            Dim strDept As String = ""

            Dim i As Integer = 0
            For i = 0 To dtLeave.Rows.Count - 1
                strDept = ""
                ' Department text is used only when it is present and non-empty. Otherwise the
                ' parentheses stay empty, so a doctor without a department shows as "Name()".
                If Not IsDBNull(dtLeave.Rows(i)("dpc_desc")) AndAlso dtLeave.Rows(i)("dpc_desc") <> "" Then
                    strDept = StrConv(dtLeave.Rows(i)("dpc_desc"), VbStrConv.ProperCase)
                End If
                strMsg = strMsg + "<img src='img/ILoad.gif' style='width:30px;height:29px;' class='scrollbulletin'/>"


                ' Each bulletin is the icon, then the optional SAC_ALIAS written directly before
                ' the proper-cased DOC_NAME, then the department in parentheses and the fixed "is
                ' on leave today" text. Bulletins follow one another with only those padding
                ' spaces between them.
                strMsg = strMsg & If(IsDBNull(dtLeave.Rows(i)("SAC_ALIAS")) = True, "", dtLeave.Rows(i)("SAC_ALIAS"))

                strMsg = strMsg + StrConv(dtLeave.Rows(i)("DOC_NAME"), VbStrConv.ProperCase) + "(" & If(IsDBNull(dtLeave.Rows(i)("dpc_desc")) = True, "", (strDept)) & ")"
                strMsg = strMsg + "     is on leave today    "
                strMsg = strMsg + "  "
            Next

            strold.AppendLine(strMsg.ToString())
            If strold.ToString <> "" Then
                Dim strl As Integer = 0
                Dim prtl As Integer = 0

                strl = Len(strold.ToString())


                ' Padding works as in fillMessages: the text is appended to itself until it is
                ' longer than 1000 characters.
                If Len(StrConv(strold.ToString(), VbStrConv.ProperCase)) < 1000 Then
                    For prtl = strl To 1000
                        strold.AppendLine(strold.ToString())
                        prtl = Len(strold.ToString())

                    Next

                End If

                divData1.InnerHtml = strold.ToString()
                divScroller1.Visible = True
                divScroller1.Attributes("class") &= "   hid"

                ' hdndrleaveduration holds milliseconds, so TDN_DOCTORSCROLLDURATION 25 arrives as
                ' 25000 for the ticker's base time. hdnscrollnews is "Y" only after setDivs found
                ' a display-unit row, and that same pass fills this field, so Convert.ToInt32 has
                ' a number to read.
                _genFun.RunScript(Me, "$('#divScroller1').newsTicker({ base: {time: " & Convert.ToInt32(hdndrleaveduration.Value) & " } });", False)

                _genFun.RunScript(Me, "setpageheight();", True)
                divScroller1.Style.Add("bottom", "0")
            Else
                divData1.InnerHtml = Nothing
                divScroller1.Visible = False
                divScroller1.Attributes.Remove("hid")
                divScroller.Style.Add("bottom", "0")
            End If



        Else
            ' With no leave today, the leave ticker is hidden, and the news scroller is pinned to
            ' the bottom and switched to the bottom class. This undoes the top placement made when
            ' leave rows existed.
            divScroller1.Visible = False
            divScroller1.Attributes.Remove("hid")
            divScroller.Style.Add("bottom", "0")
            _genFun.RunScript(Me, "$('#divScroller').removeClass('divScrollertop').addClass('divScrollerbottom');", True)

        End If

    End Sub
    ''' <summary>
    ''' Chooses what plays in mediaWindow. It returns when video display is off, loads the video
    ''' messages for this display and applies the same scope and schedule rules as fillMessages.
    ''' Each matching row replaces mediaWindow's markup, so the last matching row wins. Uploaded
    ''' files become a video element; any other file type is treated as an address or as embed
    ''' markup.
    ''' </summary>
    Private Sub fillVideo()
        Try
            Dim _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
            Dim dtTVMsg As New DataTable
            Dim HoCode As String = Session("HoCode")
            Dim dtFrom, dtTo, dtfrom2, dtto2, dtTime As Date
            Dim _HoCode As String = ""
            Dim _Slno As String = ""

            Dim scrollData As New StringBuilder
            Dim strMsgSlno As String = ""
            Dim currDate As Date
            Dim strSlno As String = ""
            strSlno = Session("Slno")
            fillsession()
            Dim strVideo As String = ""
            Dim dirlocation As String = ""

            Dim dtNew As New DataTable
            Dim x As Integer = 0
            If hdnvideodispyn.Value = "N" Then
                Return
            End If



            ' Unlike messages, videos are requested with this display's serial. The first argument
            ' is empty here; the refresh handler passes txtvdeoslno in that place instead.
            dtTVMsg = _TVDisplayBll.LoadTVMessagesVideo("", strSlno)

            If dtTVMsg.Rows.Count > 0 Then
                Dim strVPos As Object = If(Not IsDBNull(dtTVMsg.Rows(x)("TDC_VIDEOPOS")), dtTVMsg.Rows(x)("TDC_VIDEOPOS"), "")
                Dim scrollVideo As New StringBuilder
                scrollVideo.Clear()
                ' LoadPath returns "N" when reading the settings fails. Uploaded files are then
                ' referenced by bare file name, with no folder prefix. On success LoadPath is
                ' called a second time to take the value.
                If LoadPath() <> "N" Then
                    dirlocation = LoadPath()
                End If
                For x = 0 To dtTVMsg.Rows.Count - 1
                    ' txtvdeoslno collects every row's TSC_FILENAME, comma-joined, whether or not
                    ' the row matches. The refresh handler passes this list back.
                    If Not IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME").ToString()) Then
                        If Trim(strVideo) <> "" Then
                            strVideo = strVideo + "," + dtTVMsg.Rows(x)("TSC_FILENAME").ToString()
                        Else
                            strVideo = strVideo + dtTVMsg.Rows(x)("TSC_FILENAME").ToString()
                        End If
                        txtvdeoslno.Value = strVideo.ToString()
                    End If
                    If dtTVMsg.Rows(x)("TSC_DISPLAYIN") = "AC" Then
                        If dtTVMsg.Rows(x)("TSC_SCHTYPE") = "P" Then
                            If Date.Now >= CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")) Then

                                ' File type "F" marks a stored upload. The folder from LoadPath
                                ' plus the file name goes into a looping, autoplaying video
                                ' element with controls.
                                If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then
                                    Dim strSource As String
                                    strSource = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))

                                    Dim result As String
                                    result = "<video id='videot'  controls autoplay loop> <source src='" + strSource + "' >"


                                    mediaWindow.InnerHtml = result
                                Else
                                    ' Other types hold an address or embed code, and the checks
                                    ' run in order. A value containing "?" gets
                                    ' "&loop=1&autoplay=1&controls=1". A value containing "iframe"
                                    ' is used verbatim as markup. Anything else gets the same
                                    ' flags after "?". So "embed/abc?rel=0" becomes
                                    ' "embed/abc?rel=0&loop=1&autoplay=1&controls=1".
                                    Dim strURL As String
                                    strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                    If strURL.Contains("?") Then
                                        mediaWindow.InnerHtml = "<iframe id='videot'  src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                    ElseIf strURL.Contains("iframe") Then
                                        mediaWindow.InnerHtml = strURL
                                    Else
                                        mediaWindow.InnerHtml = "<iframe id='videot'  src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                    End If

                                End If

                            End If
                        Else
                            ' Daily schedule: only hours and minutes are compared, as described in
                            ' fillMessages.
                            dtFrom = CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            dtTo = CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                            If dtTime >= dtFrom And dtTime <= dtTo Then


                                If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then
                                    Dim strSource As String
                                    strSource = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))

                                    Dim result As String
                                    result = "<video id='videot' controls autoplay loop> <source src='" + strSource + "' >"

                                    mediaWindow.InnerHtml = result
                                Else
                                    Dim strURL As String
                                    strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                    If strURL.Contains("?") Then
                                        mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                    ElseIf strURL.Contains("iframe") Then
                                        mediaWindow.InnerHtml = strURL
                                    Else
                                        mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                    End If

                                End If

                            End If
                        End If


                    ElseIf dtTVMsg.Rows(x)("TSC_DISPLAYIN") = "SD" Then

                        ' "SD" rows need both the hospital code and this display's serial to
                        ' match. "SC" rows further down need only the hospital code.
                        If dtTVMsg.Rows(x)("MH_CODE").ToString() = HoCode AndAlso dtTVMsg.Rows(x)("TDN_SLNO").ToString() = strSlno Then
                            If dtTVMsg.Rows(x)("TSC_SCHTYPE") = "P" Then
                                If Date.Now >= CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")) Then
                                    If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then
                                        Dim strSource As String
                                        strSource = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))

                                        Dim result As String
                                        result = "<video id='videot'  autoplay loop controls> <source src='" + strSource + "' >"

                                        mediaWindow.InnerHtml = result
                                    Else
                                        Dim strURL As String
                                        strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        If strURL.Contains("?") Then
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        ElseIf strURL.Contains("iframe") Then
                                            mediaWindow.InnerHtml = strURL
                                        Else
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        End If

                                    End If

                                End If
                            Else
                                dtFrom = CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTo = CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                If dtTime >= dtFrom And dtTime <= dtTo Then
                                    If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then

                                        Dim strSource As String
                                        strSource = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        Dim result As String
                                        result = "<video id='videot'  controls autoplay loop> <source src='" + strSource + "' >"


                                        mediaWindow.InnerHtml = result
                                    Else
                                        Dim strURL As String
                                        strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        If strURL.Contains("?") Then
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        ElseIf strURL.Contains("iframe") Then
                                            mediaWindow.InnerHtml = strURL
                                        Else
                                            mediaWindow.InnerHtml = "<iframe id='videot'  src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        End If

                                    End If

                                End If

                            End If
                        End If


                    ElseIf dtTVMsg.Rows(x)("TSC_DISPLAYIN") = "SC" Then


                        If dtTVMsg.Rows(x)("MH_CODE").ToString() = HoCode Then
                            If dtTVMsg.Rows(x)("TSC_SCHTYPE") = "P" Then
                                If Date.Now >= CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")) And Date.Now <= CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")) Then

                                    Dim strSource As String
                                    strSource = Server.MapPath("~") + "/TV/Videos/cylaza.mp4"

                                    If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then

                                        Dim strSource1 As String
                                        strSource1 = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        Dim result As String
                                        result = "<video id='videot' autoplay loop controls> <source src='" + strSource1 + "' >"


                                        mediaWindow.InnerHtml = result
                                    Else
                                        Dim strURL As String
                                        strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        If strURL.Contains("?") Then
                                            mediaWindow.InnerHtml = "<iframe id='videot'  src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        ElseIf strURL.Contains("iframe") Then
                                            mediaWindow.InnerHtml = strURL
                                        Else
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        End If

                                    End If

                                End If
                            Else
                                dtFrom = CDate(dtTVMsg.Rows(x)("TSD_STARTTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTo = CDate(dtTVMsg.Rows(x)("TSD_ENDTIME")).ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                dtTime = Date.Now.ToString("HH:mm", System.Globalization.CultureInfo.InvariantCulture)
                                If dtTime >= dtFrom And dtTime <= dtTo Then

                                    If dtTVMsg.Rows(x)("TSC_FILETYPE") = "F" Then

                                        Dim strSource As String
                                        strSource = dirlocation & IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        Dim result As String
                                        result = "<video id='videot' autoplay loop controls> <source src='" + strSource + "' >"

                                        mediaWindow.InnerHtml = result
                                    Else
                                        Dim strURL As String
                                        strURL = IIf(IsDBNull(dtTVMsg.Rows(x)("TSC_FILENAME")) = True, "", dtTVMsg.Rows(x)("TSC_FILENAME"))
                                        If strURL.Contains("?") Then
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "&loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        ElseIf strURL.Contains("iframe") Then
                                            mediaWindow.InnerHtml = strURL
                                        Else
                                            mediaWindow.InnerHtml = "<iframe id='videot' src='" + strURL & "?loop=1&autoplay=1&controls=1' frameborder='0' allowfullscreen></iframe>"
                                        End If

                                    End If


                                End If

                            End If
                        End If
                    End If
                Next

                ' When no row produced markup, the media area is hidden. The closing script
                ' stretches the element with id videot to the full width and height of
                ' mediaWindow.
                If mediaWindow.InnerHtml = "" Then
                    mediaWindow.Visible = False
                End If
                _genFun.RunScript(Me, "$('#videot').css('width','100%');$('#videot').css('height','100%');", True)
            End If

        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Postback handler that refreshes the screen in place. It reruns the leave ticker when
    ''' scrolling is on, and rebuilds the call list with fillGridMultDr when the request has
    ''' Format=1, or with fillGrid otherwise. It refreshes messages and videos when their queries
    ''' return rows. It blanks the list and reloads the page when the last call time falls on an
    ''' earlier day.
    ''' </summary>
    Protected Sub btnrefreshs_ServerClick(sender As Object, e As EventArgs) Handles btnrefreshs.ServerClick
        Dim dt As New DataTable
        Dim dtmsg As New DataTable
        Dim dtvideo As New DataTable
        Dim callTime As Integer = 0
        Dim strCheck As String = ""
        Dim strToken As String
        Dim dtfrom, dtfrom2, dtTime As Date
        Try
            If hdnscrollnews.Value = "Y" Then
                filldoctorLeave()
            End If
            ' For "OPR" displays, fillGrid and fillGridMultDr do nothing except call
            ' fillgridOPRecp, so the Format choice makes no difference here. Messages are rebuilt
            ' only when LoadTVMessages returns rows for the known texts, and in that case
            ' fillVideo can run twice.
            If Session("type") = "OPR" Then
                If Request("Format") = "1" Then
                    fillGridMultDr("", "")

                Else
                    fillGrid()
                End If

                dtmsg = _TVDisplayBll.LoadTVMessages(txtmsgslno.Value)
                dtvideo = _TVDisplayBll.LoadTVMessagesVideo(txtvdeoslno.Value, Session("Slno"))
                If dtmsg.Rows.Count > 0 Then
                    divData.InnerHtml = ""
                    fillMessages()
                    fillVideo()
                End If
                If dtvideo.Rows.Count > 0 Then
                    fillVideo()
                End If
            Else
                strToken = ""
                ' The serials from the last build are taken from the session first, falling back
                ' to the txtslnos hidden field. They are passed to LoadTokensinTV, and the list is
                ' rebuilt only when rows come back.
                If Session("SlnoToken") <> "" Then
                    strToken = Session("SlnoToken")
                Else
                    strToken = txtslnos.Value
                End If
                dt = _TVDisplayBll.LoadTokensinTV(Session("HoCode"), Session("Slno"), strToken)
                ' When the ticker already has content, messages are requested with the known texts
                ' in txtmsgslno. An empty ticker requests them with "" instead.
                If divData.InnerHtml <> "" Then
                    dtmsg = _TVDisplayBll.LoadTVMessages(txtmsgslno.Value)
                Else
                    dtmsg = _TVDisplayBll.LoadTVMessages("")
                End If
                dtvideo = _TVDisplayBll.LoadTVMessagesVideo(txtvdeoslno.Value, Session("Slno"))
                If dt.Rows.Count > 0 Then
                    If Request("Format") = "1" Then
                        ' With Format=1, the first returned row's token and doctor code are passed
                        ' on so fillGridMultDr can make the matching entries blink and pulse.
                        fillGridMultDr(dt.Rows(0)("VSN_TOKEN"), dt.Rows(0)("DO_CODE"))
                    Else
                        fillGrid()
                    End If
                Else

                    ' No rows came back for the known serials, so the list panel is shown again.
                    ' If the stored call time parses to a date before today, the list is cleared
                    ' and getDateRefresh is scripted.
                    _genFun.RunScript(Me, "$('#infodiv').hide();$('#divItemSelection').show();", True)
                    If hdnCallTime.Value <> "" Then
                        _genFun.ConvertToDate(hdnCallTime.Value, dtfrom, "dd/MM/yyyy")
                        dtTime = Date.Today
                        If dtTime > dtfrom Then
                            divItemSelection.InnerHtml = "<div></div> "
                            _genFun.RunScript(Me, "getDateRefresh();", True)
                        End If
                    End If
                End If
                ' Messages are rebuilt when the query returned rows, or when the ticker no longer
                ' contains the stored text list, for example after it was cleared.
                If dtmsg.Rows.Count > 0 OrElse Not divData.InnerHtml.Contains(txtmsgslno.Value) Then
                    fillMessages()
                End If
                If dtvideo.Rows.Count > 0 Then
                    fillVideo()
                End If
            End If
            ' Day-change check for every display type. hdnCallTime is parsed as dd/MM/yyyy, and
            ' when today is later the list is blanked and the page reloaded. With no stored call
            ' time nothing happens.
            If hdnCallTime.Value <> "" Then
                _genFun.ConvertToDate(hdnCallTime.Value, dtfrom2, "dd/MM/yyyy")
                dtTime = Date.Today
                If dtTime > dtfrom2 Then
                    divItemSelection.InnerHtml = "<div></div> "
                    _genFun.RunScript(Me, "reloadPage();", True)
                End If
            End If
            ' The font size is applied again after the refresh whenever the list has content.
            If divItemSelection.InnerHtml <> "" Then
                If hdnfontperc.Value <> "" Then
                    divItemSelection.Style.Add("font-size", hdnfontperc.Value + "px")
                End If
            End If
            _genFun.RunScript(Me, "changeTitle();", True)
            _genFun.RunScript(Me, "setpageheight();", True)
        Catch ex As Exception
            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the folder prefix for uploaded TV videos. It is WebImagePath without trailing
    ''' slashes, then the PatientFileFolder setting wrapped in slashes, or "/PatientDocs/" when that
    ''' setting is missing or empty, then "TVVideo/". Any exception while reading the settings
    ''' returns "N", which fillVideo treats as no prefix.
    ''' </summary>
    Private Function LoadPath() As String

        Dim retval As String
        Dim strDirInWS As String = ""
        Dim strDirMedware As String = ""
        Dim strSDirInWS As String = ""
        Dim strSDirMedware As String = ""
        Dim dtRICollection As DataTable
        dtRICollection = New DataTable
        Try
            Dim _SettingsBll As Cylaza.Mediware.CAS.Domain.SettingsBLL
            Dim _Settings As Cylaza.Mediware.CAS.Core.HospitalSettingsDto

            Try
                _SettingsBll = New Cylaza.Mediware.CAS.Domain.SettingsBLL
                _Settings = New Cylaza.Mediware.CAS.Core.HospitalSettingsDto

                _Settings = _SettingsBll.GetHospitalSettings
                strDirInWS = _Settings.FtpImagePath
                strSDirInWS = _Settings.FtpUserName
                strSDirMedware = _Settings.FtpPassword
                strDirMedware = _Settings.WebImagePath
                If strDirInWS = "" Then
                    strDirInWS = _Settings.FtpImagePath
                    strSDirInWS = _Settings.FtpUserName
                    strSDirMedware = _Settings.FtpPassword
                    strDirMedware = _Settings.WebImagePath
                End If
                ' Example: WebImagePath "media/" and PatientFileFolder "Docs" give "media" +
                ' "/Docs/" + "TVVideo/", that is "media/Docs/TVVideo/". A missing key (Nothing)
                ' and an empty value both fall back to "/PatientDocs/".
                Dim strPatientFile As String = ConfigurationManager.AppSettings("PatientFileFolder")
                If IsNothing(strPatientFile) Then
                    strPatientFile = "/PatientDocs/"
                ElseIf String.IsNullOrEmpty(strPatientFile) Then
                    strPatientFile = "/PatientDocs/"
                Else
                    strPatientFile = "/" + strPatientFile + "/"
                End If

                Dim strVideo = strPatientFile + "TVVideo/"


                ' TrimEnd strips every trailing slash, so "media//" also becomes "media" before
                ' the folder, which starts with its own slash, is added.
                strDirInWS = strDirInWS.TrimEnd("/")

                strDirMedware = strDirMedware.TrimEnd("/")

                Dim strFrmDirectoy As String

                strFrmDirectoy = strDirInWS + strVideo

                Dim strToDirectory As String

                strToDirectory = strDirMedware + strVideo
                retval = strToDirectory

                Return retval
            Catch ex As Exception
                retval = "N"
                Return retval
            End Try

        Finally


        End Try

    End Function
    ''' <summary>
    ''' Applies the display unit's presentation settings: ticker durations, the scroll and video
    ''' flags that gate the other fill methods, the header title, and the sizes and positions of
    ''' mediaWindow and divItemSelection. When the unit has no row nothing is set, so the flags keep
    ''' their previous values and hdnnewsduration stays empty.
    ''' </summary>
    Private Sub setDivs()
        Dim dt As New DataTable
        Dim dtnew As New DataTable
        Dim text As String = ""
        Dim strVideopos As String
        Dim strVideoWidth As String = ""
        Dim strVideoHeight As String = ""
        Dim strFontPerc As String = ""
        hdnnewsduration.Value = ""
        dt = _TVDisplayBll.LoadDisplayUnit(Session("HoCode"), Session("Slno"))
        If dt.Rows.Count > 0 Then
            ' Durations are stored in milliseconds, so TDN_MSGSCROLLDURATION 30 becomes 30000.
            ' Null, zero or negative falls back to 40000. The doctor-leave duration below follows
            ' the same rule.
            If Not IsDBNull(dt.Rows(0)("TDN_MSGSCROLLDURATION")) AndAlso dt.Rows(0)("TDN_MSGSCROLLDURATION") > 0 Then

                hdnnewsduration.Value = dt.Rows(0)("TDN_MSGSCROLLDURATION") * 1000
            Else
                hdnnewsduration.Value = "40000"
            End If

            If Not IsDBNull(dt.Rows(0)("TDN_DOCTORSCROLLDURATION")) AndAlso dt.Rows(0)("TDN_DOCTORSCROLLDURATION") > 0 Then

                hdndrleaveduration.Value = dt.Rows(0)("TDN_DOCTORSCROLLDURATION") * 1000
            Else
                hdndrleaveduration.Value = "40000"
            End If
            ' TDC_SCROLLNEWS also decides, through hdnscrollnews, whether fillMessages and
            ' filldoctorLeave do any work at all.
            If dt.Rows(0)("TDC_SCROLLNEWS") = "Y" Then
                hdnscrollnews.Value = "Y"

            Else
                hdnscrollnews.Value = "N"


            End If
            ' The header strip shows only when tdc_showheader is "Y". Its text is TDC_DISPLAYTITLE
            ' when that is not null, otherwise whatever the markup already holds.
            If dt.Rows(0)("tdc_showheader") = "Y" Then
                divhead.Visible = True
                If Not IsDBNull(dt.Rows(0)("TDC_DISPLAYTITLE")) Then
                    divTitle.InnerText = dt.Rows(0)("TDC_DISPLAYTITLE")
                End If
            Else
                divhead.Visible = False
            End If



            ' Video settings are read only when video display is on. hdnfontperc, the list font
            ' size used by the grid builders, is therefore also set only in that case. Null
            ' columns become "".
            If dt.Rows(0)("TDC_VIDEODISPLAY") = "Y" Then
                hdnvideodispyn.Value = "Y"
                strVideopos = If(Not IsDBNull(dt.Rows(0)("TDC_VIDEOPOS")), dt.Rows(0)("TDC_VIDEOPOS"), "")
                strVideoWidth = If(Not IsDBNull(dt.Rows(0)("TDN_VIDEOWIDTHPERC")), dt.Rows(0)("TDN_VIDEOWIDTHPERC"), "")
                strVideoHeight = If(Not IsDBNull(dt.Rows(0)("TDN_VIDEOHEIGHTPERC")), dt.Rows(0)("TDN_VIDEOHEIGHTPERC"), "")
                strFontPerc = If(Not IsDBNull(dt.Rows(0)("TDN_FONTSIZEPROPORTION")), dt.Rows(0)("TDN_FONTSIZEPROPORTION"), "")
                hdnvideopos.Value = strVideopos
                hdnvideoheight.Value = strVideoHeight
                hdnfontperc.Value = strFontPerc
                hdnvideowidth.Value = strVideoWidth

                ' TOP places the video above the list. With TDN_VIDEOHEIGHTPERC 20, the video is
                ' 20% high, the list starts 20vh down and gets 50 - 20 = 30% height. Val("") is 0,
                ' so a missing height gives the list 50%. Unknown position values fall to the
                ' Else, which uses the same layout.
                If strVideopos = "TOP" Then

                    mediaWindow.Style.Add("height", strVideoHeight + "%")
                    mediaWindow.Style.Add("width", strVideoWidth + "%")
                    divItemSelection.Style.Add("Position", "absolute")
                    divItemSelection.Style.Add("margin-top", strVideoHeight + "vh")
                    divItemSelection.Style.Add("width", "99%")
                    Dim divDataheight As Integer = 0
                    divDataheight = (50 - Val(strVideoHeight))
                    divItemSelection.Style.Add("height", Convert.ToString(divDataheight) + "%")

                ElseIf strVideopos = "BOT" Then

                    ' BOT floats the video left and leaves the list in normal flow, without
                    ' absolute positioning or a top margin. The list height uses the same 50 -
                    ' height rule.
                    mediaWindow.Style.Add("height", strVideoHeight + "%")
                    mediaWindow.Style.Add("width", strVideoWidth + "%")
                    mediaWindow.Style.Add("float", "left")
                    divItemSelection.Style.Add("width", "99%")
                    Dim divDataheight As Integer = 0
                    divDataheight = (50 - Val(strVideoHeight))
                    divItemSelection.Style.Add("height", Convert.ToString(divDataheight) + "%")

                ElseIf strVideopos = "LFT" Then

                    ' LFT gives the list the width the video leaves, so TDN_VIDEOWIDTHPERC 30
                    ' gives a 70% list. For the list's left margin the string width plus 1 is
                    ' added numerically, so "30" gives 31%, which leaves room for the video's 1%
                    ' margin.
                    mediaWindow.Style.Add("height", strVideoHeight + "%")
                    mediaWindow.Style.Add("width", strVideoWidth + "%")
                    Dim divDataWidth As Integer = 0
                    divDataWidth = (100 - Val(strVideoWidth))
                    divItemSelection.Style.Add("width", Convert.ToString(divDataWidth) + "%")
                    divItemSelection.Style.Add("margin-left", Convert.ToString(strVideoWidth + 1) + "%")
                    mediaWindow.Style.Add("margin-left", "1%")
                    divItemSelection.Style.Add("float", "left")
                    mediaWindow.Style.Add("float", "left")
                    mediaWindow.Style.Add("margin-top", "-39%")
                ElseIf strVideopos = "RHT" Then
                    ' RHT with width 30 makes the video 29% wide and the list 69%. The absolutely
                    ' positioned video is pushed 70% from the left so it sits beside the list. The
                    ' width minus 1 is computed numerically from the string value.
                    mediaWindow.Style.Add("height", strVideoHeight + "%")
                    mediaWindow.Style.Add("width", Convert.ToString(strVideoWidth - 1) + "%")
                    Dim divDataWidth As Integer = 0
                    divDataWidth = (100 - Val(strVideoWidth))
                    divItemSelection.Style.Add("width", Convert.ToString(divDataWidth - 1) + "%")
                    mediaWindow.Style.Add("margin-left", Convert.ToString(divDataWidth) + "%")

                    divItemSelection.Style.Add("float", "left")
                    mediaWindow.Style.Add("float", "left")
                    mediaWindow.Style.Add("margin-top", "1%")
                    mediaWindow.Style.Add("position", "absolute")

                Else
                    mediaWindow.Style.Add("height", strVideoHeight + "%")
                    mediaWindow.Style.Add("width", strVideoWidth + "%")
                    divItemSelection.Style.Add("Position", "absolute")
                    divItemSelection.Style.Add("margin-top", strVideoHeight + "vh")
                    divItemSelection.Style.Add("width", "99%")
                    Dim divDataheight As Integer = 0
                    divDataheight = (50 - Val(strVideoHeight))
                    divItemSelection.Style.Add("height", Convert.ToString(divDataheight) + "%")

                End If

            Else
                hdnvideodispyn.Value = "N"


            End If

        End If

    End Sub

    ''' <summary>
    ''' Variant of fillGrid used when the request has Format=1. It renders the same four layouts,
    ''' with a different doctor-table column order, and tags each entry's elements with classes
    ''' built from token plus doctor code. After rendering it always plays the chime and speaks
    ''' sToken, then makes the elements whose classes match sToken and sDoCode blink and pulse.
    ''' Unlike fillGrid, it does not consult needSound before those scripts.
    ''' </summary>
    Private Sub fillGridMultDr(Optional sToken As String = "", Optional sDoCode As String = "")
        Dim strCallData As String = ""
        Dim i As Integer = 0
        Dim _Settings As Cylaza.Mediware.CAS.Core.HospitalSettingsDto = New Cylaza.Mediware.CAS.Core.HospitalSettingsDto
        Dim _SettingsBll As Cylaza.Mediware.CAS.Domain.SettingsBLL = New Cylaza.Mediware.CAS.Domain.SettingsBLL
        Try
            needSound = False
            Dim _TVDisplayBll As New Cylaza.Mediware.CAS.Domain.TVDisplaySystemBLL
            Dim dtLoadBulletin As DataTable
            Dim strSlno As String = ""
            Dim dt As New DataTable
            Dim sTypes As String
            dtLoadBulletin = New DataTable
            strSlno = ""
            Dim strTokendata As String = ""


            txtslnos.Value = ""
            fillsession()
            strSlno = Session("Slno")
            sTypes = Session("type")
            If Session("type") = "OPR" Then
                fillgridOPRecp()
            Else


                _Settings = _SettingsBll.GetHospitalSettings
                txtslnos.Value = ""
                dt = _TVDisplayBll.LoadTokensinTV(Session("HoCode"), strSlno, "")
                If dt.Rows.Count > 0 Then
                    _genFun.RunScript(Me, "$('#infodiv').hide();", True)
                    _genFun.RunScript(Me, "setpageheight();", True)
                    Dim intNoTokens As Integer = 0
                    If Not IsDBNull(dt.Rows(0)("TDN_NOTOKENS")) Then
                        intNoTokens = dt.Rows(0)("TDN_NOTOKENS")
                    End If

                    ' Lab-result card as in fillGrid. Here the patient-id value div is also tagged
                    ' with a class built from the token and doctor code.
                    If dt.Rows(0)("PCC_TYPE") = "LR" And dt.Rows.Count = 1 Then
                        strCallData = strCallData + "<div class='MainDivforLR' style='overflow:hidden;'>"
                        strCallData = strCallData + "<div class='MainDiv' style='overflow:hidden;'>"
                        strCallData = strCallData + "<div  class='DispDivTitleForLR'>"
                        strCallData = strCallData + "Next Lab Result Delivery"
                        strCallData = strCallData + "</div>"

                        strCallData = strCallData + "</div>"

                        strCallData = strCallData + "<div id='' style='padding-top: 1%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_TOKENVIEW") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("VSN_TOKEN")) Then
                                strCallData = strCallData + "<span  class='DispLabelForLR' >"
                                strCallData = strCallData + "Token"
                                strCallData = strCallData + "</span>"
                                VText.Value = " "

                                If dt.Rows(0)("TDC_TOKENSPEECH") = "Y" Then
                                    VText.Value = "Token Number " & dt.Rows(0)("VSN_TOKEN")

                                End If
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='TokenViewDiv'  class='PatientNameDivForLR'>"

                        If dt.Rows(0)("TDC_TOKENVIEW") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("VSN_TOKEN")) Then
                                strCallData = strCallData + "<div id='divTKview'  class='DispTokenIDForLR'>"
                                strCallData = strCallData + dt.Rows(0)("VSN_TOKEN").ToString()
                                strCallData = strCallData + "</div>"
                                VText.Value = " "

                                If dt.Rows(0)("TDC_TOKENSPEECH") = "Y" Then
                                    VText.Value = "Token Number " & dt.Rows(0)("VSN_TOKEN").ToString()

                                End If
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div style='float:right; padding: 2% 0%;'>"
                        If dt.Rows(0)("TDC_PPHOTO") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PTC_PATIENTIMAGENAME")) Then

                                strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(0)("PTC_PATIENTIMAGENAME").ToString() + "' style='height: 100px;margin-top: -35px;' id='imgPatient'/>"
                            Else
                                strCallData = strCallData + "<img src='img/nophoto.png' style='width:70%;height:1%;' id='imgPatient'/>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PID") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PT_NO")) Then
                                If dt.Rows(0)("PT_NO") = prvPtid.Value Then
                                Else
                                    needSound = True
                                    prvPtid.Value = dt.Rows(0)("PT_NO")
                                End If
                                ' In this variant a second patient-number check follows. A PT_NO
                                ' found anywhere in hdnPtno's text suppresses the sound, and any
                                ' other value enables it. This replaces the prvPtid result just
                                ' above.
                                If hdnPtno.Value.IndexOf(dt.Rows(0)("PT_NO")) >= 0 Then
                                    needSound = False
                                Else
                                    needSound = True
                                End If
                                strCallData = strCallData + "<span  class='DispLabelForLR'>"
                                strCallData = strCallData + "Patient Number"
                                strCallData = strCallData + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PID") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PT_NO")) Then
                                ' The class "pulsetv" plus the token plus the doctor code lets the
                                ' closing script pick out one call. Token "12" for doctor "D5"
                                ' gives "pulsetv12D5".
                                strCallData = strCallData + "<div id='ptid' class='DispDivPTID pulsetv" & dt.Rows(0)("VSN_TOKEN").ToString() & dt.Rows(0)("DO_CODE").ToString() & "'>"
                                strCallData = strCallData + dt.Rows(0)("PT_NO").ToString() + "</div>"

                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        strCallData = strCallData + "<div id='' class='DispLabelForLR'>"
                        If dt.Rows(0)("TDC_PNAME") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PATIENTNAME")) Then
                                strCallData = strCallData + "Patient Name"
                            End If
                        End If
                        strCallData = strCallData + "</div>"

                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='float:left;width:100%;' class='PatientNameDiv'>"
                        strCallData = strCallData + "<div id='ptname' class='DispDivPTName'>"
                        If dt.Rows(0)("TDC_PNAME") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PATIENTNAME")) Then
                                strCallData = strCallData + "" + StrConv(dt.Rows(0)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' style='padding-top: 2%;' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PGENDERAGE") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PGENDERAGE")) Then
                                strCallData = strCallData + "<span id='ptAge' class='DispLabelForLR'>"
                                strCallData = strCallData + "Gender/Age"
                                strCallData = strCallData + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div id='' class='PatientNameDivForLR'>"
                        If dt.Rows(0)("TDC_PGENDERAGE") = "Y" Then
                            If Not IsDBNull(dt.Rows(0)("PCC_PGENDERAGE")) Then
                                strCallData = strCallData + "<span id='ptAge' class='DispDivGdrForLR'>" + StrConv(dt.Rows(0)("PCC_PGENDERAGE").ToString(), VbStrConv.ProperCase) + "</span>"
                            End If
                        End If
                        strCallData = strCallData + "</div>"


                        strCallData = strCallData + "</div>"
                        strCallData = strCallData + "<div  class='divTvNormal' style='height:5px;background-color:white;'></div>"
                    Else


                        Dim doctortokenview = "N"
                        Dim doctorname As String = ""
                        Dim esttokenview As String = "N"

                        ' Layout flags come from the first row, as in fillGrid.
                        If Not IsDBNull(dt.Rows(0)("TDC_DOCTORVIEW")) Then

                            If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" Then
                                doctorname = "Y"
                            End If
                        End If

                        If Not IsDBNull(dt.Rows(0)("TDC_OPNEXTTOKENVIEW")) Then
                            If dt.Rows(i)("TDC_OPNEXTTOKENVIEW") = "Y" Then
                                doctortokenview = "Y"
                            End If
                        End If
                        ' No layout in this variant writes hdnCallTime, so the refresh handler's
                        ' day-change check sees whatever value that field already held.
                        For i = 0 To dt.Rows.Count - 1
                            If doctorname = "Y" Then
                                If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                    If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                        needSound = False
                                    Else
                                        needSound = True
                                        PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()

                                    End If

                                    If Trim(strTokendata) <> "" Then
                                        strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                    Else
                                        strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                    End If
                                    txtslnos.Value = strTokendata.ToString()
                                    Session("SlnoToken") = strTokendata.ToString()
                                End If

                                ' The doctor-table header for this variant lists TOKEN, PATIENT
                                ' ID, PATIENT NAME, DOCTOR and OPD ROOM in that order. Each
                                ' heading is gated by its flag, and there is no COUNTER label for
                                ' "PB".
                                If i = 0 Then
                                    strCallData = strCallData + "<div class='Headdiv' style='overflow:hidden;width:100%;'>"
                                    strCallData = strCallData + "<table>"
                                    strCallData = strCallData + "<tr>"
                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        strCallData = strCallData + "<td class='roomdisp  TokenHead'>TOKEN</td>"

                                    End If
                                    If dt.Rows(i)("TDC_PID") = "Y" Then
                                        strCallData = strCallData + "<td class='roomdisp PatientHead'>PATIENT ID</td>"
                                    End If
                                    If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                        strCallData = strCallData + "<td class='roomdisp PatientnameHead'>PATIENT NAME</td>"
                                    End If
                                    If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" Then
                                        strCallData = strCallData + "<td   class='roomdisp DoctorHead'>DOCTOR</td>"

                                    End If
                                    If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                        strCallData = strCallData + "<td  class='roomdisp Roomhead'>OPD ROOM</td>"

                                    End If
                                    strCallData = strCallData + "</tr>"

                                    strCallData = strCallData + "</table>"
                                    strCallData = strCallData + "</div>"
                                End If


                                ' A doctor-table row in this variant holds the token, then a
                                ' half-width block with patient id and name, then doctor, room and
                                ' photo.
                                strCallData = strCallData + "<div class='MainDiv' >"
                                strCallData = strCallData + "<div id='TokenViewDiv' style='float:left;' class='TokenViewDiv'>"
                                If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                        strCallData = strCallData + "<div id='divTKview' class='DispTokenID pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                        VText.Value = " "

                                        If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                            VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()

                                        End If
                                    End If
                                End If
                                strCallData = strCallData + "</div>"
                                strCallData = strCallData + "<div id='' style='float:left;width:50%;' >"
                                If dt.Rows(i)("TDC_PID") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("PT_NO")) Then
                                        strCallData = strCallData + "<div id='ptid' class='DispDivPTID pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>"
                                        strCallData = strCallData + dt.Rows(i)("PT_NO").ToString() + "</div>"
                                    End If

                                End If

                                ' The name is pushed right by a fixed 217-pixel margin inside the
                                ' 50%-wide block that also holds the patient id.
                                strCallData = strCallData + "<div id='ptname' style ='margin-left : 217px !important;' class='DispDivPTName'>"
                                If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("PCC_PATIENTNAME")) Then
                                        strCallData = strCallData + "" + StrConv(dt.Rows(i)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                                    End If
                                End If

                                strCallData = strCallData + "</div>"

                                strCallData = strCallData + "</div>"
                                If dt.Rows(i)("TDC_DOCTORVIEW") = "Y" Then
                                    strCallData = strCallData + "<div id='' class='dicDocName' >"
                                    If Not IsDBNull(dt.Rows(i)("DOC_NAME")) Then


                                        strCallData = strCallData + "<div id='ptRoom' class='DispDivPTName'>" + "Dr." & StrConv(dt.Rows(i)("DOC_NAME").ToString(), VbStrConv.ProperCase) + "</div>"
                                    End If

                                    strCallData = strCallData + "</div>"
                                End If

                                strCallData = strCallData + "<div id='' style='float:left;' class='RoomDiv'>"
                                If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("TRC_DISPLAYNAME")) Then
                                        strCallData = strCallData + "<div id='ptRoom' class='DispDivRoom'>" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase) + "</div>"

                                    End If
                                End If
                                strCallData = strCallData + "</div>"
                                If dt.Rows(i)("TDC_PPHOTO") = "Y" Then
                                    strCallData = strCallData + "<div style='float:left;'>"
                                    If Not IsDBNull(dt.Rows(i)("PTC_PATIENTIMAGENAME")) Then
                                        strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(i)("PTC_PATIENTIMAGENAME").ToString() + "' style='width:50px;' id='imgPatient'/>"
                                    Else
                                        strCallData = strCallData + "<img src='img/nophoto.png' style='width:50px;' id='imgPatient'/>"
                                    End If
                                    strCallData = strCallData + "</div>"

                                End If
                                strCallData = strCallData + "</div>"
                                strCallData = strCallData + "<div class='divTvNormal' style='height:5px;background-color:white;'></div>"
                            Else
                                If doctortokenview = "Y" Then
                                    If Not IsDBNull(dt.Rows(i)("CS_CODE")) Then
                                        dtLoadBulletin = _TVDisplayBll.LoadNextTokensinTV(Session("HoCode"), dt.Rows(i)("DO_CODE"), dt.Rows(i)("CS_CODE"))
                                    End If
                                    If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                        If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                            needSound = False
                                        Else
                                            needSound = True
                                            PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        If Trim(strTokendata) <> "" Then
                                            strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                        Else
                                            strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        txtslnos.Value = strTokendata.ToString()
                                        ' The sound decision for this row is a substring search on
                                        ' hdnPcnSlno's comma-joined text, made before this row's
                                        ' serial is appended. A serial already present stays
                                        ' silent.
                                        If hdnPcnSlno.Value.IndexOf(dt.Rows(i)("PCN_SLNO").ToString()) >= 0 Then
                                            needSound = False
                                        Else
                                            needSound = True
                                        End If

                                        If hdnPcnSlno.Value <> "" Then

                                            hdnPcnSlno.Value = hdnPcnSlno.Value + ","
                                        End If
                                        hdnPcnSlno.Value = hdnPcnSlno.Value + dt.Rows(i)("PCN_SLNO").ToString()


                                        ' Both scripts set #hdnPcnSlno on the client to this
                                        ' build's comma list of serials.
                                        _genFun.RunScript(Me, "$('#hdnPcnSlno').val('" & strTokendata & "');", True)

                                        _genFun.RunScript(Me, "$('#hdnPcnSlno').val('" & strTokendata & "');", False)
                                    End If
                                    strCallData = strCallData + "<div class='dr1main' style='overflow:hidden; margin-top: 4px;'>"
                                    strCallData = strCallData + "<div class='drname'>" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase) + "</div>"

                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                            ' Next-token cards carry both the plain "pulsetv"
                                            ' class and the token-specific one. The id and name
                                            ' divs get "pid" and "pname" classes built the same
                                            ' way.
                                            strCallData = strCallData + "<div id='divTKview' style='' class='pnumber pulsetv pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                            VText.Value = " "

                                            If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                                VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()

                                            End If
                                        End If
                                    End If
                                    If dt.Rows(i)("TDC_PID") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PT_NO")) Then
                                            strCallData = strCallData + "<div id='ptid' style='' class='pid pid" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>"
                                            strCallData = strCallData + dt.Rows(i)("PT_NO").ToString() + "</div>"

                                        End If
                                    End If

                                    strCallData = strCallData + "<div id='ptname' style='/*padding: 3px 245px !important;overflow:none !important;*/' class='pname pname" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>"
                                    If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PATIENTNAME")) Then
                                            If Len(dt.Rows(i)("PCC_PATIENTNAME").ToString()) > 28 Then
                                                strCallData = strCallData + StrConv((Left(dt.Rows(i)("PCC_PATIENTNAME").ToString(), 25) + "..."), VbStrConv.ProperCase)
                                            Else
                                                strCallData = strCallData + StrConv(dt.Rows(i)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                                            End If
                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "</div>"


                                    Dim j1 As Integer = 0

                                    If dtLoadBulletin.Rows.Count > 0 Then
                                        strCallData = strCallData + "<div style='background-color:#F0F0F0;line-height:30px;' class='next'>Next Patients</div>" & " <div style='background-color:#F0F0F0;float:left;width: 100%;'>"
                                        For Each r1 As DataRow In dtLoadBulletin.Rows
                                            If j1 = 0 Then
                                                strCallData = strCallData + "<div class='np1'>"
                                                j1 = j1 + 1
                                            Else
                                                strCallData = strCallData + "<div style='float:right;' class='np2'>"
                                            End If
                                            ' Upcoming-token elements get the current call's
                                            ' pulsetv class, not one of their own, so they pulse
                                            ' together with the called token.
                                            If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                                strCallData = strCallData + "<div id='divTKview' style='' class='npnumber pulsetv pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>" + r1("VSN_TOKEN").ToString() + "</div>"
                                            End If
                                            If dt.Rows(i)("TDC_PID") = "Y" Then
                                                If Not IsDBNull(r1("PT_NO")) Then
                                                    strCallData = strCallData + "<div id='ptid' style='' class='npid'>" + r1("PT_NO").ToString() + "</div>"

                                                End If
                                            End If
                                            strCallData = strCallData + "</div>"

                                        Next
                                        strCallData = strCallData + "</div>"
                                    End If


                                Else
                                    If Not IsDBNull(dt.Rows(i)("PCN_SLNO").ToString()) Then
                                        If PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString() Then
                                            needSound = False
                                        Else
                                            needSound = True
                                            PCN_SLNO.Value = dt.Rows(i)("PCN_SLNO").ToString()

                                        End If
                                        If Trim(strTokendata) <> "" Then
                                            strTokendata = strTokendata + "," + dt.Rows(i)("PCN_SLNO").ToString()
                                        Else
                                            strTokendata = strTokendata + dt.Rows(i)("PCN_SLNO").ToString()
                                        End If
                                        txtslnos.Value = strTokendata.ToString()
                                        Session("SlnoToken") = strTokendata.ToString()
                                    End If




                                    ' Plain grid row as in fillGrid, except that the patient
                                    ' wrapper div is always written and the room cell always shows
                                    ' TRC_DISPLAYNAME.
                                    strCallData = strCallData + "<div class='MainDiv' style='overflow:hidden;'>"
                                    If dt.Rows(i)("TDC_PPHOTO") = "Y" Then
                                        strCallData = strCallData + "<div style='float:left;'>"
                                        If Not IsDBNull(dt.Rows(i)("PTC_PATIENTIMAGENAME")) Then
                                            strCallData = strCallData + "<img src='" + _Settings.WebImagePath + "/PatientPhoto/" + dt.Rows(i)("PTC_PATIENTIMAGENAME").ToString() + "' style='width:50px;' id='imgPatient'/>"
                                        Else
                                            strCallData = strCallData + "<img src='img/nophoto.png' style='width:50px;' id='imgPatient'/>"
                                        End If
                                        strCallData = strCallData + "</div>"

                                    End If


                                    strCallData = strCallData + "<div id='TokenViewDiv' style='float:left;' class='TokenViewDiv'>"
                                    If dt.Rows(i)("TDC_TOKENVIEW") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("VSN_TOKEN")) Then
                                            strCallData = strCallData + "<div id='divTKview' class='DispTokenID pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>" + dt.Rows(i)("VSN_TOKEN").ToString() + "</div>"
                                            VText.Value = " "

                                            If dt.Rows(i)("TDC_TOKENSPEECH") = "Y" Then
                                                VText.Value = "Token Number " & dt.Rows(i)("VSN_TOKEN").ToString()

                                            End If

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "<div id='BillViewDiv' style='float:left;' class='BillViewDiv'>"
                                    If dt.Rows(i)("Tdc_Billno") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("Pcc_Billno")) Then
                                            strCallData = strCallData + "<div id='divBillview' class='DispBillNo'>" + dt.Rows(i)("Pcc_Billno").ToString() + "</div>"

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "<div id='' style='float:left;' class='PatientNameDiv'>"


                                    If dt.Rows(i)("TDC_PID") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PT_NO")) Then
                                            strCallData = strCallData + "<div id='ptid' class='DispDivPTID pulsetv" & dt.Rows(i)("VSN_TOKEN").ToString() & dt.Rows(i)("DO_CODE").ToString() & "'>" + dt.Rows(i)("PT_NO").ToString() + "</div>"

                                        End If
                                    End If

                                    strCallData = strCallData + "<div id='ptname' class='DispDivPTName'>"
                                    If dt.Rows(i)("TDC_PNAME") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PATIENTNAME")) Then
                                            strCallData = strCallData + "" + StrConv(dt.Rows(i)("PCC_PATIENTNAME").ToString(), VbStrConv.ProperCase)
                                        End If
                                    End If
                                    If dt.Rows(i)("TDC_PGENDERAGE") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("PCC_PGENDERAGE")) Then
                                            strCallData = strCallData + "<span id='ptAge' class='DispDivPTAge'>" + StrConv(dt.Rows(i)("PCC_PGENDERAGE").ToString(), VbStrConv.ProperCase) + "</span>"

                                        End If
                                    End If


                                    strCallData = strCallData + "</div>"

                                    strCallData = strCallData + "</div>"

                                    strCallData = strCallData + "<div id='' style='float:left;' class='RoomDiv'>"


                                    If dt.Rows(i)("TDC_PCALLROOM") = "Y" Then
                                        If Not IsDBNull(dt.Rows(i)("TRC_DISPLAYNAME")) Then
                                            strCallData = strCallData + "<div id='ptRoom' class='DispDivRoom'>"
                                            strCallData = strCallData + "" + StrConv(dt.Rows(i)("TRC_DISPLAYNAME").ToString(), VbStrConv.ProperCase)


                                            strCallData = strCallData + "</div>"

                                        End If
                                    End If
                                    strCallData = strCallData + "</div>"
                                    strCallData = strCallData + "</div>"

                                    strCallData = strCallData + "<div class='divTvNormal' style='height:5px;background-color:white;'></div>"
                                End If

                            End If

                            ' Same token cap as in fillGrid: it is checked after drawing, and 0 or
                            ' null shows every row.
                            If (i + 1 = intNoTokens) Then

                                Exit For
                            End If

                        Next
                    End If
                    If strCallData <> "" Then
                        If hdnfontperc.Value <> "" Then
                            divItemSelection.Style.Add("font-size", hdnfontperc.Value + "px")
                        End If
                        _genFun.RunScript(Me, "setpageheight();", True)
                    End If

                    ' Sound, voice and highlight scripts run after every build with rows, whether
                    ' or not needSound is set. With sToken "12" and sDoCode "D5" the selector is
                    ' ".pulsetv12D5,.pname12D5,.pid12D5", and those elements get TokenBlink and
                    ' pulse 10 times over 3000 ms. Called with the default empty arguments, it
                    ' becomes ".pulsetv,.pname,.pid", which matches every element carrying those
                    ' base classes.
                    divItemSelection.InnerHtml = strCallData.ToString()
                    _genFun.RunScript(Me, "soundDisp();", False)
                    _genFun.RunScript(Me, "tokenvoice('" & sToken & "');", False)
                    _genFun.RunScript(Me, "setpageheight();", True)
                    _genFun.RunScript(Me, "$('.pulsetv" & sToken & sDoCode & ",.pname" & sToken & sDoCode & ",.pid" & sToken & sDoCode & "').addClass('TokenBlink');", False)
                    _genFun.RunScript(Me, "$('.pulsetv" & sToken & sDoCode & ",.pname" & sToken & sDoCode & ",.pid" & sToken & sDoCode & "').effect('pulsate',{times:10},3000);", False)

                    If dt.Rows(0)("TDC_PCALLROOM") = "Y" _
                        And dt.Rows(0)("TDC_PGENDERAGE") = "Y" _
                        And dt.Rows(0)("TDC_PNAME") = "Y" _
                        And dt.Rows(0)("TDC_PID") = "Y" _
                        And dt.Rows(0)("TDC_PPHOTO") = "Y" Then
                    ElseIf dt.Rows(0)("TDC_PID") = "N" Then
                    End If


                Else
                    _genFun.RunScript(Me, "$('#infodiv').show();$('#divItemSelection').hide();", True)
                    _genFun.RunScript(Me, "setpageheight();", True)
                End If
                _dt.Clear()
                ' Both tickers are made visible first and then set from the display unit. A
                ' missing unit row hides both; fillGrid covers the same case with one combined
                ' test.
                divScroller.Visible = True
                divScroller1.Visible = True
                _dt = _TVDisplayBll.LoadDisplayUnit(Session("HoCode"), strSlno)
                If _dt.Rows.Count > 0 Then
                    If _dt.Rows(0)("TDC_SCROLLNEWS") = "Y" Then

                        divScroller.Visible = True
                        divScroller1.Visible = True

                    Else

                        divScroller.Visible = False
                        divScroller.Attributes.Remove("hid")
                        divScroller1.Attributes.Remove("hid")
                        divScroller1.Visible = False
                    End If
                Else

                    divScroller.Visible = False
                    divScroller.Attributes.Remove("hid")
                    divScroller1.Attributes.Remove("hid")
                    divScroller1.Visible = False
                End If
            End If
        Catch ex As Exception

            _genFun.RunScript(Me, "ShowError('Error','" + ex.Message + "');", False)
            _genFun.AddToLogFile("Method : " + Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
End Class
