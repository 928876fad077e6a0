Imports System.Globalization
Imports System.IO

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web
Imports System.Web.SessionState

Partial Class EMR_BilledMedicine
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Dim _genFun As New GenFunction

    ''' <summary>
    ''' Validates the filters, fetches billed medicines and binds them to the repeater with a header
    ''' row before each group of the same day and doctor. Every exit path, including errors, ends by
    ''' running the client-side scrolltbl script.
    ''' </summary>
    Private Sub Load_BilledMedicines()
        Dim objPrescriptionBLL As New Cylaza.Mediware.CAS.Domain.IPPrescriptionBLL
        Dim dtBilledMedicines As DataTable = New DataTable
        Try
            Dim oldDate As Date
            Dim oldMO As String = ""
            Dim curDate As Date

            Dim ReqFromDate As Date
            Dim ReqToDate As Date

            ' When date-wise filtering is off, ReqFromDate and ReqToDate keep the default Date
            ' value and are still passed to GetBilledMedicines.
            If chkDatewise.Checked Then
                _genFun.ConvertToDate(txtReqFrom.Value, ReqFromDate, "dd/MM/yyyy")
                _genFun.ConvertToDate(txtReqTo.Value, ReqToDate, "dd/MM/yyyy")
                If ReqToDate < ReqFromDate Then
                    RunScript("ShowError('Warning','To date must be greater than from date')")
                    RunScript("scrolltbl();", True)
                    Exit Sub
                End If
            End If

            ' The date range is checked before the patient number, so an inverted range is
            ' reported even when no patient number has been entered.
            If txtPatientNo.Value = "" Then
                RunScript("ShowError('Warning','Enter Patient Number')")
                RunScript("scrolltbl();", True)
                Exit Sub
            End If

            dtBilledMedicines = objPrescriptionBLL.GetBilledMedicines(ReqFromDate, ReqToDate, txtPatientNo.Value, rbtnIPOP.SelectedValue)

            ' Grouping works on a copy so that header rows can be added without changing
            ' dtBilledMedicines while its Rows are being enumerated.
            If dtBilledMedicines IsNot Nothing AndAlso dtBilledMedicines.Rows.Count > 0 Then
                Dim dtGrouped As DataTable = dtBilledMedicines.Copy

                For Each drMedicine As DataRow In dtBilledMedicines.Rows
                    ' Formatting BMD_DATE as dd/MM/yyyy and parsing it back drops the time of day.
                    ' Two lines billed at 09:15 and 17:40 on the same day therefore compare as
                    ' equal dates.
                    Dim myDate As String = CDate(drMedicine("BMD_DATE")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    Dim curMO As String = CStr(drMedicine("DO_CODE"))
                    _genFun.ConvertToDate(myDate, curDate, "dd/MM/yyyy")


                    ' A header is added whenever the date or DO_CODE differs from the previous
                    ' row, so grouping depends on the order of rows returned by
                    ' GetBilledMedicines. The first row always differs from the initial blank
                    ' doctor code unless its DO_CODE is empty.
                    If DateTime.Compare(oldDate, curDate) = 0 And oldMO = curMO Then

                    Else
                        Dim Row As DataRow
                        Row = dtGrouped.NewRow()
                        ' The header row is marked by BMC_SLNO "NEW" and empty item fields. It
                        ' reuses BMD_DATE and the doctor from the first row of its group.
                        Row("slno") = 0
                        Row("BMD_DATE") = drMedicine("BMD_DATE")
                        Row("BMC_SLNO") = "NEW"
                        Row("DO_CODE") = drMedicine("DO_CODE")
                        Row("BMC_IPOP") = ""
                        Row("DOC_NAME") = drMedicine("DOC_NAME")
                        Row("ITC_DESC") = ""
                        Row("CMC_DESC") = ""
                        ' 99999 makes the header sort first among rows with the same BMD_DATE. For
                        ' example, rows with quantities 2 and 5 and their header at the same
                        ' timestamp bind as 99999, 5, 2.
                        Row("BDN_QTY") = 99999
                        dtGrouped.Rows.Add(Row)

                    End If
                    oldDate = curDate
                    oldMO = curMO
                Next

                ' Select with an empty filter returns every row as a DataRow array, sorted newest
                ' first, and the repeater binds to that array.
                Rptrpatientlist.DataSource = dtGrouped.Select("", "BMD_DATE desc,BDN_QTY desc")
                Rptrpatientlist.DataBind()
            Else
                ' An empty or null result clears the repeater, so results from an earlier search
                ' are not left on screen.
                RunScript("ShowError('Warning','Bills not found');", True)
                Rptrpatientlist.DataSource = Nothing
                Rptrpatientlist.DataBind()
            End If
            RunScript("scrolltbl();", True)
        Catch ex As Exception
            ' Failures are logged with the method name and request URL, and the user sees only a
            ' generic message.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                             " , Exception: " + ex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, ex)
            RunScript("ShowError('Warning','Billed medicines could not be loaded');", True)
            Rptrpatientlist.DataSource = Nothing
            Rptrpatientlist.DataBind()
        End Try
    End Sub
    ''' <summary>
    ''' With addScriptTag set, the script is deferred until the DOM is ready. The key combines the
    ''' current second with a random number so that several blocks registered in the same request
    ''' are not treated as duplicates.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub
    ''' <summary>
    ''' On the first request, date filtering is on and the range covers the last ten days. A PtNo
    ''' value in the request fixes the patient, loads their details and hides the Clear button.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            _genFun.CheckSession()
            chkDatewise.Checked = True
            txtReqFrom.Value = DateTime.Now.AddDays(-10).ToString("dd/MM/yyyy")
            txtReqTo.Value = DateTime.Now.ToString("dd/MM/yyyy")
            If Request.Item("PtNo") <> "" Then
                lblCapPatient.Visible = True
                txtPatientNo.Visible = True
                txtPatientNo.Value = Request.Item("PtNo")
                LoadPatientDetails()
                RunScript("$('#btnClear').hide();", True)
            End If
        End If
    End Sub


    ''' <summary>
    ''' When PtNo was supplied, the details were already loaded on first load, so they are only
    ''' reloaded for a number the user typed.
    ''' </summary>
    Protected Sub btnShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShow.Click
        If Request.Item("PtNo") = "" Then
            LoadPatientDetails()
        End If
        Load_BilledMedicines()
        RunScript("scrolltbl();")
    End Sub

    Private Sub LoadPatientDetails()
        Dim PatientInfo As New DataTable
        Dim strPatdetls As String = ""
        Try
            ' A blank patient number does nothing here, so details shown earlier stay visible.
            If txtPatientNo.Value.Trim.Length > 0 Then
                Dim objPatientBLL As New Cylaza.Mediware.CAS.Domain.PatientBLL
                ' The converted number is written back to the field, so the later medicine search
                ' uses the converted form.
                txtPatientNo.Value = objPatientBLL.PatientNumberConvert(txtPatientNo.Value.Trim)
                ' The number is inside a single-quoted JavaScript literal, so it is encoded for
                ' JavaScript rather than HTML.
                RunScript("$('#txtPatientID').val('" + HttpUtility.JavaScriptStringEncode(txtPatientNo.Value) + "');", False)
                PatientInfo = objPatientBLL.GetPatientById(txtPatientNo.Value)
                If PatientInfo.Rows.Count > 0 Then
                    strPatdetls = ""
                    strPatdetls += "<table width='100%' id='TblDisPatInfo' class='CommonTable  TableData ' style='padding: 1px;margin-top:0px;'>"
                    strPatdetls += "<tbody><tr>"
                    strPatdetls += "<td width='10%' bgcolor='#F5F5F5'>Patient Name</td>"
                    ' Each field that is DBNull renders as an empty cell, so the table keeps the
                    ' same layout for incomplete records.
                    If Not IsDBNull(PatientInfo.Rows(0).Item("PTC_PTNAME")) Then
                        strPatdetls += "<td width='37%'><strong>" & HttpUtility.HtmlEncode(PatientInfo.Rows(0).Item("PTC_PTNAME").ToString.ToUpper) & "</strong></td>"
                    Else
                        strPatdetls += "<td width='37%'><strong></strong></td>"
                    End If
                    strPatdetls += "<td  width='10%' bgcolor='#F5F5F5'>Gender / Age</td>"
                    ' Gender and age are shown only when both values are present; otherwise the
                    ' cell is left empty.
                    If Not IsDBNull(PatientInfo.Rows(0).Item("PTC_SEX")) And (Not IsDBNull(PatientInfo.Rows(0).Item("PtAge"))) Then
                        strPatdetls = strPatdetls + "<td><strong>" + HttpUtility.HtmlEncode(_genFun.GetGender(CStr(PatientInfo.Rows(0).Item("PTC_SEX")))) + " / " + PatientInfo.Rows(0).Item("PtAge").ToString + " </strong></td>"
                    Else
                        strPatdetls = strPatdetls + "<td><strong></strong></td>"
                    End If
                    strPatdetls = strPatdetls + "</tr>"
                    strPatdetls = strPatdetls + "<tr>"
                    strPatdetls = strPatdetls + "<td bgcolor='#F5F5F5' class='style1'>Phone No</td>"
                    If Not IsDBNull(PatientInfo.Rows(0).Item("PTC_LOPHONE")) Then
                        strPatdetls = strPatdetls + " <td><strong>" & HttpUtility.HtmlEncode(PatientInfo.Rows(0).Item("PTC_LOPHONE")) & "</strong></td>"
                    Else
                        strPatdetls = strPatdetls + " <td><strong></strong></td>"
                    End If
                    strPatdetls = strPatdetls + "<td bgcolor='#F5F5F5' class='style1'>Address</td>"
                    If Not IsDBNull(PatientInfo.Rows(0).Item("PTC_LOADD1")) Then
                        strPatdetls = strPatdetls + " <td colspan='3'><strong>" & HttpUtility.HtmlEncode(PatientInfo.Rows(0).Item("PTC_LOADD1")) & "</strong></td>"
                    Else
                        strPatdetls = strPatdetls + " <td><strong></strong></td>"
                    End If
                    strPatdetls = strPatdetls + ("</tr>")
                    strPatdetls = strPatdetls + "</tbody>"
                    strPatdetls = strPatdetls + "</table>"
                    divPatDetails.InnerHtml = strPatdetls
                    RunScript("$('#divPatDetails').show();", True)
                Else
                    RunScript("ShowError('Warning','Patient not found');", True)
                    RunScript("$('#divPatDetails').hide();", True)
                End If
            End If

        Catch ex As Exception
            ' Errors here are only logged, with no message to the user, and the medicine load that
            ' follows still runs.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                                 " , Exception: " + ex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the first-load defaults and also sets the IP/OP choice back to "B". It clears the
    ''' patient details and the result list.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtPatientNo.Value = ""
        rbtnIPOP.SelectedValue = "B"
        chkDatewise.Checked = True
        txtReqFrom.Value = DateTime.Now.AddDays(-10).ToString("dd/MM/yyyy")
        txtReqTo.Value = DateTime.Now.ToString("dd/MM/yyyy")
        divPatDetails.InnerHtml = String.Empty
        Rptrpatientlist.DataSource = Nothing
        Rptrpatientlist.DataBind()

    End Sub
End Class
