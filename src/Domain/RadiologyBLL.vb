Namespace Cylaza.Mediware.CAS.Domain
    Public Class RadiologyBLL

        'The call-patient parameters of the hospital and outlet; Nothing when none are set.
        Public Function GetRadiologyParaMeterSettings(ByVal hoCode As String, ByVal outletCode As String) As Cylaza.Mediware.CAS.Core.RadiologyParameterDTO
            ' Only the first returned row is read, so any further row for the same hospital and
            ' outlet is ignored.
            Dim dt As DataTable = DataAccess.GetTable("SELECT CALL_PATIENT, CALL_MODE FROM RADIOLOGY_PARAMETER WHERE HO_CODE = @p0 AND OUTLET_CODE = @p1",
                                                      hoCode, outletCode)
            If dt.Rows.Count = 0 Then Return Nothing
            Dim _dto As New Cylaza.Mediware.CAS.Core.RadiologyParameterDTO
            ' Convert.ToString turns a NULL column into an empty string, so a row with unset
            ' values gives empty strings rather than Nothing.
            _dto.CallPatient = Convert.ToString(dt.Rows(0)("CALL_PATIENT"))
            _dto.CallMode = Convert.ToString(dt.Rows(0)("CALL_MODE"))
            Return _dto
        End Function

        Public Function GetProcedureCategory(ByVal pcType As String) As DataTable
            Return DataAccess.GetTable("SELECT PC_CODE, PCC_DESC FROM PROCEDURE_CATEGORY WHERE PC_TYPE = @p0 ORDER BY PC_CODE", pcType)
        End Function

        'The doctor code of the user; Nothing when the user is no doctor.
        Public Function GetDoctorCodeByUserCode(ByVal userCode As String) As String
            ' The IS NOT NULL filter makes a user row without a doctor code count as no doctor.
            ' When several rows match, only the first is used.
            Dim dt As DataTable = DataAccess.GetTable("SELECT DO_CODE FROM USERS WHERE US_CODE = @p0 AND DO_CODE IS NOT NULL", userCode)
            If dt.Rows.Count = 0 Then Return Nothing
            Return Convert.ToString(dt.Rows(0)("DO_CODE"))
        End Function

        Public Function GetCountersOfUser(ByVal moduleCode As String, ByVal hoCode As String, ByVal userCode As String) As DataTable
            ' Returns only the counters that are granted to the user for the module in
            ' USER_COUNTER and that belong to the hospital.
            Return DataAccess.GetTable("SELECT c.OU_CODE, c.BCC_DESC FROM USER_COUNTER u JOIN BILL_COUNTER c ON c.OU_CODE = u.OU_CODE" +
                                       " WHERE u.MODULE = @p0 AND c.HO_CODE = @p1 AND u.US_CODE = @p2 ORDER BY c.OU_CODE", moduleCode, hoCode, userCode)
        End Function

        'The day's radiology items of the category and bill counter: status W waiting, C result completed;
        'mode A by appointment time, B by bill time (App_Time then holds the appointment time, if any).
        Public Function GetListOfPatients(ByVal listDate As Date, ByVal hoCode As String, ByVal status As String, ByVal mode As String,
                                          ByVal categoryCode As String, ByVal counterCode As String) As DataTable
            ' _time picks the timestamp that drives the date filter, the hours-waited figure and
            ' the ordering. Mode B uses the bill time and every other mode uses the booking time,
            ' so outside mode B an item with no booking has a NULL time and never matches the
            ' date.
            Dim _time As String = If(mode = "B", "m.BMC_DATE", "b.BOOK_FRMTIME")
            ' The status test compares two truth values: with status C only rows whose completion
            ' flag is Y match, otherwise only rows whose flag is set to something other than Y.
            ' The radiologist and nurse written at completion override the billing doctor. DURINHR
            ' counts hours up to now, so a 09:00 time listed at 11:30 gives 2.5.
            Return DataAccess.GetTable("SELECT d.BMC_SLNO, d.BMC_CNT, d.BK_SLNO, m.PT_NO, p.PTC_NAME, p.PTC_MOBILE, p.PTC_PATIENTIMAGENAME," +
                " d.PD_CODE, pr.PDC_DESC, d.EQ_CODE, e.EQ_NAME, d.DO_CODE, COALESCE(d.RAD_DOCNAME, doc.DOC_NAME) AS DOC_NAME," +
                " COALESCE(d.RAD_DOCODE, d.DO_CODE) AS Raddocode, d.RAD_NURNAME AS NUR_NAME, d.RAD_NURCODE AS Radnurcode, d.REMARKS," +
                " " + _time + " AS BOOK_FRMTIME, b.BOOK_FRMTIME AS App_Time, COALESCE(b.BOOK_CANCEL, 'N') AS BOOK_CANCEL," +
                " (julianday(@p4) - julianday(" + _time + ")) * 24.0 AS DURINHR, m.BMC_IPOP, m.BDC_NO, m.NSC_DESC," +
                " d.BDC_PROCESSED, d.BDC_RESULTCOMPLETED, d.BDD_RCOMPLETEDDATE, d.RDN_TOKEN, d.Rbc_Priority" +
                " FROM BILL_DETAIL d JOIN BILL_MASTER m ON m.BMC_SLNO = d.BMC_SLNO JOIN PATIENT p ON p.PT_NO = m.PT_NO" +
                " JOIN PROCEDURE_MASTER pr ON pr.PD_CODE = d.PD_CODE LEFT JOIN EQUIPMENT e ON e.EQ_CODE = d.EQ_CODE" +
                " LEFT JOIN DOCTOR doc ON doc.DO_CODE = d.DO_CODE LEFT JOIN RADIOLOGY_BOOKING b ON b.BK_SLNO = d.BK_SLNO" +
                " WHERE date(" + _time + ") = @p0 AND m.HO_CODE = @p1 AND (d.BDC_RESULTCOMPLETED = 'Y') = (@p2 = 'C')" +
                " AND pr.PC_CODE = @p3 AND m.OU_CODE = @p5 ORDER BY " + _time,
                listDate.ToString("yyyy-MM-dd"), hoCode, status, categoryCode, Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), counterCode)
        End Function

        'Mode S marks the item scanned, mode R its result completed; True when an item was saved.
        Public Function UpdateResultReady(ByVal bookingSlno As String, ByVal bookingCount As String, ByVal userCode As String,
                                          ByVal doCode As String, ByVal docName As String, ByVal nurCode As String, ByVal nurName As String,
                                          ByVal mode As String) As Object
            ' Returns a Boolean when the update runs but the exception message as a String when it
            ' fails, so callers must check the result's type.
            Try
                ' Every mode other than S, not only R, takes the result-completed branch.
                If mode = "S" Then
                    Return DataAccess.Execute("UPDATE BILL_DETAIL SET BDC_PROCESSED = 'Y' WHERE BMC_SLNO = @p0 AND BMC_CNT = @p1",
                                              bookingSlno, bookingCount) > 0
                End If
                ' The completion time is stored as local yyyy-MM-dd HH:mm:ss text. A bill number
                ' and count that match no item update nothing and give False.
                Return DataAccess.Execute("UPDATE BILL_DETAIL SET BDC_RESULTCOMPLETED = 'Y', BDD_RCOMPLETEDDATE = @p2, RAD_DOCODE = @p3," +
                                          " RAD_DOCNAME = @p4, RAD_NURCODE = @p5, RAD_NURNAME = @p6, RESULT_USER = @p7" +
                                          " WHERE BMC_SLNO = @p0 AND BMC_CNT = @p1", bookingSlno, bookingCount,
                                          Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), doCode, docName, nurCode, nurName, userCode) > 0
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        'The room (TRN_SLNO) of the machine.
        Public Function GetRoom(ByVal hoCode As String, ByVal eqCode As String) As DataTable
            ' A machine with no ROOM row for the hospital gives an empty table.
            Return DataAccess.GetTable("SELECT TRN_SLNO FROM ROOM WHERE HO_CODE = @p0 AND EQ_CODE = @p1", hoCode, eqCode)
        End Function

        'Puts the patient into the call queue that the waiting-room display reads.
        Public Function TV_SavePatient(ByVal ptNo As String, ByVal eqCode As String, ByVal roomSlno As Object, ByVal token As String) As Boolean
            ' roomSlno is an Object, so a DataTable cell, including DBNull, can be passed in as it
            ' is. Returns True when the row is inserted.
            Return DataAccess.Execute("INSERT INTO CALL_QUEUE (PT_NO, EQ_CODE, TRN_SLNO, RDN_TOKEN, CALL_TIME) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                      ptNo, eqCode, roomSlno, token, Date.Now.ToString("yyyy-MM-dd HH:mm:ss")) > 0
        End Function

        'The machines the procedure maps to.
        Public Function getmappedequipments(ByVal pdCode As String) As DataTable
            ' A procedure with no PROCEDURE_EQUIPMENT rows gives an empty table. The machine name
            ' comes back in the eqname column.
            Return DataAccess.GetTable("SELECT e.EQ_CODE, e.EQ_NAME AS eqname FROM PROCEDURE_EQUIPMENT pe JOIN EQUIPMENT e ON e.EQ_CODE = pe.EQ_CODE" +
                                       " WHERE pe.PD_CODE = @p0 ORDER BY e.EQ_NAME", pdCode)
        End Function
    End Class
End Namespace
