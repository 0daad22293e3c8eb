Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Mono.Data.Sqlite

''' <summary>
''' The Code button with the stand-ins running: a library made from the U7CSTNK schema in a system
''' folder, and the geocoding stand-in reached through http_proxy.
''' </summary>
Public Class CodeTests
    Implements IDisposable

    Private ReadOnly SystemFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' This connection belongs to the test alone and stays open for its whole life, so the test can
    ''' seed rows and read results beside Form1's own connection.
    ''' </summary>
    Private ReadOnly Library As SqliteConnection

    Public Sub New()
        Directory.CreateDirectory(SystemFolder)
        Library = New SqliteConnection("Data Source=" & Path.Combine(SystemFolder, "TANKLIB.db"))
        Library.Open()
        Execute(File.ReadAllText("U7CSTNK.sql"))
        Execute("INSERT INTO U7CSTNK (CTCNO, CTSEQ, CTTAD1, CTTAD2, CTCITY, CTST, CTTZP1, CTROUT, CTLAT, CTLONG) VALUES " &
                "(100, 1, '12 Main St', '#4', 'Springfield', 'NJ', '07081', 'R01', 0, 0), " &
                "(101, 1, '1 Nowhere Rd', '', 'Lost', 'NJ', '00000', 'R01', 0, 0), " &
                "(102, 2, '7 Oak Ave', '', 'Summit', 'NJ', '07901', 'R01', 0, 0), " &
                "(19, 1, '12 Main St', 'Unit 4', 'Springfield', 'NJ', '07081', 'R01', 0, 0), " &
                "(103, 1, '7 Oak Ave', '', 'Summit', 'NJ', '07901', 'R01', 1.5, 2.5), " &
                "(104, 1, '7 Oak Ave', '', 'Summit', 'NJ', '07901', 'R02', 0, 0), " &
                "(106, 1, '1 Nowhere Rd', '', 'Lost', 'NJ', '00000', 'R03', 0, 0)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed before the folder is deleted, so the library file is no longer
        ' held open.
        Library.Close()
        Directory.Delete(SystemFolder, True)
    End Sub

    Private Sub Execute(ByVal sql As String)
        Using command As New SqliteCommand(sql, Library)
            command.ExecuteNonQuery()
        End Using
    End Sub

    Private Function Coordinates() As String
        Dim rows As New List(Of String)
        ' Rows come out ordered by CTCNO, so the snapshot string is stable and can be compared
        ' whole.
        Using command As New SqliteCommand("SELECT CTCNO, CTSEQ, CTLAT, CTLONG FROM U7CSTNK ORDER BY CTCNO", Library), reader As SqliteDataReader = command.ExecuteReader()
            While reader.Read()
                rows.Add(String.Format("{0}/{1}: {2}, {3}", reader(0), reader(1), reader(2), reader(3)))
            End While
        End Using
        Return String.Join("; ", rows)
    End Function

    ''' <summary>
    ''' Opens Form1 on the library with the route typed in, clicks Code, then runs each SQL given and
    ''' clicks Code again, closing each message box that shows and returning their captions.
    ''' </summary>
    Private Function ClickCode(ByVal route As String, ByVal ParamArray betweenClicks As String()) As List(Of String)
        Dim captions As New List(Of String)
        ' PerformClick blocks while a modal message box is up, and the Windows Forms timer still
        ' ticks inside that modal loop. Every 100 ms it records and closes each open form other
        ' than Form1.
        Using form As New Form1(), timer As New Timer() With {.Interval = 100}
            form.Show()
            form.Controls("TextSystem").Text = SystemFolder
            form.Controls("TextDatalib").Text = "TANKLIB"
            ' The route is typed as it is given, so the first test passes "r01" for tanks stored
            ' as "R01".
            form.Controls("TextBoxRoute").Text = route
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) open IsNot form).ToList()
                                           captions.Add(box.Text)
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            CType(form.Controls("ButtonCode"), Button).PerformClick()
            For Each sql As String In betweenClicks
                Execute(sql)
                ' Each SQL runs on the test's connection between clicks, so the next click sees
                ' the changed rows.
                CType(form.Controls("ButtonCode"), Button).PerformClick()
            Next
        End Using
        Return captions
    End Function

    <Fact>
    Public Sub CodeWritesTheCoordinatesOfTheRoutesUncodedTanks()
        Dim addresses As String = Path.Combine(SystemFolder, "addresses.txt")
        File.WriteAllLines(addresses, {"12 Main St #4, Springfield, NJ, 07081" & vbTab & "40.7123" & vbTab & "-74.3254",
                                       "7 Oak Ave, Summit, NJ, 07901" & vbTab & "40.7157" & vbTab & "-74.3646"})
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Dim geocoder As Process = Process.Start(New ProcessStartInfo("mono", String.Format("Geocoder.exe {0} ""{1}""", port, addresses)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            geocoder.StandardOutput.ReadLine()
            Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)

            ' The second click codes a tank added since the first, while tank 101 stays uncoded.
            Assert.Equal({"Tanks Coded", "Tanks Coded"}, ClickCode("r01", "INSERT INTO U7CSTNK (CTCNO, CTSEQ, CTTAD1, CTTAD2, CTCITY, CTST, CTTZP1, CTROUT, CTLAT, CTLONG) " &
                                                                          "VALUES (105, 1, '7 Oak Ave', '', 'Summit', 'NJ', '07901', 'R01', 0, 0)"))
            ' Only R01 tanks still at zero with a known address change. So 100, 102 and the added
            ' 105 are coded, while 101, 19, 103, 104 and 106 keep their values.
            Assert.Equal("19/1: 0, 0; 100/1: 40.7123, -74.3254; 101/1: 0, 0; 102/2: 40.7157, -74.3646; 103/1: 1.5, 2.5; 104/1: 0, 0; " &
                         "105/1: 40.7157, -74.3646; 106/1: 0, 0", Coordinates())
            ' A route whose tanks all fail the lookup has no tank coded, so no success shows.
            Assert.Empty(ClickCode("r03"))
        Finally
            geocoder.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub CodeWithoutARouteAsksForOneAndChangesNothing()
        Dim before As String = Coordinates()
        Assert.Equal({"Route Required"}, ClickCode(""))
        Assert.Equal(before, Coordinates())
    End Sub
End Class
