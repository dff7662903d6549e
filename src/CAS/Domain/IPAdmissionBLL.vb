Namespace Cylaza.Sysatro.CAS.Domain
    Public Class IPAdmissionBLL
        ' The admission's diet bill lines with its patient and doctor, in bill date and bill no order.
        Public Function ipCanteenBillDetails(ByVal ipNo As String) As DataTable
            Return GetDataTable("SELECT a.pt_no, d.doc_name, m.cm_no, m.cmd_date, f.fic_desc, c.cdn_qty, m.cmn_gross" &
                " FROM ip_admission a JOIN doctor d ON d.doc_code = a.doc_code" &
                " JOIN canteen_master m ON m.ip_no = a.ip_no JOIN canteen_detail c ON c.cm_no = m.cm_no" &
                " JOIN food_item f ON f.fic_code = c.fic_code" &
                " WHERE a.ip_no = @p0 ORDER BY m.cmd_date, m.cm_no, c.cdn_id", ipNo)
        End Function

        ' The patient's row in the hospital.
        Public Function GetPatientInfo(ByVal ptNo As String, ByVal hoCode As String) As DataTable
            Return GetDataTable("SELECT * FROM patient WHERE pt_no = @p0 AND ho_code = @p1", ptNo, hoCode)
        End Function
    End Class
End Namespace
