Namespace Cylaza.Sysatro.CAS.Core
    ' One hospital: its name, its address lines and the number of decimals its amounts show with.
    Public Class HospitalDto
        Public Property HospitalName As String
        Public Property HospitalAddress1 As String
        Public Property HospitalAddress2 As String
        Public Property HospitalAddress3 As String
        Public Property HospitalAddress4 As String
        Public Property HospitalDecimal As Integer
    End Class
End Namespace
