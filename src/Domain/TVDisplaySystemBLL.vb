Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Reads the display units, calls, messages, videos and leaves that the TV page shows. A list
    ''' argument (comma-separated, as the page keeps it) leaves out the rows it already holds.
    ''' </summary>
    Public Class TVDisplaySystemBLL

        ''' <summary>
        ''' Compares the unit's stored tdc_ipaddress exactly with strIP; an address with no unit
        ''' gives an empty table, and several units with that address give several rows.
        ''' </summary>
        Public Function GetDISPDetails(strIP As String) As DataTable
            Return FillTable("SELECT tdn_slno, mh_code, tdc_type FROM display_unit WHERE tdc_ipaddress = @ip", "ip", strIP)
        End Function

        Public Function LoadDisplayUnit(strHoCode As String, strSlno As String) As DataTable
            ' Casting tdn_slno to text lets the caller's string be compared as it is: "2" finds
            ' unit 2, while "02" or " 2" finds nothing.
            Return FillTable("SELECT * FROM display_unit WHERE mh_code = @hocode AND tdn_slno::text = @slno", "hocode", strHoCode, "slno", strSlno)
        End Function

        ''' <summary>
        ''' A call reaches a unit through its room (patient_call to room to display_unit), and only
        ''' calls timed today or later count. pcn_slno breaks ties between equal call times, so the
        ''' cut is stable. The LEFT JOIN keeps calls without a doctor, whose do_code comes back as
        ''' ''. strSlnoList holds the comma-separated pcn_slno values to leave out. Example: with
        ''' tdn_notokens 1 and today's calls for tokens 12 and then 5, only token 5 is returned.
        ''' </summary>
        Public Function LoadTokensinTV(strHoCode As String, strSlno As String, strSlnoList As String) As DataTable
            ' The unit's TDN_NOTOKENS newest calls, oldest of them first: the page announces the last row it draws.
            Return FillTable("SELECT * FROM (SELECT d.tdn_notokens, d.tdc_tokenview, d.tdc_tokenspeech, d.tdc_pcallroom, d.tdc_pid, d.tdc_pname, d.tdc_pgenderage, " &
                "d.tdc_pphoto, d.tdc_doctorview, d.tdc_opnexttokenview, d.tdc_billno, c.pcn_slno, c.pcc_type, c.vsn_token, c.pt_no, c.pcc_patientname, " &
                "c.pcc_pgenderage, c.ptc_patientimagename, c.pcc_billno, r.trc_displayname, r.trc_countername AS countername, doc.doc_name, coalesce(c.do_code, '') AS do_code, c.cs_code, " &
                "to_char(c.pcd_calltime, 'DD/MM/YYYY') AS calltime, c.pcd_calltime " &
                "FROM patient_call c JOIN room r ON r.trc_code = c.trc_code JOIN display_unit d ON d.tdn_slno = r.tdn_slno " &
                "LEFT JOIN doctor doc ON doc.do_code = c.do_code " &
                "WHERE c.mh_code = @hocode AND d.tdn_slno::text = @slno AND c.pcd_calltime >= current_date " &
                "AND NOT c.pcn_slno::text = ANY (string_to_array(@list, ',')) ORDER BY c.pcd_calltime DESC, c.pcn_slno DESC LIMIT (SELECT tdn_notokens FROM display_unit WHERE tdn_slno::text = @slno)) t " &
                "ORDER BY pcd_calltime, pcn_slno",
                "hocode", strHoCode, "slno", strSlno, "list", If(strSlnoList, ""))
        End Function

        Public Function LoadNextTokensinTV(strHoCode As String, strDoCode As String, strCsCode As String) As DataTable
            ' Lists today's visits for one doctor and cs_code whose token has no call today with
            ' the same centre, doctor and cs_code, lowest token first. Example: visits with tokens
            ' 3, 4 and 5, where 3 has been called, give 4 and then 5.
            Return FillTable("SELECT v.vsn_token, v.pt_no FROM visit v WHERE v.mh_code = @hocode AND v.do_code = @docode AND v.cs_code = @cscode " &
                "AND v.vsn_date = current_date AND NOT EXISTS (SELECT 1 FROM patient_call c WHERE c.mh_code = v.mh_code AND c.do_code = v.do_code " &
                "AND c.cs_code = v.cs_code AND c.vsn_token = v.vsn_token AND c.pcd_calltime >= current_date) ORDER BY v.vsn_token",
                "hocode", strHoCode, "docode", strDoCode, "cscode", strCsCode)
        End Function

        ''' <summary>
        ''' Unlike LoadTokensinTV, the unit is matched on the room's own tdn_slno, and display_unit
        ''' only supplies the cap. If no unit has that number the subquery is NULL, and PostgreSQL
        ''' reads LIMIT NULL as no limit.
        ''' </summary>
        Public Function GetOPCallsDisplay(strHoCode As String, strSlno As String) As DataTable
            ' As in LoadTokensinTV: the newest calls, oldest of them first.
            Return FillTable("SELECT * FROM (SELECT t.ttn_slno, t.ttd_calltime, t.ttn_token, t.ttn_tokennumber AS tokennumber, t.ttn_noofcalls AS noofcalls, " &
                "r.trc_displayname AS roomname FROM op_token_call t JOIN room r ON r.trc_code = t.trc_code " &
                "WHERE t.mh_code = @hocode AND r.tdn_slno::text = @slno AND t.ttd_calltime >= current_date " &
                "ORDER BY t.ttd_calltime DESC, t.ttn_slno DESC LIMIT (SELECT tdn_notokens FROM display_unit WHERE tdn_slno::text = @slno)) t ORDER BY ttd_calltime, ttn_slno", "hocode", strHoCode, "slno", strSlno)
        End Function

        Public Function LoadTVMessages(strTextList As String) As DataTable
            ' No centre, unit or time filter is applied here: every scheduled text not named in
            ' strTextList comes back with mh_code, tdn_slno and its start and end times, so the
            ' rows can be narrowed by those columns. Exclusion goes by message text, so schedules
            ' that share a text drop out together.
            Return FillTable("SELECT tsc_displaytype, tsc_textmessage, tsc_displayin, tsc_schtype, tsd_starttime, tsd_endtime, mh_code, tdn_slno " &
                "FROM tv_schedule WHERE tsc_textmessage IS NOT NULL AND NOT tsc_textmessage = ANY (string_to_array(@list, ',')) ORDER BY tsc_slno",
                "list", If(strTextList, ""))
        End Function

        Public Function LoadTVMessagesVideo(strFileList As String, strSlno As String) As DataTable
            ' Same shape as LoadTVMessages, but for files; the scalar subquery repeats the unit's
            ' tdc_videopos on every row and gives NULL when strSlno names no unit.
            Return FillTable("SELECT s.tsc_filename, s.tsc_filetype, s.tsc_displayin, s.tsc_schtype, s.tsd_starttime, s.tsd_endtime, s.mh_code, s.tdn_slno, " &
                "(SELECT d.tdc_videopos FROM display_unit d WHERE d.tdn_slno::text = @slno) AS tdc_videopos FROM tv_schedule s " &
                "WHERE s.tsc_filename IS NOT NULL AND NOT s.tsc_filename = ANY (string_to_array(@list, ',')) ORDER BY s.tsc_slno",
                "list", If(strFileList, ""), "slno", strSlno)
        End Function

        Public Function LoadDrLeave(dtDate As Date) As DataTable
            Return FillTable("SELECT d.doc_name, d.dpc_desc, d.sac_alias FROM doctor_leave l JOIN doctor d ON d.do_code = l.do_code " &
                "WHERE l.dlv_date = @date ORDER BY d.doc_name", "date", dtDate.Date)
        End Function

        ''' <summary>Runs one query with its parameters given as name, value pairs.</summary>
        Friend Shared Function FillTable(strSql As String, ParamArray arrParams() As Object) As DataTable
            Dim dt As New DataTable
            ' Reads the "QMS" connection string on every call; the Using block closes the
            ' connection and the command even when the query throws.
            Using con As New NpgsqlConnection(Configuration.ConfigurationManager.ConnectionStrings("QMS").ConnectionString),
                  cmd As New NpgsqlCommand(strSql, con)
                ' Parameters come as name, value pairs: even indexes are names and the next item
                ' is the value, so the count must be even; a Nothing value is sent as DBNull.
                For i As Integer = 0 To arrParams.Length - 1 Step 2
                    cmd.Parameters.AddWithValue(arrParams(i), If(arrParams(i + 1), DBNull.Value))
                Next
                con.Open()
                Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                    ' DataTable.Load takes its columns from the reader and copies all rows, so the
                    ' table stays usable after the connection closes; a database error such as a
                    ' denied permission is not caught and reaches the caller.
                    dt.Load(rdr)
                End Using
            End Using
            Return dt
        End Function

    End Class

End Namespace
