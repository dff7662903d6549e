Namespace Cylaza.Sysatro.CAS.Core
    ' The filter handed to a BLL's Retrieve; the report's callers set none.
    Public Class Criteria
    End Class
End Namespace
