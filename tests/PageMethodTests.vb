Imports Xunit

'The page methods behind the scan, result, call and look-up clicks.
Public Class PageMethodTests
    ''' <summary>
    ''' Posts MarkResultReady for item count 1 of the bill, with Src S for scanned or R for result
    ''' completed. The doubled braces are literal braces in String.Format.
    ''' </summary>
    Private Shared Function Mark(ByVal site As Site, ByVal slno As Long, ByVal src As String, Optional ByVal doCode As String = "",
                                 Optional ByVal docName As String = "", Optional ByVal nurCode As String = "", Optional ByVal nurName As String = "") As Object
        Return site.PageMethod("MarkResultReady", String.Format("{{""data"":{{""BookingSlno"":""{0}"",""BookingCount"":""1"",""Src"":""{1}"",""DoCode"":""{2}""," +
                               """DocName"":""{3}"",""NurCode"":""{4}"",""NurName"":""{5}""}}}}", slno, src, doCode, docName, nurCode, nurName))
    End Function

    <Fact>
    Public Sub ScanMarksTheItemScanned()
        Dim slno As Long = AddItem("SC1", "P01", "E01", "D001", "C01", Date.Today.AddHours(8), Date.Today.AddHours(9))
        Dim site As New Site
        site.SignIn()
        Assert.DoesNotContain("checked", site.Row("SC1"))
        ' The answer comes back as the text Success or Failure. The scan box shows the new state
        ' only after a refresh, and the item stays in the waiting list.
        Assert.Equal("Success", Mark(site, slno, "S"))
        site.PostBack("btnrefreshs")
        Assert.Matches("chkScan_\d+""[^>]*checked=""checked""", site.Row("SC1"))
        Assert.Contains("rptArrived", site.Row("SC1"))
    End Sub

    <Fact>
    Public Sub ResultReadyMovesThePatientToCompleted()
        Dim slno As Long = AddItem("RR1", "P01", "E01", "D001", "C01", Date.Today.AddHours(8), Date.Today.AddHours(9))
        Dim site As New Site
        site.SignIn()
        ' A bill number with no item updates nothing and answers Failure. The real bill answers
        ' Success and moves the row to the completed list, with the chosen radiologist and nurse
        ' shown as tooltips.
        Assert.Equal("Failure", Mark(site, 999999, "R", "D002", "Dr. Bala Menon", "2", "Sheela Das"))
        Assert.Equal("Success", Mark(site, slno, "R", "D002", "Dr. Bala Menon", "2", "Sheela Das"))
        site.PostBack("btnrefreshs", "hidMode", "B")
        Dim row As String = site.Row("RR1")
        Assert.Contains("RptCompleted", row)
        Assert.Contains(">Completed</div>", row)
        Assert.Contains("title=""Dr. Bala Menon""", row)
        Assert.Contains("title=""Sheela Das""", row)
        ' The signed-in user U001, not the chosen radiologist, is stored as RESULT_USER.
        Assert.Equal("U001", Execute("SELECT RESULT_USER FROM BILL_DETAIL WHERE BMC_SLNO = @p0", slno))
    End Sub

    <Fact>
    Public Sub CallPatientQueuesThePatientForTheMachinesRoom()
        Dim site As New Site
        site.SignIn()
        ' S means the patient was queued with the room of machine E02, which the store maps to
        ' room 2. For machine E03 the answer is NO.
        Assert.Equal("S", site.PageMethod("CallPatient", "{""Ptid"":""CP1"",""EqCode"":""E02"",""token"":""T9""}"))
        Assert.Equal(2L, Execute("SELECT TRN_SLNO FROM CALL_QUEUE WHERE PT_NO = 'CP1' AND EQ_CODE = 'E02' AND RDN_TOKEN = 'T9'"))
        Assert.Equal("NO", site.PageMethod("CallPatient", "{""Ptid"":""CP1"",""EqCode"":""E03"",""token"":""T9""}"))
    End Sub

    <Fact>
    Public Sub MachineChoiceOffersTheProceduresMachines()
        Execute("INSERT INTO PROCEDURE_MASTER VALUES ('PX1', 'Unmapped scan', 'RC1')")
        Dim site As New Site
        site.SignIn()
        ' P01 maps to both machines, so the answer holds a select with their options in name order
        ' and echoes the patient id back. PX1 has no mapping and gets No.
        Dim answer As Dictionary(Of String, Object) = site.PageMethod("Drawfillequipment", "{""paramData"":{""pdCode"":""P01"",""ptid"":""ME1""}}")
        Assert.Contains("<option value='E01'>CT Scanner</option> <option value='E02'>MRI Scanner</option></select>", CStr(answer("RetString")))
        Assert.Equal("ME1", answer("PatientID"))
        answer = site.PageMethod("Drawfillequipment", "{""paramData"":{""pdCode"":""PX1"",""ptid"":""ME1""}}")
        Assert.Equal("No", answer("RetString"))
    End Sub

    <Fact>
    Public Sub LookUpsListRadiologistsAndNursesWithTheFilterMarked()
        Dim site As New Site
        site.SignIn()
        ' The lower-case filter still finds the capitalised name. The typed text is marked in red
        ' inside the link, and the link passes the name and code to InsertRadiologist or
        ' InsertNurse.
        Dim doctors As String = site.PageMethod("LoadAjax", "{""paramData"":{""Type"":""EntDoctor"",""sFilter"":""bala""}}")
        Assert.Contains("InsertRadiologist('Dr. Bala Menon','D002');"">Dr. <span style='color:red'>bala</span> Menon</a>", doctors)
        Assert.DoesNotContain("Dr. Carol", doctors)
        Dim nurses As String = site.PageMethod("LoadAjax", "{""paramData"":{""Type"":""EntNurse"",""sFilter"":""das""}}")
        Assert.Contains("InsertNurse('Sheela Das','2');"">Sheela <span style='color:red'>das</span></a>", nurses)
        Assert.DoesNotContain("Mary", nurses)
    End Sub

    <Fact>
    Public Sub ExpiredSessionIsSentToSignIn()
        Dim slno As Long = AddItem("ES1", "P01", "E01", "D001", "C01", Date.Today.AddHours(8), Date.Today.AddHours(9))
        Dim site As New Site
        ' Without a sign-in the page redirects to Login.aspx, and each page method gives its own
        ' expiry answer. The item is left untouched, so BDC_PROCESSED stays N.
        site.Get(Site.Page)
        Assert.Equal("/Login.aspx", site.Url)
        Assert.Contains("Session Expired", CStr(site.PageMethod("LoadAjax", "{""paramData"":{""Type"":""EntNurse"",""sFilter"":""a""}}")))
        Assert.Equal("E", site.PageMethod("CallPatient", "{""Ptid"":""CP1"",""EqCode"":""E02"",""token"":""T9""}"))
        Assert.Equal("Session Expired", Mark(site, slno, "S"))
        Assert.Equal("N", Execute("SELECT BDC_PROCESSED FROM BILL_DETAIL WHERE BMC_SLNO = @p0", slno))
    End Sub
End Class
