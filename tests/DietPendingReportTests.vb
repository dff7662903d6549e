Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports Npgsql
Imports Xunit

' Runs against the site that start.sh serves, each test with its own rows (keys starting with 0T).
Public Class DietPendingReportTests
    Implements IDisposable

    Const Site As String = "http://127.0.0.1:8090"
    Const Db As String = "Host=127.0.0.1;Database=ipdiet;Username=ipdiet;Password=ipdiet"

    ''' <summary>
    ''' Rows are deleted detail lines first, then bills, then admissions, and only rows whose keys
    ''' start with 0T.
    ''' </summary>
    Const Cleanup As String = "DELETE FROM canteen_detail WHERE cm_no IN (SELECT cm_no FROM canteen_master WHERE ip_no LIKE '0T%');" &
        "DELETE FROM canteen_master WHERE ip_no LIKE '0T%'; DELETE FROM ip_admission WHERE ip_no LIKE '0T%';" &
        "DELETE FROM patient WHERE ho_code LIKE '0T%'; DELETE FROM hospital WHERE ho_code LIKE '0T%';" &
        "DELETE FROM doctor WHERE doc_code LIKE '0T%'; DELETE FROM food_item WHERE fic_code LIKE '0T%';"

    Public Sub New()
        ' Cleanup runs first so that rows left by an interrupted run cannot clash with these
        ' inserts. Admission 0TIP1 gets bill 900002 on the first, bills 900001 and 900004 on the
        ' second, 0TIP2 gets only 900003, and 0TIP3 gets none.
        Sql(Cleanup &
            "INSERT INTO hospital VALUES ('0T1', 'Test Hospital', 'Ward 1', 'Main Road', 'Springfield', '12345', 3), ('0T2', 'Other Hospital', '', '', '', '', 2);" &
            "INSERT INTO patient VALUES ('0T1', '0TP1', 'john SMITH'), ('0T2', '0TP1', 'someone else');" &
            "INSERT INTO doctor VALUES ('0TD1', 'dr ANNA lee');" &
            "INSERT INTO ip_admission VALUES ('0TIP1', '0T1', '0TP1', '0TD1'), ('0TIP2', '0T1', '0TP1', '0TD1'), ('0TIP3', '0T1', '0TP1', '0TD1');" &
            "INSERT INTO food_item VALUES ('0TF1', 'Idli'), ('0TF2', 'Tea'), ('0TF3', 'Rice'), ('0TF4', 'Coffee'), ('0TF5', 'Milk <200ml>');" &
            "INSERT INTO canteen_master VALUES (900001, '0TIP1', '2026-12-02', 80), (900002, '0TIP1', '2026-12-01', 120.5), (900003, '0TIP2', '2026-12-01', 9), (900004, '0TIP1', '2026-12-02', 15);" &
            "INSERT INTO canteen_detail (cm_no, fic_code, cdn_qty) VALUES (900001, '0TF3', 1.5), (900002, '0TF1', 2), (900002, '0TF2', 1), (900003, '0TF4', 1), (900004, '0TF5', 1);")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes and disposes one instance per test, so each test's rows are removed after
        ' it.
        Sql(Cleanup)
    End Sub

    Private Shared Sub Sql(ByVal text As String)
        Using con As New NpgsqlConnection(Db)
            con.Open()
            Using cmd As New NpgsqlCommand(text, con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function Report(ByVal ipNo As String, ByVal signIn As Boolean) As String
        ' The client's own cookie container carries the session cookie from sign-in to the report
        ' request, so each call starts a fresh session.
        Using client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
            If signIn Then
                client.GetAsync(Site & "/SignIn.aspx?hocode=0T1&UserName=nurse1&CounterName=diet%20counter").Result.EnsureSuccessStatusCode()
            End If
            Dim response As HttpResponseMessage = client.GetAsync(Site & "/IP/dietPendingReport.aspx?IpNo=" & ipNo).Result
            ' A failed report is still expected with status OK, because the failure is written
            ' into the page.
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Return response.Content.ReadAsStringAsync().Result
        End Using
    End Function

    Private Shared Function Item(ByVal number As Integer, ByVal description As String, ByVal quantity As String) As String
        ' The leading quote and bracket close the serial cell's attribute, and the description is
        ' inserted as regex text.
        Return "'>" & number & "</td>\s*<td[^>]*>" & description & "</td>\s*<td[^>]*>" & quantity & "</td>"
    End Function

    <Fact>
    Public Sub ReportListsTheAdmissionsBillsByDateWithTotals()
        Dim page As String = Report("0TIP1", True)
        Assert.Contains("Test Hospital", page)
        Assert.Contains("Ward 1,Main Road,Springfield,12345", page)
        ' The stored lowercase and uppercase names are expected back in title case.
        Assert.Contains("John Smith", page)
        Assert.Contains("Dr Anna Lee", page)
        ' The patient with the same number in hospital 0T2 must not show, because the session's
        ' hocode is 0T1.
        Assert.DoesNotContain("Someone Else", page)
        ' Bill 900002 dated the first comes first, with a total of 120.5 shown to the hospital's
        ' three decimals. Bills 900001 and 900004 follow in bill no order and total 80 + 15 =
        ' 95.000. The grand total is 215.500. Serial numbers run 1 to 4 across bills, and the item
        ' name must be HTML-encoded.
        Assert.Matches("Bill No : 900002</td>[\s\S]*" & Item(1, "Idli", "2") & "[\s\S]*" & Item(2, "Tea", "1") &
                       "[\s\S]*>120.500</td>[\s\S]*Bill No : 900001</td>[\s\S]*" & Item(3, "Rice", "1.5") &
                       "[\s\S]*Bill No : 900004</td>[\s\S]*" & Item(4, "Milk &lt;200ml&gt;", "1") &
                       "[\s\S]*>95.000</td>[\s\S]*Total Amount[\s\S]*>215.500</td>", page)
        Assert.Matches("Bill Date : [0-9/.-]+</td>", page)
        ' Coffee is only on bill 900003, which belongs to 0TIP2.
        Assert.DoesNotContain("Coffee", page)
        Assert.Contains("nurse1", page)
        Assert.Contains("Diet Counter", page)
    End Sub

    <Fact>
    Public Sub AdmissionWithoutBillsGivesAnEmptyReportArea()
        Dim page As String = Report("0TIP3", True)
        ' With no bills, the print area is rendered but left empty.
        Assert.Matches("<div id=""PrintAreaDiv"" style=""display:block"">\s*</div>", page)
    End Sub

    <Fact>
    Public Sub FailureWithoutSignInIsLoggedAndShown()
        ' The path assumes the site serves from src, four folders above the test output.
        Dim log As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "Log", "ErrorLog.txt")
        ' Only text appended during this test is checked, and the starting length is zero when the
        ' log is new.
        Dim before As Long = If(File.Exists(log), New FileInfo(log).Length, 0)
        Dim page As String = Report("0TIP1", False)
        Assert.Matches("<div id=""PrintAreaDiv"" style=""display:block"">The report could not be prepared.</div>", page)
        Dim added As String = File.ReadAllText(log).Substring(CInt(before))
        Assert.Contains("Method : PrintDietReport", added)
        Assert.Contains("/IP/dietPendingReport.aspx?IpNo=0TIP1", added)
    End Sub
End Class
