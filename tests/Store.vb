'The site's data store, where each test puts its own bookings and bills.
Public Module Store
    Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" + Environment.GetEnvironmentVariable("RADIOLOGY_DB"))
            con.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    'A new patient with one billed radiology item of hospital H01 (token T-ptNo), booked at appTime when it is given;
    'gives back the bill number (BMC_SLNO, item count 1).
    Public Function AddItem(ByVal ptNo As String, ByVal pdCode As String, ByVal eqCode As String, ByVal doCode As String,
                            ByVal counter As String, ByVal billTime As Date, ByVal appTime As Date?) As Long
        Return CLng(Execute("INSERT INTO PATIENT (PT_NO, PTC_NAME, PTC_MOBILE) VALUES (@p0, 'Patient ' || @p0, '9000000000');" +
            " INSERT INTO RADIOLOGY_BOOKING (HO_CODE, PT_NO, BOOK_FRMTIME) SELECT 'H01', @p0, @p5 WHERE @p5 IS NOT NULL;" +
            " INSERT INTO BILL_MASTER (HO_CODE, OU_CODE, PT_NO, BMC_DATE) VALUES ('H01', @p4, @p0, @p6);" +
            " INSERT INTO BILL_DETAIL (BMC_SLNO, BMC_CNT, BK_SLNO, PD_CODE, EQ_CODE, DO_CODE, RDN_TOKEN) VALUES (last_insert_rowid(), 1," +
            " (SELECT BK_SLNO FROM RADIOLOGY_BOOKING WHERE PT_NO = @p0), @p1, @p2, @p3, 'T-' || @p0);" +
            " SELECT BMC_SLNO FROM BILL_MASTER WHERE PT_NO = @p0;",
            ptNo, pdCode, eqCode, doCode, counter, If(appTime.HasValue, appTime.Value.ToString("yyyy-MM-dd HH:mm:ss"), Nothing),
            billTime.ToString("yyyy-MM-dd HH:mm:ss")))
    End Function
End Module
