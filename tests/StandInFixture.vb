'Starts the SQL Server stand-in on a free port with a fresh database, and points both programs'
'connection settings at it, as their App.config does.
Public Class StandInFixture
    Implements IDisposable

    Private ReadOnly server As Process
    Private ReadOnly connectionString As String
    Private ReadOnly file As String

    Public Sub New()
        Dim probe As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, System.Net.IPEndPoint).Port
        probe.Stop()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        file = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "Cottages-" & port & ".db")
        System.IO.File.Delete(file)
        connectionString = "Data Source=127.0.0.1," & port & ";Initial Catalog=Cottages;User ID=cottages;Password=cottages"
        'The settings file that App.config names, read when the components first ask for a setting.
        System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "StandIn.config"), "<appSettings>" & _
            "<add key=""conTheGuests.ConnectionString"" value=""" & connectionString & """ />" & _
            "<add key=""conGuests.ConnectionString"" value=""" & connectionString & """ />" & _
            "</appSettings>")
        Dim start As New ProcessStartInfo("mono", """" & System.IO.Path.Combine(dir, "SqlServerStandIn.exe") & """ " & port & " """ & file & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        server = Process.Start(start)
        server.StandardOutput.ReadLine()
    End Sub

    'Runs one statement with the values @p0, @p1, ...; returns the first value it selects.
    Public Function Exec(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using con As New SqlConnection(connectionString)
            Dim cmd As New SqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Kill()
        System.IO.File.Delete(file)
    End Sub
End Class
