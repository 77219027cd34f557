Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' Reaches the site that ./test serves on 127.0.0.1:8080 and its database, named in src/web.config.
''' </summary>
Public Module Site
    Public Const BaseUrl As String = "http://127.0.0.1:8080"
    ''' <summary>
    ''' Goes four folders up from the test output folder to reach src. This relies on the build
    ''' putting the binaries exactly that deep.
    ''' </summary>
    Public ReadOnly SiteDir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src"))

    Public Function NewClient() As HttpClient
        ' Each client gets its own cookie container, so each client is a separate session. The
        ' handler follows redirects by default.
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    Public Function PageUrl(ByVal serial As Long, Optional ByVal time As String = "09:30-30") As String
        ' Neither value is escaped. A Time without "-", as in one test, is passed through
        ' unchanged.
        Return "/Dialysis/CancelAppointment.aspx?AppSerial=" & serial & "&Time=" & time
    End Function

    ''' <summary>Signs in through the stand-in and returns the page it sends the user on to.</summary>
    Public Function SignIn(ByVal client As HttpClient, ByVal userCode As String, ByVal url As String) As String
        ' ReturnUrl is escaped so that its own ? and & stay inside the value. The result is the
        ' body of the page the handler redirects to.
        Return client.GetStringAsync("/SignIn.ashx?UserCode=" & userCode & "&ReturnUrl=" & Uri.EscapeDataString(url)).Result
    End Function

    ''' <summary>Posts the page's form back with a reason, as a click on Cancel Appointment does.</summary>
    Public Function PostCancel(ByVal client As HttpClient, ByVal url As String, ByVal page As String, ByVal reason As String, Optional ByVal serial As String = Nothing) As String
        ' A Web Forms postback: __EVENTTARGET names the button whose click the server raises. The
        ' view state and event validation come from the earlier GET so that the page accepts the
        ' post.
        Dim form As New Dictionary(Of String, String) From {
            {"__EVENTTARGET", "btnSaveAppointment"}, {"__EVENTARGUMENT", ""},
            {"__VIEWSTATE", HiddenValue(page, "__VIEWSTATE")},
            {"__EVENTVALIDATION", HiddenValue(page, "__EVENTVALIDATION")},
            {"txtCancelRemarks", reason},
            {"txtBK_SLNO", If(serial, HiddenValue(page, "txtBK_SLNO"))}}
        Return client.PostAsync(url, New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    Public Function HiddenValue(ByVal page As String, ByVal id As String) As String
        ' Requires id to come before value in the same tag. No match gives an empty string,
        ' because the group value is then empty.
        Return WebUtility.HtmlDecode(Regex.Match(page, "id=""" & id & """[^>]*value=""([^""]*)""").Groups(1).Value)
    End Function

    Public Function ElementText(ByVal page As String, ByVal id As String) As String
        ' Captures only up to the first '<', so any markup inside the element cuts the text short.
        Return WebUtility.HtmlDecode(Regex.Match(page, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    Private Function Connect() As NpgsqlConnection
        Dim config = XDocument.Load(Path.Combine(SiteDir, "web.config"))
        ' The attribute axis on a sequence reads the first <add> element. The tests reach the
        ' site's database only while that entry is first.
        Dim connection As New NpgsqlConnection(config...<connectionStrings>.<add>.@connectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>Adds a booking on machine T1 and returns its serial.</summary>
    Public Function AddBooking(ByVal ptNo As String, ByVal name As String, ByVal address As String, Optional ByVal notes As String = "Needs a wheelchair") As Long
        ' ON CONFLICT DO NOTHING lets every test add the same machine again without error. The
        ' cancel flag is left to the column default, which the tests expect to be N.
        Using connection = Connect(), command As New NpgsqlCommand(
            "INSERT INTO EQUIPMENT VALUES ('T1', 'Test Machine 1') ON CONFLICT DO NOTHING;" &
            "INSERT INTO DIAL_BOOKING (PT_NO, DBC_PTNAME, DBC_PTADD1, DBC_PTMOBILE, DBC_RDNOTES, EQ_CODE, DBD_BOOKDATE, DBD_BOOKFRMTIME, DBD_BOOKTOTIME, DBC_REMARKS)" &
            " VALUES (@PT, @NAME, @ADDRESS, '9876543210', @NOTES, 'T1', '2026-12-20', '2026-12-20 09:30', '2026-12-20 10:00', 'Saved remark') RETURNING DBN_SLNO", connection)
            ' CObj gives If a common Object type, so Nothing becomes DBNull, which is SQL NULL.
            command.Parameters.AddWithValue("PT", If(CObj(ptNo), DBNull.Value))
            command.Parameters.AddWithValue("NAME", name)
            command.Parameters.AddWithValue("ADDRESS", If(CObj(address), DBNull.Value))
            command.Parameters.AddWithValue("NOTES", notes)
            ' The generated serial comes back from RETURNING as an Object and is converted to Long
            ' on return.
            Return command.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Returns cancel flag, remarks and cancelling user of a booking, joined by |.</summary>
    Public Function CancelState(ByVal serial As Long) As String
        Using connection = Connect(), command As New NpgsqlCommand(
            "SELECT DBC_BOOKCANCEL || '|' || COALESCE(DBC_REMARKS, '') || '|' || COALESCE(DBC_CANCELUSER, '') FROM DIAL_BOOKING WHERE DBN_SLNO = @SLNO", connection)
            command.Parameters.AddWithValue("SLNO", serial)
            Return command.ExecuteScalar()
        End Using
    End Function
End Module
