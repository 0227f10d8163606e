Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

' One test renames the database routine: no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Requests theatredisplay.aspx as served by start.sh. The rows of the test hospital TST are laid
''' anew for each test; the sample data of db/schema.sql is only read.
''' </summary>
Public Class TheatreDisplayTests
    ''' <summary>
    ''' The path climbs from the test output folder to src/Web.config, so the tests use the same
    ''' "CAS" connection string and "LogFile" path as the site.
    ''' </summary>
    Shared ReadOnly Config As XElement = XElement.Load(Path.Combine(AppContext.BaseDirectory, "../../../../src/Web.config"))
    ''' <summary>
    ''' The client is shared by all tests, and every request goes to the local server that start.sh
    ''' runs.
    ''' </summary>
    Shared ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this reset runs before every test and undoes
    ''' the status changes and deletions made by earlier tests.
    ''' </summary>
    Public Sub New()
        ' The deletes come first, so a rerun can insert the same keys again. @p2 holds a name with
        ' <, > and &, which tests HTML encoding. Ann gets a null short-name flag and status W. Bob
        ' gets flag Y and status T.
        Sql("DELETE FROM theatrebooking WHERE tbd_thcode = @p0; DELETE FROM theatre WHERE thc_code = @p0;
             DELETE FROM patient WHERE pt_no IN (@p1, @p3);
             INSERT INTO theatre VALUES (@p0, 'TST', 'Test Theatre');
             INSERT INTO patient VALUES (@p1, @p2, 'A. L.'), (@p3, 'Bob Stone', 'B. S.');
             INSERT INTO theatrebooking (tbd_ptno, tbd_thcode, tbd_status, tbc_shtname, tbd_edddate)
             VALUES (@p1, @p0, 'W', NULL, '09:00'), (@p3, @p0, 'T', 'Y', '10:00')",
            "TT1", "T1", "Ann <Lee> & Co", "T2")
    End Sub

    Shared Sub Sql(command As String, ParamArray values() As Object)
        ' This reads the same "CAS" entry that Database.Query uses, but from the XML, because the
        ' test process has no WebConfigurationManager.
        Dim connectionString = Config...<add>.First(Function(e) e.@name = "CAS").@connectionString
        Using con As New NpgsqlConnection(connectionString), cmd As New NpgsqlCommand(command, con)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Shared Function Page(Optional query As String = "") As String
        ' .Result waits for the response. The query string is appended as it is, so the caller
        ' must include the leading "?".
        Return Client.GetStringAsync("theatredisplay.aspx" & query).Result
    End Function

    ''' <summary>The table that fillGrid built, or "" when there is none.</summary>
    Shared Function List(html As String) As String
        ' Without Singleline, . does not cross a newline, so the table must be on one line to
        ' match. A failed match gives "".
        Return Regex.Match(html, "<table id='tblThDisplay'.*?</table>").Value
    End Function

    <Fact>
    Public Sub ListsTheSampleBookingsOfTheHospitalInSettings()
        Dim html = Page()
        Dim table = List(html)
        ' The script to hide infodiv comes inside the ready wrapper that RunScript adds when
        ' waitForReady is True.
        Assert.Contains("$(function(){$('#infodiv').hide();});", html)
        For Each name In {"Mary Jones", "John Smith", "A. B.", "Peter Green", "Sara White"}
            Assert.Contains(name, table)
        Next
        Assert.DoesNotContain("Test Theatre", table)
    End Sub

    <Fact>
    Public Sub ThCodeNarrowsTheListAndAnEmptyOneMeansAll()
        Dim table = List(Page("?ThCode=TH2"))
        Assert.Contains("Peter Green", table)
        Assert.DoesNotContain("Theatre 1", table)
        ' An empty ThCode must give the same table as leaving the parameter out.
        Assert.Equal(List(Page()), List(Page("?ThCode=")))
    End Sub

    <Fact>
    Public Sub HoCodeReplacesTheSettingAndAnUnknownOrEmptyOneLeavesInfodiv()
        Dim table = List(Page("?HoCode=TST"))
        Assert.Contains("Test Theatre", table)
        Assert.DoesNotContain("Mary Jones", table)
        For Each query In {"?HoCode=XYZ", "?HoCode="}
            Dim html = Page(query)
            Assert.Equal("", List(html))
            Assert.Contains("<div id=""infodiv"">No patients in theatre.</div>", html)
            Assert.DoesNotContain("$('#infodiv').hide();", html)
        Next
    End Sub

    <Fact>
    Public Sub RowsShowShortNamesStatusClassesAndEncodedNames()
        ' Ann's short-name flag is null: her full name shows.
        Dim table = List(Page("?HoCode=TST"))
        ' Bob's flag is Y, so only his short name may appear.
        Assert.Contains(">B. S.<", table)
        Assert.DoesNotContain("Bob Stone", table)
        Assert.Contains(">Ann &lt;Lee&gt; &amp; Co<", table)
        Assert.Contains("class='THpdetl ClsWaiting'>Waiting<", table)
    End Sub

    <Fact>
    Public Sub RefreshPostsBackAsyncAndShowsTheNewStatus()
        Dim html = Page("?HoCode=TST")
        Assert.DoesNotContain("ClsRecovery", html)
        ' The status changes after the first load, so the refresh must read the database again to
        ' show it.
        Sql("UPDATE theatrebooking SET tbd_status = 'R' WHERE tbd_ptno = @p0", "T1")
        ' This pulls the hidden field values out of the first page, because the postback must send
        ' them back.
        Dim field = Function(name As String) Regex.Match(html, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
        Dim refresh = Function()
            ' These fields, together with the X-MicrosoftAjax header, make the request a partial
            ' postback: the first field carries panel|trigger, and __ASYNCPOST asks for a delta
            ' instead of a full page.
            Dim request As New HttpRequestMessage(HttpMethod.Post, "theatredisplay.aspx?HoCode=TST") With {
            .Content = New FormUrlEncodedContent(New Dictionary(Of String, String) From {
                {"ScriptManger1", "updPanel1|btnrefreshs"}, {"__EVENTTARGET", "btnrefreshs"}, {"__EVENTARGUMENT", ""},
                {"__VIEWSTATE", field("__VIEWSTATE")}, {"__EVENTVALIDATION", field("__EVENTVALIDATION")}, {"__ASYNCPOST", "true"}})}
            request.Headers.Add("X-MicrosoftAjax", "Delta=true")
            Return Client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
        End Function
        Dim delta = refresh()
        ' A delta response is pipe-delimited, and this section carries the panel's new HTML.
        Assert.Contains("|updatePanel|updPanel1|", delta)
        Assert.Contains("setPageNationTVdisplay();", delta)
        Assert.Contains("class='THpdetl ClsRecovery'>In Recovery<", List(delta))
        ' When all patients have left, a refresh empties the list and leaves infodiv shown.
        Sql("DELETE FROM theatrebooking WHERE tbd_thcode = @p0", "TT1")
        delta = refresh()
        Assert.Equal("", List(delta))
        Assert.Contains("<div id=""infodiv"">No patients in theatre.</div>", delta)
        Assert.DoesNotContain("$('#infodiv').hide();", delta)
    End Sub

    <Fact>
    Public Sub AFailingRoutineShowsTheErrorAndWritesTheLog()
        Dim logFile = Config...<add>.First(Function(e) e.@key = "LogFile").@value
        Dim linesBefore = If(File.Exists(logFile), File.ReadAllLines(logFile).Length, 0)
        Dim html As String
        ' PostgreSQL folds unquoted names to lowercase, which is why the restore and the expected
        ' message use displaytheatrestatus_tv. The Finally puts the routine back even if the
        ' request throws; otherwise every later test would fail.
        Sql("ALTER FUNCTION DisplayTheatreStatus_TV(text, text) RENAME TO displaytheatrestatus_tv_off")
        Try
            html = Page()
        Finally
            Sql("ALTER FUNCTION displaytheatrestatus_tv_off(text, text) RENAME TO DisplayTheatreStatus_TV")
        End Try
        ' ShowError must run at once, not inside the ready wrapper.
        Assert.DoesNotContain("$(function(){ShowError", html)
        Assert.Matches("ShowError\('Error','[^']*displaytheatrestatus_tv\(text, text\) does not exist'\)", html)
        ' AddToLogFile replaces the exception's newlines with spaces, so one failure adds exactly
        ' one line.
        Assert.Equal(linesBefore + 1, File.ReadAllLines(logFile).Length)
    End Sub
End Class
