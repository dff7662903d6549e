Namespace Cylaza.Sysatro.CAS.Domain
    Public Class HospitalBLL
        ' The hospitals' rows in code order.
        Public Function Retrieve(ByVal criteria As Core.Criteria) As List(Of Core.HospitalDto)
            Dim hospitals As New List(Of Core.HospitalDto)
            ' Every row of the hospital table is read in one query, so the list holds one entry
            ' per hospital and is empty when the table is.
            For Each row As DataRow In GetDataTable("SELECT * FROM hospital ORDER BY ho_code").Rows
                ' Text columns pass through ToString, so a null address becomes an empty string,
                ' but ho_decimal passes through CInt, so a null there throws.
                hospitals.Add(New Core.HospitalDto With {
                    .HospitalName = row("ho_name").ToString(),
                    .HospitalAddress1 = row("ho_address1").ToString(),
                    .HospitalAddress2 = row("ho_address2").ToString(),
                    .HospitalAddress3 = row("ho_address3").ToString(),
                    .HospitalAddress4 = row("ho_address4").ToString(),
                    .HospitalDecimal = CInt(row("ho_decimal"))})
            Next
            Return hospitals
        End Function
    End Class
End Namespace
