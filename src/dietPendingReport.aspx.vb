Imports Cylaza.Sysatro.CAS
Imports Cylaza.Sysatro.CAS.Core
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.Text

''' <summary>
''' Fills the print-preview page with a diet bill report for the IpNo in the request. The report is
''' built from an HTML template file, the hospital record and the canteen bill rows.
''' </summary>
Public Class IP_dietPendingReport
    Inherits System.Web.UI.Page

    Protected WithEvents spTitle As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents PrintAreaDiv As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Number of decimal places used for every amount. It is read from the hospital record on each
    ''' load and converted to Int32 for FormatNumber.
    ''' </summary>
    Dim decimalCount As Decimal
    Private _genfun As New GenFunction


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objhosit As New HospitalDto
        Dim objHospitalbll As New Domain.HospitalBLL()
        Dim criteria As New Cylaza.Sysatro.CAS.Core.Criteria()
        ' The first record returned for an empty Criteria is taken as the hospital, so at least
        ' one record must exist. This call runs outside any Try.
        objhosit = objHospitalbll.Retrieve(criteria)(0)
        decimalCount = Convert.ToDecimal(objhosit.HospitalDecimal)
        PrintDietReport()

    End Sub

    Public Function PrintDietReport()
        Dim dtcnbillview As New DataTable
        Dim reportHtml As String = ""
        Dim iCount As Integer = 0

        Dim objipAdmissionBLL As New Domain.IPAdmissionBLL

        Dim reportSource As StringBuilder = New StringBuilder()
        reportSource.Append("")

        Dim objhosit As New HospitalDto
        Dim objHospitalbll As New Domain.HospitalBLL()
        Dim criteria As New Cylaza.Sysatro.CAS.Core.Criteria()
        ' The hospital record is read again here to supply the name and address placeholders.
        objhosit = objHospitalbll.Retrieve(criteria)(0)

        Try
            spTitle.InnerText = ""

            ' The template is read from the Html folder under the application's physical root. If
            ' the file is missing, OpenText throws and the Catch block shows the error message.
            Dim strPath As String = Server.MapPath("~") & "\Html\"

            Dim f As New FileInfo(strPath & "DietPendingReport.htm")
            Dim s As StreamReader
            s = f.OpenText()
            ' Entities in the template are decoded before the placeholders are replaced, so the
            ' template text is used as markup.
            reportHtml = Server.HtmlDecode(s.ReadToEnd())
            s.Close()

            ' The bill rows supply every value used below: PT_NO and doc_name from the first row,
            ' and CM_NO, CMD_DATE, CMN_GROSS, FIC_DESC and CDN_QTY for each item.
            dtcnbillview = objipAdmissionBLL.ipCanteenBillDetails(Request("IpNo"))
            Dim dtadmitted As DataTable
            ' When there are no rows, nothing is replaced or assigned, so the report area stays
            ' empty.
            If dtcnbillview.Rows.Count > 0 Then
                ' Session("hocode") must be set, otherwise ToString throws and the Catch block
                ' shows the error message.
                dtadmitted = objipAdmissionBLL.GetPatientInfo(dtcnbillview.Rows(0)("PT_NO").ToString(), Session("hocode").ToString())
                reportHtml = reportHtml.Replace("[Hospital Name]", objhosit.HospitalName.ToString())
                ' The four address lines are joined with commas, so empty lines leave adjacent
                ' commas. For example, lines "A", "B", "" and "" give "A,B,,".
                reportHtml = reportHtml.Replace("[HospitalAddress]", objhosit.HospitalAddress1.ToString() + "," _
                                              + objhosit.HospitalAddress2.ToString() + "," _
                                              + objhosit.HospitalAddress3.ToString() + "," _
                                              + objhosit.HospitalAddress4.ToString())
                reportHtml = reportHtml.Replace("[Patient Id]", Server.HtmlEncode(dtcnbillview.Rows(0)("PT_NO").ToString()))
                reportHtml = reportHtml.Replace("[PatientName]", Server.HtmlEncode(StrConv(dtadmitted.Rows(0)("ptc_ptname").ToString(), VbStrConv.ProperCase)))
                reportHtml = reportHtml.Replace("[Doctor]", Server.HtmlEncode(StrConv(dtcnbillview.Rows(0)("doc_name").ToString(), VbStrConv.ProperCase)))
                reportSource.AppendLine("        <table id='tblproList' style='width:100%;'>")
                reportSource.AppendLine("    <thead>")
                reportSource.AppendLine("      <tr style='background-color :#4FCDFF ;height:5px;' >")
                reportSource.AppendLine("        <th align='left' style='width:5%;color:white;'>Sl#</th>")
                reportSource.AppendLine("        <th  align='left' style='width:15%;color:white;'>Item Description</th>")
                reportSource.AppendLine("        <th  align='left' style='width:25%;color:white;'>Quantity</th>")
                reportSource.AppendLine("        <th  align='left' style='width:25%;color:white;'>Bill Total</th>")
                reportSource.AppendLine("      </tr>")
                reportSource.AppendLine("     </thead>")
                reportSource.AppendLine("     <tbody >")
                Dim vwSCBiledetail As New DataView(dtcnbillview)
                ' One table holds the distinct dates and the next holds the distinct bill and date
                ' pairs. The loops below group item rows by date, then by bill.
                Dim dtSCBiledate As DataTable = vwSCBiledetail.ToTable(True, New String() {"CMD_DATE"})
                Dim dtSCBiledatedetail As DataTable = vwSCBiledetail.ToTable(True, New String() {"CM_NO", "CMD_DATE"})
                vwSCBiledetail.Sort = "CMD_DATE,CM_NO"
                Dim iscount As Integer = 0
                Dim itemtotal As Decimal = 0
                Dim grandTotal As Double = 0.0
                For Each rowSalesDate As DataRow In dtSCBiledate.Select
                    ' Each filter compares against the value's string form inside quotes.
                    For Each rowSalesno As DataRow In dtSCBiledatedetail.Select("[CMD_DATE]='" & rowSalesDate("CMD_DATE") & "'")
                        For Each rowSalesdetail As DataRow In dtcnbillview.Select("[CM_NO]='" & rowSalesno("CM_NO") & "' AND [CMD_DATE]='" & rowSalesDate("CMD_DATE") & "'")
                            ' iscount marks the first item of a bill. That item writes the bill
                            ' header and adds CMN_GROSS to itemtotal once per bill. For example, a
                            ' bill with three items that each carry CMN_GROSS 150 adds 150, not
                            ' 450.
                            If iscount = 0 Then
                                reportSource.AppendLine("<tr style='background-color:#DCDCDC;width:100%;font-weight: 800;'> ")
                                reportSource.AppendLine("<td style='width:10%;text-align:left;'>Bill No : " & rowSalesdetail("CM_NO") & "</td>")
                                reportSource.AppendLine("<td style='width:5%;'>&nbsp;</td>")
                                reportSource.AppendLine("<td style='width:80%;text-align:left;' colspan='3' class='billdateclass'>Bill Date : " & rowSalesdetail("CMD_DATE") & "</td>")
                                reportSource.AppendLine("</tr>")
                                iscount = 1
                                itemtotal = itemtotal + Convert.ToDecimal(rowSalesdetail("CMN_GROSS"))
                            End If
                            ' The serial number runs across the whole report and is never reset
                            ' per bill or date.
                            iCount = iCount + 1
                            reportSource.AppendLine("<tr>")
                            reportSource.AppendLine("<td style='width:5%;text-align:left;'>" & iCount & "</td>")
                            reportSource.AppendLine("<td style='width:45%;text-align:left;'>" & Server.HtmlEncode(rowSalesdetail("FIC_DESC").ToString()) & "</td>")
                            reportSource.AppendLine("<td style='width:25%;text-align:left;'>" & rowSalesdetail("CDN_QTY") & "</td>")
                            ' The Bill Total cell stays blank on item rows; amounts appear only in
                            ' the subtotal rows.
                            reportSource.AppendLine("<td style='width:25%;text-align:left;'></td>")
                            reportSource.AppendLine("</tr>")
                        Next
                        ' Resetting the flag makes the next bill write its own header and add its
                        ' gross.
                        iscount = 0
                    Next
                    ' Adds a subtotal row per date. For example, bills of 150 and 80 on one date
                    ' give 230, shown as "230.00" when decimalCount is 2.
                    reportSource.AppendLine("<tr style='background-color:rgba(220, 220, 220, 0.68);width:100%;font-weight: 800;'> ")
                    reportSource.AppendLine("<td style='width:90%;text-align:left;' colspan='3'></td>")
                    reportSource.AppendLine("<td style='width:100%;text-align:left;' colspan='1'>" + FormatNumber(itemtotal, Convert.ToInt32(decimalCount)) + "</td>")
                    reportSource.AppendLine("</tr>")
                    reportSource.AppendLine("<tr style='width:100%;'><td style='width:100%;text-align:left;height:1px;background-color: #989898;' colspan='4'></td></tr>")
                    ' The Decimal subtotal is widened to Double for the grand total, and itemtotal
                    ' is cleared for the next date.
                    grandTotal = grandTotal + itemtotal
                    itemtotal = 0
                Next
                reportSource.AppendLine("<tr style='width:100%;'><td style='width:100%;text-align:left;height:1px;background-color: #989898;' colspan='4'></td></tr>")
                reportSource.AppendLine("<tr style='width:100%;font-weight: 800;'> ")
                reportSource.AppendLine("<td style='width:90%;text-align:right;' colspan='3'><label style='margin-right:5%;'>Total Amount</label></td>")
                reportSource.AppendLine("<td style='width:100%;text-align:left;' colspan='1'>" + FormatNumber(grandTotal, Convert.ToInt32(decimalCount)) + "</td>")
                reportSource.AppendLine("</tr>")
                reportSource.AppendLine("<tr style='width:100%;'><td style='width:100%;text-align:left;height:2px;background-color: #989898;' colspan='4'></td></tr>")


                reportSource.AppendLine("        </tbody></table>")
                ' The finished table replaces every "[item List]" occurrence in the template.
                reportHtml = reportHtml.Replace("[item List]", reportSource.ToString())
                reportHtml = reportHtml.Replace("[PrintDate]", DateTime.Today)
                ' UserName and CounterName must be in the session or ToString throws. UserName
                ' fills both [UserName] and [user].
                reportHtml = reportHtml.Replace("[UserName]", Session("UserName").ToString())
                reportHtml = reportHtml.Replace("[counter]", StrConv(Session("CounterName").ToString(), VbStrConv.ProperCase))
                reportHtml = reportHtml.Replace("[user]", Session("UserName").ToString())
                ' InnerHtml is used so the template and table render as markup rather than as
                ' text.
                PrintAreaDiv.InnerHtml = reportHtml
            End If

        Catch ex As Exception
            ' The log entry records the method name, the exception message and the raw request
            ' URL.
            _genfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' InnerText encodes the message, and it replaces any partial report.
            PrintAreaDiv.InnerText = "The report could not be prepared."
        End Try

    End Function

End Class
