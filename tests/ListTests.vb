Imports Xunit

'The waiting and completed lists as the page loads and reloads them.
Public Class ListTests
    ''' <summary>
    ''' Gives today at the given hour, moved by days: At(8.5) is 08:30 today and At(0, 1) is
    ''' midnight tomorrow.
    ''' </summary>
    Private Shared Function At(ByVal hours As Double, Optional ByVal days As Integer = 0) As Date
        Return Date.Today.AddDays(days).AddHours(hours)
    End Function

    <Fact>
    Public Sub SignInOpensBothListsWithTheFiltersFilled()
        ' Both items are billed at 08:00 on counter C01. SI1 stays waiting with a 09:00
        ' appointment, and SI2 is completed at 11:00 just below, so sign-in must show one row in
        ' each list.
        AddItem("SI1", "P01", "E01", "D001", "C01", At(8), At(9))
        Dim done As Long = AddItem("SI2", "P02", "E01", "D001", "C01", At(8), At(10))
        Execute("UPDATE BILL_DETAIL SET BDC_RESULTCOMPLETED = 'Y', BDD_RCOMPLETEDDATE = @p1 WHERE BMC_SLNO = @p0", done, At(11).ToString("yyyy-MM-dd HH:mm:ss"))
        Dim site As New Site
        site.SignIn()
        ' Sign-in lands on the waiting list, and the default mode lists by appointment time, hence
        ' 09:00 in SI1's row.
        Assert.Equal("/" + Site.Page, site.Url)
        Assert.Contains("rptArrived", site.Row("SI1"))
        Assert.Contains("09:00", site.Row("SI1"))
        Assert.Contains("RptCompleted", site.Row("SI2"))
        Assert.Contains("SetDatatable();", site.Html)
        ' The completed row shows the completion time in 12-hour form.
        Assert.Contains("11:00 AM", site.Row("SI2"))
        Assert.Contains("<option value=""E02"">MRI Scanner</option>", site.Html)
        Assert.Contains(">Computed Tomography</option>", site.Html)
        Assert.Contains(">IP Counter</option>", site.Html)
        Assert.Equal("D001", site.Fields("ctl00$ContentPlaceHolder1$cmbRadiologist"))
    End Sub

    <Fact>
    Public Sub FiltersReloadTheLists()
        ' Each item differs from FI1 in exactly one thing: FI2 has machine E02, FI3 radiologist
        ' D002, FI4 procedure P03, FI5 counter C02, and FI6 a cancelled booking.
        AddItem("FI1", "P01", "E01", "D001", "C01", At(8), At(9))
        AddItem("FI2", "P01", "E02", "D001", "C01", At(8), At(9))
        AddItem("FI3", "P01", "E01", "D002", "C01", At(8), At(9))
        AddItem("FI4", "P03", "E02", "D001", "C01", At(8), At(9))
        AddItem("FI5", "P01", "E01", "D001", "C02", At(8), At(9))
        AddItem("FI6", "P01", "E01", "D001", "C01", At(8), At(9))
        Execute("UPDATE RADIOLOGY_BOOKING SET BOOK_CANCEL = 'Y' WHERE PT_NO = 'FI6'")
        Dim site As New Site
        site.SignIn()
        ' After sign-in every machine is shown, but only radiologist D001, category RC1 and
        ' counter C01 pass, and cancelled bookings are left out, so only FI1 and FI2 are listed.
        Assert.Equal({True, True, False, False, False, False}, Listed(site, "FI1", "FI2", "FI3", "FI4", "FI5", "FI6"))
        site.PostBack("cmbMachine", "cmbMachine", "E02")
        Assert.Equal({False, True}, Listed(site, "FI1", "FI2"))
        ' Fields persist between postbacks, so the machine filter is reset to 0 along with the
        ' radiologist. A value of 0 applies no filter, which lets FI3 in.
        site.PostBack("cmbRadiologist", "cmbMachine", "0", "cmbRadiologist", "0")
        Assert.Equal({True, True, True}, Listed(site, "FI1", "FI2", "FI3"))
        site.PostBack("CmbCateory", "CmbCateory", "RC2")
        Assert.Equal({False, True}, Listed(site, "FI1", "FI4"))
        ' The category goes back to RC1 in the same postback; otherwise RC2 would still exclude
        ' FI5, which is a P01 item.
        site.PostBack("CmbCounter", "CmbCateory", "RC1", "CmbCounter", "C02")
        Assert.Equal({False, True}, Listed(site, "FI1", "FI5"))
    End Sub

    <Fact>
    Public Sub AnotherDayIsListedAfterTheDateChanges()
        ' The item lies one day ahead, so it stays absent until the date field is set to tomorrow
        ' as dd/MM/yyyy and the list is refreshed. The field then shows that date as dd MMM yyyy.
        AddItem("DT1", "P01", "E01", "D001", "C01", At(8, 1), At(9, 1))
        Dim site As New Site
        site.SignIn()
        Assert.Equal("", site.Row("DT1"))
        site.PostBack("btnrefreshs", "txtSelectedDates", At(0, 1).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture))
        Assert.Contains("rptArrived", site.Row("DT1"))
        Assert.Contains("value=""" + At(0, 1).ToString("dd MMM yyyy", Globalization.CultureInfo.InvariantCulture) + """", site.Html)
    End Sub

    <Fact>
    Public Sub BilledModeListsBillsWithTheNurseColumnAndAppointments()
        ' MB1 has a bill but no booking, so appointment mode, which is keyed on booking time,
        ' cannot list it, while billed mode, keyed on bill time, can.
        AddItem("MB1", "P01", "E01", "D001", "C01", At(8), Nothing)
        AddItem("MB2", "P01", "E01", "D001", "C01", At(8.5), At(9))
        Dim site As New Site
        site.SignIn()
        Assert.Equal("", site.Row("MB1"))
        Assert.DoesNotContain("TdNurseHead", site.Html)
        site.PostBack("btnrefreshs", "hidMode", "B")
        Assert.Contains("Billed Time", site.Html)
        Assert.Contains("rptArrived_ctl00_TdNurseHead", site.Html)
        Assert.Contains("rptArrived", site.Row("MB1"))
        Assert.DoesNotContain("AppointmentClass", site.Row("MB1"))
        ' In billed mode a booked item carries its appointment time as a tooltip, here 09:00 AM
        ' for MB2, which was billed at 08:30.
        Assert.Contains("class=""AppointmentClass"" title=""Appointment Time : 09:00 AM""", site.Row("MB2"))
        ' The header and a body row must have the same number of cells once the nurse column is
        ' added.
        Dim header As String = Text.RegularExpressions.Regex.Match(site.Html, "<thead>.*?</thead>", Text.RegularExpressions.RegexOptions.Singleline).Value
        Assert.Equal(Text.RegularExpressions.Regex.Matches(header, "<th[ >]").Count, Text.RegularExpressions.Regex.Matches(site.Row("MB1"), "<td[ >]").Count)
    End Sub

    <Fact>
    Public Sub ScriptsStylesAndImagesOfThePageAreServed()
        Dim site As New Site
        site.SignIn()
        ' Links starting ../ and bare .js or .css names in the page are resolved against the
        ' Radiology folder, and each one must be served successfully.
        Dim client As New Net.Http.HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/Radiology/")}
        For Each link As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(site.Html, "(?:src|href)=['""](\.\./[^'""]+|[A-Za-z]+\.(?:js|css))['""]")
            Assert.True(client.GetAsync(link.Groups(1).Value).Result.IsSuccessStatusCode, link.Groups(1).Value)
        Next
    End Sub

    <Fact>
    Public Sub MenuRightsSetTheButtonsModeAndCallColumn()
        ' This row grants U002 the WLBASEDONBILL right in module RD. U002 therefore gets the
        ' billed button and mode B, without the appointment button or the header button that U001
        ' has.
        Execute("INSERT INTO USER_MENU VALUES ('H01', 'U002', 'RD', 'WLBASEDONBILL')")
        Dim site As New Site
        site.SignIn()
        Assert.Contains("_AppointmentButton", site.Html)
        Assert.Contains("_tdheadBtn", site.Html)
        site = New Site
        site.SignIn("U002")
        Assert.DoesNotContain("_AppointmentButton", site.Html)
        Assert.Contains("_BilledButton", site.Html)
        Assert.Equal("B", site.Fields("ctl00$ContentPlaceHolder1$hidMode"))
        Assert.DoesNotContain("_tdheadBtn", site.Html)
        Assert.Contains("$('.Tdcallpatient').show();", site.Html)
        ' The call-patient column follows CALL_PATIENT on each sign-in. Finally restores Y because
        ' every test shares the same store.
        Try
            Execute("UPDATE RADIOLOGY_PARAMETER SET CALL_PATIENT = 'N'")
            site.SignIn()
            Assert.Contains("$('.Tdcallpatient').hide();", site.Html)
            Assert.DoesNotContain("$('.Tdcallpatient').show();", site.Html)
        Finally
            Execute("UPDATE RADIOLOGY_PARAMETER SET CALL_PATIENT = 'Y'")
        End Try
    End Sub

    <Fact>
    Public Sub CompletedRowsLinkToPacsInBothFormats()
        ' With the stored format Format-4 the PACS link carries the patient number, user name and
        ' password as query values, while Format-1 appends only the patient number. The password
        ' hidden field stays empty in both cases.
        Dim done As Long = AddItem("PL1", "P01", "E01", "D001", "C01", At(8), At(9))
        Execute("UPDATE BILL_DETAIL SET BDC_RESULTCOMPLETED = 'Y' WHERE BMC_SLNO = @p0", done)
        Dim site As New Site
        site.SignIn()
        Assert.Contains("<a href='http://pacs.hospital.local/viewer?PatientID=PL1&Username=radiology&Password=pacs'  target='_blank'", site.Row("PL1"))
        Assert.Equal("", site.Fields("ctl00$ContentPlaceHolder1$hdnPacspwd"))
        Try
            Execute("UPDATE HOSPITAL_SETTINGS SET PACS_LINKFORMAT = 'Format-1'")
            site.SignIn()
            Assert.Contains("<a href='http://pacs.hospital.local/viewer?PL1'  target='_blank'", site.Row("PL1"))
        Finally
            Execute("UPDATE HOSPITAL_SETTINGS SET PACS_LINKFORMAT = 'Format-4'")
        End Try
    End Sub

    Private Shared Function Listed(ByVal site As Site, ByVal ParamArray ptNos() As String) As Boolean()
        ' A patient counts as listed only when its row is in the waiting list, rptArrived; a
        ' completed row or no row gives False.
        Return Array.ConvertAll(ptNos, Function(p) site.Row(p).Contains("rptArrived"))
    End Function
End Class
