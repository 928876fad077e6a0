''' <summary>
''' These tests drive the billed-medicines page end to end through one shared Site. Each test opens
''' a fresh Browser, which passes sign-in and then posts the form back with some fields changed. The
''' checks look at the returned HTML, the form values and the list rows as flat text. Expected
''' values follow Site's seeded rows: patient A has an OP bill from Mehta and a later IP bill from
''' Iyer, B has no bills, and C has one undated bill. Dates are typed as dd/MM/yyyy.
''' </summary>
Public Class BilledMedicineTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' xUnit builds one Site for the whole class and disposes it after the last test, so all tests
    ''' share the server and the seeded rows.
    ''' </summary>
    Private ReadOnly _site As Site

    Public Sub New(ByVal site As Site)
        _site = site
    End Sub

    ''' <summary>
    ''' Today shifted by offset days, in the page's dd/MM/yyyy form; Day(-10) and Day(0) are the
    ''' default filter bounds.
    ''' </summary>
    Private Shared Function Day(ByVal offset As Integer) As String
        Return Date.Today.AddDays(offset).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub Open_PassesSignInAndShowsFilterBarWithDefaults()
        Dim page As Browser = _site.Open("")
        ' Visited(0) is the page itself and Visited(1) the sign-in redirect, with the path
        ' URL-encoded as %2f. Login then sends the browser back to the page.
        Assert.Contains("/Login.aspx?ReturnUrl=%2fEMR%2fBilledMedicine.aspx", page.Visited(1))
        Assert.EndsWith("/EMR/BilledMedicine.aspx", page.Url)
        Dim fields As Dictionary(Of String, String) = page.Values()
        Assert.Equal("on", fields("chkDatewise"))
        Assert.Equal(Day(-10), fields("txtReqFrom"))
        Assert.Equal(Day(0), fields("txtReqTo"))
        Assert.Matches("var PtNo = '';[\s\S]*function ShowError\(title, message\)[\s\S]*function scrolltbl\(\)[\s\S]*#btnwindowClose[\s\S]*</script>\s*<title>", page.Html)
        Assert.Matches("class=""PageHeading"">Billed Medicines</div>\s*<input type=""hidden"" id=""txtPatientID""[^>]*>\s*<div id=""UpdatePanel2"">\s*<div class=""divFilter"">\s*<table[^>]*>\s*<tbody>\s*<tr>\s*<td id=""tdCapPatientNo""", page.Html)
        Assert.Matches("id=""chkDatewise"" type=""checkbox"" checked=""checked"" />\s*<label for=""chkDatewise"">Datewise</label>\s*</td>\s*<td[^>]*>\s*<label id=""lbldate""", page.Html)
    End Sub

    <Fact>
    Public Sub Show_ListsDetailsAndMedicinesGroupedByDateAndDoctor()
        Dim page As Browser = _site.Open("")
        ' The number is typed in lower case, and the page shows it back as stored, in upper case.
        page.Post("btnShow", "txtPatientNo", _site.Prefix.ToLower() & "a", "txtReqFrom", "05/03/2026", "txtReqTo", "09/03/2026")
        Assert.Equal(_site.Prefix & "A", page.Values()("txtPatientNo"))
        ' Age 29 follows from Site's birth date, which is one day short of thirty years. The
        ' stored name is expected upper-cased, and F is expected to show as Female.
        Assert.Contains("<strong>ASHA RAO</strong></td><td  width='10%' bgcolor='#F5F5F5'>Gender / Age</td><td><strong>Female / 29 </strong>", page.Html)
        Assert.Contains("<td colspan='3'><strong>12 Lake Road &lt;Gate 2&gt;</strong>", page.Html)
        Assert.Contains("$('#divPatDetails').show();", page.Html)
        Assert.Matches("<div id=""divMedicineList"" class=""divList"">\s*<table[^>]*>\s*<thead>\s*<tr class=""RwHead"">(\s*<th[^>]*>[^<]*</th>){8}\s*</tr>\s*</thead>\s*<tbody>\s*<tr class=""RwData"">", page.Html)
        ' The later date's group comes first. Within Mehta's group, Paracetamol 10 is slno 1 ahead
        ' of Cough syrup 1, because larger quantities are numbered first.
        Assert.Equal({"09/03/2026 Dr.Iyer", "1 IP Tablet Amoxicillin 21",
                      "05/03/2026 Dr.Mehta", "1 OP Tablet Paracetamol 500 10", "2 OP Syrup Cough syrup 1"}, page.Rows())
        Assert.Matches("</tbody> </table>\s*</div>\s*<div class=""divButtons"">\s*<input name=""btnSave1""", page.Html)
    End Sub

    <Fact>
    Public Sub Show_FiltersByIpOpAndDates()
        Dim page As Browser = _site.Open("")
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "A", "rbtnIPOP", "IP", "txtReqFrom", "01/03/2026", "txtReqTo", "31/03/2026")
        Assert.Equal({"09/03/2026 Dr.Iyer", "1 IP Tablet Amoxicillin 21"}, page.Rows())
        ' Post starts from the current form, so only IP/OP changes here; the patient and dates
        ' carry over.
        page.Post("btnShow", "rbtnIPOP", "OP")
        Assert.Equal({"05/03/2026 Dr.Mehta", "1 OP Tablet Paracetamol 500 10", "2 OP Syrup Cough syrup 1"}, page.Rows())
        ' Moving the from date past Mehta's bill leaves only Iyer's.
        page.Post("btnShow", "rbtnIPOP", "B", "txtReqFrom", "06/03/2026", "txtReqTo", "09/03/2026")
        Assert.Equal({"09/03/2026 Dr.Iyer", "1 IP Tablet Amoxicillin 21"}, page.Rows())
        ' With Datewise left out, as when it is unchecked, the dates are ignored. All five rows
        ' then appear despite the 2020 range: two headers and three medicines.
        page.Post("btnShow", "chkDatewise", Nothing, "txtReqFrom", "01/01/2020", "txtReqTo", "02/01/2020")
        Assert.Equal(5, page.Rows().Length)
    End Sub

    <Fact>
    Public Sub Show_WarnsOfMissingNumberBadDatesMissingBillsAndUnknownPatient()
        Dim page As Browser = _site.Open("")
        page.Post("btnShow")
        Assert.Contains("ShowError('Warning','Enter Patient Number')", page.Html)
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "A", "txtReqFrom", "10/03/2026", "txtReqTo", "09/03/2026")
        Assert.Contains("ShowError('Warning','To date must be greater than from date')", page.Html)
        Assert.Empty(page.Rows())
        ' B exists but has no bills, so the details still show along with the bills warning.
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "B", "txtReqFrom", "01/03/2026")
        Assert.Contains("<strong>RAVI NAIR</strong>", page.Html)
        Assert.Contains("ShowError('Warning','Bills not found');", page.Html)
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "X")
        Assert.Contains("ShowError('Warning','Patient not found');", page.Html)
    End Sub

    <Fact>
    Public Sub Show_LogsAFaultInsideItsTryBlock()
        Dim page As Browser = _site.Open("")
        ' Only the text this test adds is checked, since the log may already hold entries or may
        ' not exist yet.
        Dim before As Long = If(File.Exists(_site.LogFile), New FileInfo(_site.LogFile).Length, 0)
        ' Patient C's only bill has no date. With Datewise off, no date bound excludes that bill,
        ' and the page logs the resulting fault.
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "C", "chkDatewise", Nothing)
        Dim added As String = File.ReadAllText(_site.LogFile).Substring(CInt(before))
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d Method : Load_BilledMedicines , Exception: .* Exception Path : /EMR/BilledMedicine.aspx", added)
    End Sub

    <Fact>
    Public Sub OpenWithPtNo_FillsNumberShowsDetailsAndHidesClear()
        ' A PtNo in the query fills the number, the hidden txtPatientID and the details without a
        ' postback, and it hides Clear.
        Dim page As Browser = _site.Open("?PtNo=" & _site.Prefix.ToLower() & "a")
        Assert.EndsWith("/EMR/BilledMedicine.aspx?PtNo=" & _site.Prefix.ToLower() & "a", page.Url)
        Assert.Equal(_site.Prefix & "A", page.Values()("txtPatientNo"))
        Assert.Contains("<strong>ASHA RAO</strong>", page.Html)
        Assert.Contains("$('#txtPatientID').val('" & _site.Prefix & "A');", page.Html)
        Assert.Contains("$(document).ready(function() {   $('#btnClear').hide();});", page.Html)
    End Sub

    <Fact>
    Public Sub Clear_ResetsFieldsAndEmptiesDetailsAndList()
        Dim page As Browser = _site.Open("")
        ' Non-default IP/OP, Datewise and dates make each reset below visible.
        page.Post("btnShow", "txtPatientNo", _site.Prefix & "A", "rbtnIPOP", "IP", "chkDatewise", Nothing, "txtReqFrom", "01/03/2026")
        Assert.NotEmpty(page.Rows())
        page.Post("btnClear")
        Dim fields As Dictionary(Of String, String) = page.Values()
        Assert.Equal("", fields("txtPatientNo"))
        Assert.Equal("B", fields("rbtnIPOP"))
        Assert.Equal("on", fields("chkDatewise"))
        Assert.Equal(Day(-10), fields("txtReqFrom"))
        Assert.Equal(Day(0), fields("txtReqTo"))
        Assert.DoesNotContain("TblDisPatInfo", page.Html)
        Assert.DoesNotContain("RwData", page.Html)
    End Sub
End Class
