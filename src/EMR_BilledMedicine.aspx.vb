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

    Private Sub Load_BilledMedicines()
        Dim objPT As New Cylaza.Mediware.CAS.Domain.IPPrescriptionBLL
        Dim dtPatientDetls As DataTable = New DataTable
        Try
            Dim D2 As Date
            Dim Dold As Date = New Date()
            Dold = Nothing
            Dim oldMO As String = ""
            Dim [cdate] As Date

            Dim ReqFromDate As Date
            Dim ReqToDate As Date

            If chkDatewise.Checked Then
                _genFun.ConvertToDate(txtReqFrom.Value, ReqFromDate, "dd/MM/yyyy")
                _genFun.ConvertToDate(txtReqTo.Value, ReqToDate, "dd/MM/yyyy")
                If CDate(ReqToDate) < CDate(ReqFromDate) Then
                    RunScript("ShowError('Warning','To date must be greater than from date')")
                    RunScript("scrolltbl();", True)
                    Exit Sub
                End If
            End If

            If txtPatientNo.Value = "" Then
                RunScript("ShowError('Warning','Enter Patient Number')")
                RunScript("scrolltbl();", True)
                Exit Sub
            End If

            dtPatientDetls = objPT.GetBilledMedicines(ReqFromDate, ReqToDate, txtPatientNo.Value, rbtnIPOP.SelectedValue)

            If dtPatientDetls IsNot Nothing AndAlso dtPatientDetls.Rows.Count > 0 Then
                Dim dtOP As DataTable = dtPatientDetls.Copy

                Dim sno As Integer = 0
                For Each drOP As DataRow In dtPatientDetls.Rows
                    Dim myDate As String = CDate(drOP("BMD_DATE")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    Dim curMO As String = CStr(drOP("DO_CODE"))
                    _genFun.ConvertToDate(myDate, [cdate], "dd/MM/yyyy")


                    If DateTime.Compare(Dold, [cdate]) = 0 And oldMO = curMO Then

                    Else
                        Dim Row As DataRow
                        Row = dtOP.NewRow()
                        Row("slno") = 0
                        Row("BMD_DATE") = drOP("BMD_DATE")
                        Row("BMC_SLNO") = "NEW"
                        Row("DO_CODE") = drOP("DO_CODE")
                        Row("BMC_IPOP") = ""
                        Row("DOC_NAME") = drOP("DOC_NAME")
                        Row("ITC_DESC") = ""
                        Row("CMC_DESC") = ""
                        Row("BDN_QTY") = 99999
                        dtOP.Rows.Add(Row)

                    End If
                    D2 = [cdate]
                    Dold = D2
                    oldMO = curMO
                    sno += 1
                Next

                Rptrpatientlist.DataSource = dtOP.Select("", "BMD_DATE desc,BDN_QTY desc")
                Rptrpatientlist.DataBind()
            Else
                RunScript("ShowError('Warning','Bills not found');", True)
                Rptrpatientlist.DataSource = Nothing
                Rptrpatientlist.DataBind()
            End If
            RunScript("scrolltbl();", True)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                             " , Exception: " + ex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, ex)
            RunScript("ShowError('Warning','Billed medicines could not be loaded');", True)
            Rptrpatientlist.DataSource = Nothing
            Rptrpatientlist.DataBind()
        End Try
    End Sub
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim oGF As New GenFunction
            oGF.CheckSession()
            chkDatewise.Checked = True
            txtReqFrom.Value = DateTime.Now.AddDays(-10).ToString("dd/MM/yyyy")
            txtReqTo.Value = DateTime.Now.ToString("dd/MM/yyyy")
            If Request.Item("PtNo") <> "" Then
                lblCapPatient.Visible = True
                txtPatientNo.Visible = True
                txtPatientNo.Value = Request.Item("PtNo").ToString
                LoadPatientDetails()
                RunScript("$('#btnClear').hide();", True)
            End If
        End If
    End Sub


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
            If txtPatientNo.Value.Trim.Length > 0 Then
                Dim objPatDAL As New Cylaza.Mediware.CAS.Domain.PatientBLL
                txtPatientNo.Value = objPatDAL.PatientNumberConvert(txtPatientNo.Value.Trim)
                RunScript("$('#txtPatientID').val('" + HttpUtility.JavaScriptStringEncode(txtPatientNo.Value) + "');", False)
                PatientInfo = objPatDAL.GetPatientById(txtPatientNo.Value)
                If PatientInfo.Rows.Count > 0 Then
                    strPatdetls = ""
                    strPatdetls += "<table width='100%' id='TblDisPatInfo' class='CommonTable  TableData ' style='padding: 1px;margin-top:0px;'>"
                    strPatdetls += "<tbody><tr>"
                    strPatdetls += "<td width='10%' bgcolor='#F5F5F5'>Patient Name</td>"
                    If Not IsDBNull(PatientInfo.Rows(0).Item("PTC_PTNAME")) Then
                        strPatdetls += "<td width='37%'><strong>" & HttpUtility.HtmlEncode(PatientInfo.Rows(0).Item("PTC_PTNAME").ToString.ToUpper) & "</strong></td>"
                    Else
                        strPatdetls += "<td width='37%'><strong></strong></td>"
                    End If
                    strPatdetls += "<td  width='10%' bgcolor='#F5F5F5'>Gender / Age</td>"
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
                    divPatDetails.InnerHtml = strPatdetls.ToString
                    RunScript("$('#divPatDetails').show();", True)
                Else
                    RunScript("ShowError('Warning','Patient not found');", True)
                    RunScript("$('#divPatDetails').hide();", True)
                End If
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + _
                                 " , Exception: " + ex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub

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
