Imports System.Web
Imports System.Web.Services
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Class Radiology_RadiologyWaitingList
    Inherits System.Web.UI.Page
    Dim _genFun As New GenFunction
    Dim _pacsPassword As String

    ''' <summary>
    ''' Runs on every request. Menu rights and radiology parameters are evaluated each time. Combo
    ''' filling, the PACS hidden fields, the date fields and the first binding of both repeaters
    ''' happen only on the first load. Postbacks re-run the client setup scripts and leave rebinding
    ''' to the refresh and combo handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session check runs before any of the Session values below are read.
        _genFun.CheckSession()

        Dim Menu As New Cylaza.Mediware.CAS.Domain.MenuBLL
        ' The user's menu rows are used only as a rights table: each right is detected by counting
        ' rows whose CMENU_UNIQUEID matches a fixed key.
        Dim dt As DataTable = Menu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "RD", "S", "")
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                ' Chooses which list-mode buttons are shown and which mode is the default. Both
                ' rights show both buttons with default "A". A single right shows only its button
                ' and defaults to the matching mode. No right shows the appointment button and
                ' defaults to "A". hidMode is written only when it is empty, so a mode already
                ' chosen on the client survives postbacks.
                If dt.Select("[CMENU_UNIQUEID]='WLBASEDONAPP'").Count > 0 And dt.Select("[CMENU_UNIQUEID]='WLBASEDONBILL'").Count > 0 Then
                    AppointmentButton.Visible = True : BilledButton.Visible = True
                    If hidMode.Value.Trim.Length = 0 Then hidMode.Value = "A"
                ElseIf dt.Select("[CMENU_UNIQUEID]='WLBASEDONAPP'").Count > 0 Then
                    AppointmentButton.Visible = True : BilledButton.Visible = False
                    If hidMode.Value.Trim.Length = 0 Then hidMode.Value = "A"
                ElseIf dt.Select("[CMENU_UNIQUEID]='WLBASEDONBILL'").Count > 0 Then
                    AppointmentButton.Visible = False : BilledButton.Visible = True
                    If hidMode.Value.Trim.Length = 0 Then hidMode.Value = "B"
                Else
                    AppointmentButton.Visible = True
                    BilledButton.Visible = False
                    If hidMode.Value.Trim.Length = 0 Then hidMode.Value = "A"
                End If
                ' Stores a row count, not a flag. rptArrived_ItemDataBound shows the button column
                ' only when this value equals exactly 1.
                hdnRights.Value = dt.Select("[CMENU_UNIQUEID]='SHWCALLPAT'").Count
            End If
        End If

        ' Registered on every request, postbacks included, so the client button state is reapplied
        ' after each round trip.
        _genFun.RunScript(Me, "SetButtons();", True)

        ' The order here matters. CallPatientVisibility must set hdnPatVisibility before
        ' LoadWaitingPatients reads it. The four combos must be bound before the loaders read
        ' their selected values.
        If Not Page.IsPostBack Then
            CallPatientVisibility()
            LoadMachines()
            LoadRadiologists()
            LoadCategory()
            LoadBillCounter()

            Dim _objMember As New Cylaza.Mediware.CAS.Domain.SettingsBLL
            Dim HospitalSettingsDto As New Cylaza.Mediware.CAS.Core.HospitalSettingsDto
            HospitalSettingsDto = _objMember.GetHospitalSettings()
            ' The PACS link, user name and format go into hidden fields so they persist across
            ' postbacks for RptCompleted_ItemDataBound. The password is not stored here;
            ' LoadCompletedPatients keeps it in _pacsPassword.
            hdnPacsLink.Value = HospitalSettingsDto.PacsLink
            hdnPacsUsname.Value = HospitalSettingsDto.PacsUserName
            hdnPacsLinkFormat.Value = HospitalSettingsDto.PacsLinkFormat

            ' The same date is kept in three fields. Two hold it as dd/MM/yyyy, which
            ' btnrefreshs_ServerClick parses back. The button shows it for display as "dd MMM
            ' yyyy".
            hidCurDays.Value = _genFun.GetDateString(Date.Now.Date(), "dd/MM/yyyy")
            txtSelectedDates.Value = Date.Now.Date().ToString("dd/MM/yyyy")
            btnShowDates.Value = Date.Now.Date().ToString("dd MMM yyyy")
            ' The first binding uses today. After LoadMachines the machine combo sits on "ALL"
            ' ("0"). The radiologist combo may already be preselected to the user's own doctor
            ' code.
            LoadWaitingPatients(Date.Now.Date(), cmbMachine.SelectedValue, cmbRadiologist.SelectedValue)
            LoadCompletedPatients(Date.Now.Date(), cmbMachine.SelectedValue, cmbRadiologist.SelectedValue)
        Else
            ' After a postback the page is re-rendered, so the datepickers, layout height and
            ' data-table behaviour are set up again on the client.
            _genFun.RunScript(Me, "ChanegActive();SetDatepickers();" +
                                   "SetMainHeight();" +
                                   "SetDatatable();", False)
        End If
        ' The radiology parameters are fetched on every request. CallMode goes to hidcallpatient,
        ' and the CallPatient flag "Y" decides whether the .Tdcallpatient cells are shown.
        Dim objrad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
        Dim radParams As New Cylaza.Mediware.CAS.Core.RadiologyParameterDTO
        radParams = objrad.GetRadiologyParaMeterSettings(Session("HoCode"), Session("OutletCode"))

        If Not IsNothing(radParams) Then
            hidcallpatient.Value = radParams.CallMode

            If radParams.CallPatient = "Y" Then
                _genFun.RunScript(Me, "$('.Tdcallpatient').show();", True)
            Else
                _genFun.RunScript(Me, "$('.Tdcallpatient').hide();", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the CallPatient flag into hdnPatVisibility on the first load only.
    ''' LoadWaitingPatients can then toggle the call column on later postbacks from the hidden field
    ''' without another settings fetch.
    ''' </summary>
    Private Sub CallPatientVisibility()

        Dim objrad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
        Dim radParams As New Cylaza.Mediware.CAS.Core.RadiologyParameterDTO
        radParams = objrad.GetRadiologyParaMeterSettings(Session("HoCode"), Session("OutletCode"))

        If Not IsNothing(radParams) Then
            hdnPatVisibility.Value = radParams.CallPatient

        End If
    End Sub


    ''' <summary>
    ''' Binds the procedure categories. No "ALL" entry is inserted, so the first category is the
    ''' default selection and always filters GetListOfPatients.
    ''' </summary>
    Private Sub LoadCategory()
        Dim _Radiology As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
        Dim _Category As DataTable = _Radiology.GetProcedureCategory("R")

        CmbCateory.DataSource = _Category
        CmbCateory.DataValueField = "PC_CODE"
        CmbCateory.DataTextField = "PCC_DESC"
        CmbCateory.DataBind()
    End Sub
    ''' <summary>
    ''' The "ALL" item is inserted after DataBind so it sits at index 0 with value "0". The loaders
    ''' treat "0" as no machine filter.
    ''' </summary>
    Private Sub LoadMachines()
        Dim _Cssd As New Cylaza.Mediware.CAS.Domain.CssdBLL
        Dim _Machine As New DataTable
        _Machine = _Cssd.GetMachines("R", "")

        cmbMachine.DataSource = _Machine
        cmbMachine.DataTextField = "EQ_NAME"
        cmbMachine.DataValueField = "EQ_CODE"
        cmbMachine.DataBind()
        cmbMachine.Items.Insert(0, New ListItem("ALL", "0"))
    End Sub
    ''' <summary>
    ''' Binds the radiologists with the same leading "ALL"/"0" entry. It then tries to preselect the
    ''' doctor linked to the logged-in user.
    ''' </summary>
    Private Sub LoadRadiologists()
        Dim _Cssd As New Cylaza.Mediware.CAS.Domain.CssdBLL
        Dim _Radioligists As New DataTable
        _Radioligists = _Cssd.GetDoctorsForRadiology("")

        cmbRadiologist.DataSource = _Radioligists
        cmbRadiologist.DataTextField = "DOC_NAME"
        cmbRadiologist.DataValueField = "DO_CODE"
        cmbRadiologist.DataBind()
        cmbRadiologist.Items.Insert(0, New ListItem("ALL", "0"))

        Dim docCode As String = (New Cylaza.Mediware.CAS.Domain.RadiologyBLL).GetDoctorCodeByUserCode(Session("UserCode"))

        If Not IsNothing(docCode) Then
            ' Membership is checked against the bound table before SelectedValue is assigned. A
            ' DropDownList throws when given a value that none of its items holds. Users without a
            ' listed doctor code fall back to "ALL" at index 0.
            Dim _drow() As DataRow = _Radioligists.Select("[DO_CODE]='" + docCode.Trim() + "'")

            If _drow.Count > 0 Then
                cmbRadiologist.SelectedValue = docCode.Trim()
            Else
                cmbRadiologist.SelectedIndex = 0
            End If

        End If

    End Sub
    ''' <summary>
    ''' Binds the user's counters without an "ALL" entry. The selected counter is passed straight to
    ''' GetListOfPatients on every load.
    ''' </summary>
    Private Sub LoadBillCounter()
        Dim _Rad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
        Dim _Counter As DataTable = _Rad.GetCountersOfUser("RD", Session("HoCode"), Session("UserCode"))

        CmbCounter.DataSource = _Counter
        CmbCounter.DataValueField = "OU_CODE"
        CmbCounter.DataTextField = "BCC_DESC"
        CmbCounter.DataBind()
    End Sub
    ''' <summary>
    ''' Fetches the waiting list for one date using status "W", the current mode, category and
    ''' counter, then binds rptArrived. In mode "A", rows are kept only when BOOK_CANCEL is 'N', and
    ''' are then filtered by machine and doctor, where "0" means any. In other modes all fetched
    ''' rows are shown. Each bound row gets a PtImgPAth column and a computed DURATION text.
    ''' Exceptions are logged and not rethrown.
    ''' </summary>
    Private Sub LoadWaitingPatients(ByVal AppDate As Date, Optional ByVal MachineCode As String = "", Optional ByVal Docode As String = "")
        Try

            Dim _Rad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
            Dim _table As New DataTable
            Dim BclsDto As New Cylaza.Mediware.CAS.Core.HospitalSettingsDto

            Dim objgen As New Cylaza.Mediware.CAS.Domain.SettingsBLL
            BclsDto = objgen.GetHospitalSettings()

            _table = _Rad.GetListOfPatients(AppDate, Session("HoCode"), "W", hidMode.Value, CmbCateory.SelectedValue, CmbCounter.SelectedValue)

            Dim Utable As New DataTable
            Utable = _table.Copy()

            If Not IsNothing(_table) Then
                If _table.Rows.Count > 0 Then

                    If hidMode.Value = "A" Then
                        ' Both codes are empty only when the optional defaults are used. Callers
                        ' in this class pass combo values, and both combos always hold the "ALL"
                        ' item, so in practice the filtered branch below runs.
                        If MachineCode.Trim.Length = 0 And Docode.Trim.Length = 0 Then
                            Dim table As New DataTable
                            ' The Select result is tested for rows before CopyToDataTable is
                            ' called, because CopyToDataTable throws on an empty row array.
                            If _table.Select("[BOOK_CANCEL]='N'").Count > 0 Then
                                table = _table.Select("[BOOK_CANCEL]='N'").CopyToDataTable()
                                'Add PtImgPAth'
                                table.Columns.Add("PtImgPAth")
                                For Each row As DataRow In table.Rows
                                    ' Every row gets the same web image path from hospital
                                    ' settings, so the repeater template can read it per row
                                    ' alongside the patient data.
                                    row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                                Next
                                'Add PtImgPAth'
                            End If
                            If table.Rows.Count > 0 Then
                                Utable = table
                                Utable.Columns.Add("DURATION")
                                For Each row As DataRow In Utable.Rows
                                    Dim dur As String
                                    Dim durIns() As String
                                    Dim durinhr, durinmin, durInHrmin As String
                                    Dim durMinutes As Double

                                    ' Turns decimal hours into hours and minutes. FormatNumber
                                    ' gives two decimals with no leading zero and no grouping. The
                                    ' string is split on the point: the left part is the hours and
                                    ' the right part, read as a fraction of an hour, is turned
                                    ' into minutes. For example, 1.75 gives "1.75", so hours are
                                    ' "1" and 0.75 × 60 = 45. For 0.5 the text is ".50", so the
                                    ' empty hour part becomes "0" and the minutes are 30.
                                    dur = FormatNumber(row("DURINHR"), 2, TriState.False, TriState.UseDefault, TriState.False)
                                    durIns = dur.Split(".")
                                    durinhr = durIns(0)
                                    If durinhr = "" Then durinhr = "0"
                                    If durIns(1) = "" Then durIns(1) = "0"
                                    durinmin = "0." & durIns(1)
                                    durMinutes = (Val(durinmin)) * 60
                                    ' Rounds the minutes to whole numbers through a zero-decimal
                                    ' FormatNumber, for example 0.33 × 60 = 19.8 becomes 20.
                                    ' Because the fraction was first cut to two decimals, the
                                    ' largest value is 0.99 × 60 = 59.4, which becomes 59, so the
                                    ' minutes never reach 60.
                                    durMinutes = Val(FormatNumber(durMinutes, 0, TriState.False, TriState.UseDefault, TriState.False))

                                    ' "#00" pads the minutes to two digits, so 2.10 hours gives
                                    ' "2h 06min". This branch writes no spaces; the other two
                                    ' branches write "2 h 06 min".
                                    durInHrmin = durinhr & "h " + durMinutes.ToString("#00") + "min"
                                    row("DURATION") = durInHrmin
                                Next
                                rptArrived.DataSource = Utable
                                rptArrived.DataBind()
                            End If
                        Else
                            ' Builds the DataTable.Select filter step by step. For example,
                            ' machine "X" with radiologist "0" gives "[BOOK_CANCEL]='N' AND
                            ' [EQ_CODE]='X'". Both set to "0" leaves only the cancellation test.
                            Dim wherestring As String = "[BOOK_CANCEL]='N'"
                            If MachineCode <> "0" Then wherestring += " AND [EQ_CODE]='" + MachineCode + "'"
                            If Docode <> "0" Then wherestring += " AND [DO_CODE]='" + Docode + "'"
                            Dim table As New DataTable
                            If _table.Select(wherestring).Count > 0 Then
                                table = _table.Select(wherestring).CopyToDataTable()

                                'Add PtImgPAth'
                                table.Columns.Add("PtImgPAth")
                                For Each row As DataRow In table.Rows
                                    row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                                Next
                                'Add PtImgPAth'

                            End If
                            If table.Rows.Count > 0 Then
                                Utable = table
                                Utable.Columns.Add("DURATION")
                                For Each row As DataRow In Utable.Rows
                                    Dim dur As String
                                    Dim durIns() As String
                                    Dim durinhr, durinmin, durInHrmin As String
                                    Dim durMinutes As Double

                                    dur = FormatNumber(row("DURINHR"), 2, TriState.False, TriState.UseDefault, TriState.False)
                                    durIns = dur.Split(".")
                                    durinhr = durIns(0)
                                    If durinhr = "" Then durinhr = "0"
                                    If durIns(1) = "" Then durIns(1) = "0"
                                    durinmin = "0." & durIns(1)
                                    durMinutes = (Val(durinmin)) * 60
                                    durMinutes = Val(FormatNumber(durMinutes, 0, TriState.False, TriState.UseDefault, TriState.False))

                                    durInHrmin = durinhr & " h " + durMinutes.ToString("#00") + " min"
                                    row("DURATION") = durInHrmin
                                Next
                                rptArrived.DataSource = Utable
                                rptArrived.DataBind()
                            Else
                                ' When nothing matches, an empty table is bound so rows from an
                                ' earlier binding are cleared.
                                rptArrived.DataSource = New DataTable
                                rptArrived.DataBind()
                            End If
                        End If

                    Else
                        ' Modes other than "A" bind the fetched table as is. No cancellation,
                        ' machine or doctor filtering is applied here; only the two computed
                        ' columns are added.
                        Utable = _table

                        Utable.Columns.Add("PtImgPAth")
                        'Add PtImgPAth'
                        For Each row As DataRow In Utable.Rows
                            row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                        Next
                        'Add PtImgPAth'
                        Utable.Columns.Add("DURATION")
                        For Each row As DataRow In Utable.Rows
                            Dim dur As String
                            Dim durIns() As String
                            Dim durinhr, durinmin, durInHrmin As String
                            Dim durMinutes As Double

                            ' Here the duration and the minutes are passed through Val before
                            ' formatting. The resulting text follows the same hours-and-minutes
                            ' rule as above.
                            dur = FormatNumber(Val(row("DURINHR")), 2, TriState.False, TriState.UseDefault, TriState.False)
                            durIns = dur.Split(".")
                            durinhr = durIns(0)
                            If durinhr = "" Then durinhr = "0"
                            If durIns(1) = "" Then durIns(1) = "0"
                            durinmin = "0." & durIns(1)
                            durMinutes = (Val(durinmin)) * 60
                            durMinutes = Val(FormatNumber(Val(durMinutes), 0, TriState.False, TriState.UseDefault, TriState.False))

                            durInHrmin = durinhr & " h " + durMinutes.ToString("#00") + " min"
                            row("DURATION") = durInHrmin
                        Next
                        rptArrived.DataSource = Utable
                        rptArrived.DataBind()
                    End If

                Else
                    ' A fetch that returns zero rows still binds an empty table, which clears the
                    ' repeater.
                    rptArrived.DataSource = New DataTable
                    rptArrived.DataBind()
                End If
            End If
            ' The call-patient column is toggled again after binding because the rows were just
            ' re-rendered. The decision comes from the flag cached by CallPatientVisibility.
            If hdnPatVisibility.Value = "Y" Then
                _genFun.RunScript(Me, "$('.Tdcallpatient').show();", True)
            Else
                _genFun.RunScript(Me, "$('.Tdcallpatient').hide();", True)
            End If

            ' Registered after rebinding so the client data-table setup runs over the new rows.
            _genFun.RunScript(Me, "SetDatatable();", True)

        Catch ex As Exception
            ' Only the method name, message and request URL are logged. The page then renders
            ' whatever the repeater last held.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors LoadWaitingPatients for status "C" and binds RptCompleted. The cancellation, machine
    ''' and doctor filtering is the same. DURATION is added as an empty column and is never
    ''' computed. It also loads the PACS password that the item-bound handler uses to build links.
    ''' </summary>
    Private Sub LoadCompletedPatients(ByVal AppDate As Date, Optional ByVal MachineCode As String = "", Optional ByVal Docode As String = "")
        Try
            Dim _Rad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
            Dim _table As New DataTable
            Dim BclsDto As New Cylaza.Mediware.CAS.Core.HospitalSettingsDto

            Dim objgen As New Cylaza.Mediware.CAS.Domain.SettingsBLL
            BclsDto = objgen.GetHospitalSettings()
            ' This must be assigned before RptCompleted.DataBind below. The field lives on the
            ' page instance, so it holds a value only in requests that run this method.
            _pacsPassword = BclsDto.PacsPassword

            _table = _Rad.GetListOfPatients(AppDate, Session("HoCode"), "C", hidMode.Value, CmbCateory.SelectedValue, CmbCounter.SelectedValue)

            Dim Utable As New DataTable

            If Not IsNothing(_table) Then
                If _table.Rows.Count > 0 Then

                    If hidMode.Value = "A" Then
                        If MachineCode.Trim.Length = 0 And Docode.Trim.Length = 0 Then
                            Dim table As New DataTable
                            If _table.Select("[BOOK_CANCEL]='N'").Count > 0 Then
                                table = _table.Select("[BOOK_CANCEL]='N'").CopyToDataTable()

                                'Add PtImgPAth'
                                table.Columns.Add("PtImgPAth")
                                For Each row As DataRow In table.Rows
                                    row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                                Next
                                'Add PtImgPAth'

                            End If
                            If table.Rows.Count > 0 Then
                                Utable = table
                                ' The DURATION column is only added here, so every completed row
                                ' carries an empty value in it.
                                Utable.Columns.Add("DURATION")
                                RptCompleted.DataSource = Utable
                                RptCompleted.DataBind()
                            End If
                        Else
                            Dim wherestring As String = "[BOOK_CANCEL]='N'"
                            If MachineCode <> "0" Then wherestring += " AND [EQ_CODE]='" + MachineCode + "'"
                            If Docode <> "0" Then wherestring += " AND [DO_CODE]='" + Docode + "'"
                            Dim table As New DataTable
                            If _table.Select(wherestring).Count > 0 Then
                                table = _table.Select(wherestring).CopyToDataTable()

                                'Add PtImgPAth'
                                table.Columns.Add("PtImgPAth")
                                For Each row As DataRow In table.Rows
                                    row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                                Next
                                'Add PtImgPAth'

                            End If
                            If table.Rows.Count > 0 Then
                                Utable = table
                                Utable.Columns.Add("DURATION")
                                RptCompleted.DataSource = Utable
                                RptCompleted.DataBind()
                            Else
                                RptCompleted.DataSource = New DataTable
                                RptCompleted.DataBind()
                            End If
                        End If

                    Else
                        Utable = _table
                        Utable.Columns.Add("PtImgPAth")
                        'Add PtImgPAth'
                        For Each row As DataRow In Utable.Rows
                            row("PtImgPAth") = BclsDto.WebImagePath.ToString()
                        Next
                        'Add PtImgPAth'
                        Utable.Columns.Add("DURATION")
                        RptCompleted.DataSource = Utable
                        RptCompleted.DataBind()
                    End If

                Else
                    RptCompleted.DataSource = New DataTable
                    RptCompleted.DataBind()
                End If
            End If

            _genFun.RunScript(Me, "SetDatatable();", True)

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads both lists for the date typed in txtSelectedDates. It first tries a strict
    ''' dd/MM/yyyy parse. If that reports failure, the text is read with CDate, which follows the
    ''' current culture, reformatted as dd/MM/yyyy and parsed again. The parsed date is then written
    ''' back to all three date fields in their normal formats before both loaders run with the
    ''' current machine and radiologist.
    ''' </summary>
    Protected Sub btnrefreshs_ServerClick(sender As Object, e As EventArgs) Handles btnrefreshs.ServerClick
        Dim _date As Date = Nothing
        If Not _genFun.ConvertToDate(txtSelectedDates.Value, _date, "dd/MM/yyyy") Then
            _genFun.ConvertToDate(_genFun.GetDateString(CDate(txtSelectedDates.Value), "dd/MM/yyyy"), _date, "dd/MM/yyyy")
        End If
        hidCurDays.Value = _genFun.GetDateString(_date, "dd/MM/yyyy")
        txtSelectedDates.Value = _genFun.GetDateString(_date, "dd/MM/yyyy")
        btnShowDates.Value = _genFun.GetDateString(_date, "dd MMM yyyy")
        LoadWaitingPatients(_date, cmbMachine.SelectedValue, cmbRadiologist.SelectedValue)
        LoadCompletedPatients(_date, cmbMachine.SelectedValue, cmbRadiologist.SelectedValue)
    End Sub

    Protected Sub cmbMachine_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMachine.SelectedIndexChanged
        ' Every filter combo reuses the refresh handler, so any change reloads both lists for the
        ' date shown rather than only the affected list.
        btnrefreshs_ServerClick(sender, e)
    End Sub
    Protected Sub cmbRadiologist_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbRadiologist.SelectedIndexChanged
        btnrefreshs_ServerClick(sender, e)
    End Sub
    Protected Sub CmbCateory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbCateory.SelectedIndexChanged
        btnrefreshs_ServerClick(sender, e)
    End Sub
    Protected Sub CmbCounter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbCounter.SelectedIndexChanged
        btnrefreshs_ServerClick(sender, e)
    End Sub

    ''' <summary>
    ''' Page method called from client script to mark a booking's result ready. It returns "Session
    ''' Expired" when no user is in session. It reads six required keys from data; a missing key
    ''' raises an exception, which is logged and turns into "Error". A Boolean result from
    ''' UpdateResultReady maps to "Success" or "Failure". Any other result is sent back as its
    ''' string form.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function MarkResultReady(ByVal data As Dictionary(Of String, String)) As String
        Dim _genFun As New GenFunction

        Try
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then Return "Session Expired"
            Dim result As Object
            Dim bookingslno As String = data.Item("BookingSlno").Trim()
            Dim idcount As String = data.Item("BookingCount").Trim()
            Dim Dodcode, DocName, Nurcode, Nurename As String
            Dim Mode As String = data.Item("Src").Trim()
            Dodcode = data.Item("DoCode").Trim()
            DocName = data.Item("DocName").Trim()
            Nurcode = data.Item("NurCode").Trim()
            Nurename = data.Item("NurName").Trim()

            result = New Cylaza.Mediware.CAS.Domain.RadiologyBLL().UpdateResultReady(bookingslno, idcount, CStr(System.Web.HttpContext.Current.Session("UserCode")), Dodcode, DocName, Nurcode, Nurename, Mode)

            If TypeOf (result) Is Boolean Then
                If CType(result, Boolean) = True Then
                    Return "Success"
                Else
                    Return "Failure"
                End If
            Else
                Return CStr(result)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "Error"
        End Try
    End Function
    ''' <summary>
    ''' Shortens a bound value for display. DBNull gives "". A value longer than 30 characters after
    ''' trimming gives its first 30 untrimmed characters plus "..". For example, a 35-character name
    ''' becomes 30 characters followed by "..". Since the untrimmed text is at least as long as the
    ''' trimmed text, Substring(0, 30) stays in range. Shorter values are returned unchanged as
    ''' strings.
    ''' </summary>
    Function TrimData(Val As Object) As String
        If IsDBNull(Val) Then
            Return ""
        Else
            If Val.ToString.Trim.Length > 30 Then
                Return Val.ToString.Substring(0, 30) + ".."
            End If
        End If
        Return Val
    End Function
    ''' <summary>
    ''' Adjusts rptArrived per item. Headers get the button-column visibility and the time caption
    ''' for the mode. Data rows get the button-cell visibility and, in mode "B", appointment
    ''' highlighting. A mode value other than "A" or "B" leaves captions and cells as the markup
    ''' defines them.
    ''' </summary>
    Protected Sub rptArrived_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rptArrived.ItemDataBound

        If e.Item.ItemType = ListItemType.Header Then

            ' This reads the SHWCALLPAT count stored by Page_Load. Only a count of exactly 1 shows
            ' the column.
            If Val(hdnRights.Value) = 1 Then
                DirectCast(e.Item.FindControl("tdheadBtn"), HtmlTableCell).Visible = True
            Else
                DirectCast(e.Item.FindControl("tdheadBtn"), HtmlTableCell).Visible = False
            End If
            Select Case hidMode.Value
                Case "A"
                    DirectCast(e.Item.FindControl("TimeHead"), HtmlTableCell).InnerHtml = "Appointment Time"
                Case "B"
                    DirectCast(e.Item.FindControl("TimeHead"), HtmlTableCell).InnerHtml = "Billed Time"
            End Select

        End If


        If e.Item.ItemType = ListItemType.Item Or
           e.Item.ItemType = ListItemType.AlternatingItem Then
            If Val(hdnRights.Value) = 1 Then
                DirectCast(e.Item.FindControl("tdItemBtn"), HtmlTableCell).Visible = True
            Else
                DirectCast(e.Item.FindControl("tdItemBtn"), HtmlTableCell).Visible = False
            End If
            Dim row As System.Web.UI.HtmlControls.HtmlTableRow
            Select Case hidMode.Value
                Case "A"
                Case "B"
                    ' In billed mode, a row whose hidden appointment time is not empty is marked
                    ' with the AppointmentClass class. It also gets a tooltip showing that time.
                    If Not DirectCast(e.Item.FindControl("hidApptime"), HtmlInputHidden).Value = "" Then

                        row = DirectCast(e.Item.FindControl("trRow"), HtmlTableRow)
                        row.Attributes.Add("class", "AppointmentClass")
                        row.Attributes.Add("title", "Appointment Time : " + DirectCast(e.Item.FindControl("hidApptime"), HtmlInputHidden).Value)
                    End If
            End Select
        End If

        ' Footers return early. Every other item reaching this point, headers and data rows alike,
        ' has its TdNurseHead cell shown in mode "B" and hidden in mode "A".
        If e.Item.ItemType = ListItemType.Footer Then Return
        Select Case hidMode.Value
            Case "A"
                DirectCast(e.Item.FindControl("TdNurseHead"), HtmlTableCell).Visible = False
            Case "B"
                DirectCast(e.Item.FindControl("TdNurseHead"), HtmlTableCell).Visible = True
        End Select
    End Sub

    ''' <summary>
    ''' Adjusts RptCompleted per item. Data rows get a PACS viewer link when both a patient number
    ''' and a configured PACS link exist. They also get the same billed-mode appointment
    ''' highlighting as the waiting list. Headers get the time caption, and non-footer items get the
    ''' nurse cell visibility.
    ''' </summary>
    Protected Sub RptCompleted_ItemDataBound(sender As Object, e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles RptCompleted.ItemDataBound

        If e.Item.ItemType = ListItemType.Item Or
           e.Item.ItemType = ListItemType.AlternatingItem Then

            Dim tdpacs As System.Web.UI.HtmlControls.HtmlTableCell = DirectCast(e.Item.FindControl("tdPacs"), System.Web.UI.HtmlControls.HtmlTableCell)
            Dim pacslink As String = ""

            Dim Ptno As String = DirectCast(e.Item.FindControl("hidPtno"), HtmlInputHidden).Value
            If Ptno.Trim.Length > 0 Then
                If hdnPacsLink.Value.Trim.Length > 0 Then
                    ' "Format-4" appends PatientID, Username and Password query parameters to the
                    ' configured link, using the untrimmed patient number. Any other format
                    ' appends the trimmed patient number directly, for example link "L" with
                    ' number "123" gives "L123". Links whose first six characters, compared in
                    ' lower case, equal a fixed prefix open in the same window. All others get
                    ' target='_blank'.
                    If hdnPacsLinkFormat.Value = "Format-4" Then
                        pacslink = hdnPacsLink.Value + "PatientID=" + Ptno + "&Username=" + hdnPacsUsname.Value + "&Password=" + _pacsPassword
                        tdpacs.InnerHtml = "<a href='" + pacslink + "' " &
                                            IIf(Left(pacslink, 6).ToLower = "iemedi", "", " target='_blank' ") &
                                            " class='' style='color: rgb(9, 94, 162);text-decoration: none;padding: 5px;' title='PACS View'><img src='../Radiology/img/PACSViewer.png' alt='PACS View' height='24'/></a>"
                    Else
                        pacslink = hdnPacsLink.Value + Ptno.Trim()
                        tdpacs.InnerHtml = "<a href='" + pacslink + "' " &
                                            IIf(Left(pacslink, 6).ToLower = "iemedi", "", " target='_blank' ") &
                                            " class='' style='color: rgb(9, 94, 162);text-decoration: none;padding: 5px;' title='PACS View'><img src='../Radiology/img/PACSViewer.png' alt='PACS View' height='24'/></a>"
                    End If
                End If
            End If


            Select Case hidMode.Value
                Case "A"
                Case "B"
                    If Not DirectCast(e.Item.FindControl("hidApptime"), HtmlInputHidden).Value = "" Then
                        Dim row As System.Web.UI.HtmlControls.HtmlTableRow

                        row = DirectCast(e.Item.FindControl("trRow"), HtmlTableRow)
                        row.Attributes.Add("class", "AppointmentClass")
                        row.Attributes.Add("title", "Appointment Time : " + DirectCast(e.Item.FindControl("hidApptime"), HtmlInputHidden).Value)
                    End If
            End Select
        End If

        ' The header caption follows the mode: "A" shows the appointment time and "B" the billed
        ' time.
        If e.Item.ItemType = ListItemType.Header Then
            Select Case hidMode.Value
                Case "A"
                    DirectCast(e.Item.FindControl("TimeHead"), HtmlTableCell).InnerHtml = "Appointment Time"
                Case "B"
                    DirectCast(e.Item.FindControl("TimeHead"), HtmlTableCell).InnerHtml = "Billed Time"
            End Select
        End If

        ' The footer returns before the lookup, as in the waiting-list handler.
        If e.Item.ItemType = ListItemType.Footer Then Return
        Select Case hidMode.Value
            Case "A"
                DirectCast(e.Item.FindControl("TdNurseHead"), HtmlTableCell).Visible = False
            Case "B"
                DirectCast(e.Item.FindControl("TdNurseHead"), HtmlTableCell).Visible = True
        End Select

    End Sub

    ''' <summary>
    ''' Page method that sends a patient to the room linked to an equipment code. It returns "E"
    ''' when no user is in session. It returns "NO" when GetRoom finds no row, "S" or "F" from
    ''' TV_SavePatient, and "F" for any exception, which is not logged.
    ''' </summary>
    <WebMethod()>
    Public Shared Function CallPatient(ByVal Ptid As String, ByVal EqCode As String, ByVal token As String) As String
        Try
            Dim _objrad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
            Dim value As Boolean
            If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
                Return "E"
            Else
                Dim HoCode As String = CStr(HttpContext.Current.Session("HoCode"))
                Dim dt As DataTable
                dt = _objrad.GetRoom(HoCode, EqCode)
                If dt.Rows.Count > 0 Then
                    Dim sincno As Object
                    ' Only the first room row's TRN_SLNO is used, even if GetRoom returns several.
                    sincno = dt.Rows(0)("TRN_SLNO")
                    value = _objrad.TV_SavePatient(Ptid, EqCode, sincno, token)
                    If value = True Then
                        Return "S"
                    Else
                        Return "F"
                    End If
                Else
                    Return "NO"
                End If
            End If
        Catch ex As Exception
            Return "F"
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Page method that builds an equipment picker for one procedure code. The HTML table contains
    ''' a select with one option per mapped equipment and a hidden txtptid holding the patient id.
    ''' It is returned under "RetString" together with "PatientID". "RetString" is "No" when nothing
    ''' is mapped and "F" on any exception, including missing pdCode or ptid keys.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function Drawfillequipment(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)

        Try

            Dim buildData As New System.Text.StringBuilder
            buildData.Clear()
            Dim _Table As New DataTable
            Dim pdcode As String = paramData.Item("pdCode")
            Dim Ptid As String = paramData.Item("ptid")

            Dim _Rad As New Cylaza.Mediware.CAS.Domain.RadiologyBLL
            _Table = _Rad.getmappedequipments(pdcode)

            If _Table.Rows.Count > 0 Then

                buildData.Append("<table id='tblchecktest' border='0' style='width: 85%' >")
                buildData.Append("<tr >")
                buildData.Append("<td style='width: 5%; white-space: nowrap;'>")
                buildData.Append("Equipment")
                buildData.Append("</td>")
                buildData.Append("<td style='width: 30%;'>")
                buildData.Append("<select id='cmbequipment'   style='width: 100%;' >")
                For Each dr As DataRow In _Table.Rows
                    ' Codes and names are HTML-encoded before being placed in attribute and option
                    ' text, so quotes or angle brackets in stored data cannot end the markup
                    ' early.
                    buildData.Append(" <option value='" & HttpUtility.HtmlEncode(Convert.ToString(dr.Item("EQ_CODE")).Trim()) & "'>" & HttpUtility.HtmlEncode(Convert.ToString(dr.Item("eqname"))) & "</option>")
                Next
                buildData.Append("</select>")
                buildData.Append(" <input id='txtptid' type='hidden' value='" + HttpUtility.HtmlEncode(Convert.ToString(Ptid).Trim()) + "'  />")
                buildData.Append("</td>")
                buildData.Append("</tr>")
                buildData.Append("</table>")

                Dim returnDict As New Dictionary(Of String, String)

                'call back message as a string to the client side
                returnDict.Add("RetString", buildData.ToString())
                returnDict.Add("PatientID", Ptid)
                Return returnDict
            Else
                Dim returnDict As New Dictionary(Of String, String)

                'call back message as a string to the client side
                returnDict.Add("RetString", "No")
                Return returnDict
            End If
        Catch ex As Exception
            Dim returnDict As New Dictionary(Of String, String)

            'call back message as a string to the client side
            returnDict.Add("RetString", "F")
            Return returnDict
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Page method that returns autocomplete list HTML for the requested Type. "EntDoctor" lists
    ''' every radiology doctor and uses sFilter only for highlighting. "EntNurse" passes sFilter to
    ''' the nurse query as well as highlighting it. An unknown Type returns an empty string, and any
    ''' exception is logged and returns "Error Happens".
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim _Lab As New Cylaza.Mediware.CAS.Domain.LabResultBLL
        Dim dt As New DataTable
        Dim strAppend As New System.Text.StringBuilder
        strAppend.Append("")
        Dim retstring As String = ""
        Try
            ' Len of a missing session value is 0, so an absent user falls through to the "Session
            ' Expired" list.
            If Len(System.Web.HttpContext.Current.Session("UserCode")) > 0 Then
                Select Case paramData.Item("Type")
                    Case "EntDoctor"
                        Dim _cssd As New Cylaza.Mediware.CAS.Domain.CssdBLL


                        dt = _cssd.GetDoctorsForRadiology("")
                        If (dt.Rows.Count > 0) Then
                            strAppend.AppendLine("<Ul>")
                            For Each dr As DataRow In dt.Rows
                                ' Names and codes go into a single-quoted JavaScript call inside a
                                ' double-quoted onclick attribute, so they pass through
                                ' ScriptArgument. The visible link text is built by
                                ' HighlightFilter.
                                strAppend.AppendLine("<li><a href='javascript:void(0)' onclick=""javascript:InsertRadiologist('" & ScriptArgument(dr.Item("DOC_NAME")) & "','" & ScriptArgument(dr.Item("DO_CODE")) & "');"">" &
                                                    HighlightFilter(dr.Item("DOC_NAME").ToString, paramData("sFilter")) & "</a></li>")
                            Next
                            strAppend.AppendLine("</Ul>")
                        End If
                    Case "EntNurse"
                        Dim _bb As New Cylaza.Mediware.CAS.Domain.BloodBankBLL
                        dt = _bb.Bbank_Nurse(paramData.Item("sFilter"))
                        If (dt.Rows.Count > 0) Then
                            strAppend.AppendLine("<Ul>")
                            For Each dr As DataRow In dt.Rows
                                strAppend.AppendLine("<li><a href='javascript:void(0)' onclick=""javascript:InsertNurse('" & ScriptArgument(dr.Item("Nr_Name")) & "','" & ScriptArgument(dr.Item("Nr_Slno")) & "');"">" &
                                                    HighlightFilter(dr.Item("Nr_Name").ToString, paramData("sFilter")) & "</a></li>")
                            Next
                            strAppend.AppendLine("</Ul>")
                        End If
                End Select

                retstring = strAppend.ToString
            Else
                strAppend.AppendLine("<Ul>")
                strAppend.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                strAppend.AppendLine("</Ul>")
                retstring = strAppend.ToString
            End If
        Catch ex As Exception
            Dim _genFun As New GenFunction
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            retstring = "Error Happens"
        End Try

        Return retstring
    End Function

    Private Shared Function ScriptArgument(ByVal value As Object) As String
        Return HttpUtility.HtmlEncode(HttpUtility.JavaScriptStringEncode(Convert.ToString(value)))
    End Function

    ''' <summary>
    ''' Highlights every case-insensitive occurrence of the filter. Regex.Escape makes characters
    ''' such as "." or "(" match literally. Each piece is HTML-encoded, and the pieces are joined
    ''' with a red span holding the filter as typed. For example, "Anand" with filter "an" splits
    ''' into "", "" and "d", which renders as two red "an" spans followed by "d".
    ''' </summary>
    Private Shared Function HighlightFilter(ByVal text As String, ByVal filter As String) As String
        If String.IsNullOrEmpty(filter) Then Return HttpUtility.HtmlEncode(text)
        Dim parts() As String = System.Text.RegularExpressions.Regex.Split(text, System.Text.RegularExpressions.Regex.Escape(filter), System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim marked As String = "<span style='color:red'>" + HttpUtility.HtmlEncode(filter) + "</span>"
        Return String.Join(marked, Array.ConvertAll(Of String, String)(parts, Function(p As String) HttpUtility.HtmlEncode(p)))
    End Function
End Class
