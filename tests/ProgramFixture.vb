Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite

''' <summary>
''' The program, started once for every test as it starts itself: its start form on a UI thread
''' running the application loop, its settings in the settings store, a data folder made from the
''' sample's SQL, and a listener on 127.0.0.1 for each receiver. The tournament of the sample, its
''' first day and first category group are chosen and Start is pressed.
''' </summary>
Public Class ProgramFixture
    Public Const App As String = "TP4_Webserver"
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "tp4-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly WtPort As Integer = FreePort()
    Public ReadOnly CallerPort As Integer = FreePort()
    Public ReadOnly Rtds1 As New Receiver, Rtds2 As New Receiver, External As New Receiver, Results As New Receiver
    Public ReadOnly Main As WS_Main

    Public Sub New()
        MakeSample(DataDir)
        SaveSetting(App, "Algemeen", "data directory", DataDir)
        SaveSetting(App, "Algemeen", "WebserverWorldTaekwondo_Port", WtPort)
        SaveSetting(App, "Algemeen", "Callerdata_PORT", CallerPort)
        SaveSetting(App, "Algemeen", "RTDS_URL1", "http://127.0.0.1")
        SaveSetting(App, "Algemeen", "RTDS_PORT1", Rtds1.Port)
        SaveSetting(App, "Algemeen", "RTDS_URL2", "http://127.0.0.1")
        SaveSetting(App, "Algemeen", "RTDS_PORT2", Rtds2.Port)
        SaveSetting(App, "Algemeen", "External_URL", "http://127.0.0.1")
        SaveSetting(App, "Algemeen", "External_PORT", External.Port)
        SaveSetting(App, "Algemeen", "TaekoPlan_URL", "http://127.0.0.1")
        SaveSetting(App, "Algemeen", "TaekoPlan_PORT", Results.Port)

        Dim uiThread As New Thread(Sub() Call New Global.TP4_Webserver.My.MyApplication().Run(New String() {})) With {.IsBackground = True}
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        Main = WaitFor(Function() Application.OpenForms.OfType(Of WS_Main).FirstOrDefault())
        ' The API text is set at the end of WS_Main_Load, which pumps messages part-way through.
        WaitFor(Function() Ui(Function() Main.txtAPI.Text <> ""))
        OpenSample()
        WaitFor(Function() Ui(Function() Main.cmdStartComm.Visible))
        Ui(Sub() Main.cmdStartComm.PerformClick())
        WaitFor(Function() HttpGet("/status").StartsWith("200 Ok"))
    End Sub

    ''' <summary>
    ''' On the Tournament page, Apply with the sample folder, then the sample tournament, day 1 and group 1, as a user
    ''' chooses them: tests that change the selection call this again to leave it as it was.
    ''' </summary>
    Public Sub OpenSample()
        Ui(Sub()
               Main.RadPageView1.SelectedPage = Main.pageTournament
               Main.txtDatadir.Text = DataDir
               Main.cmdApply.PerformClick()
               Main.cmbToernooi.SelectedIndex = 0
               Main.cmbDatum.SelectedIndex = 0
               Main.cmbCategorie.SelectedIndex = 0
           End Sub)
    End Sub

    Public Sub Ui(action As Action)
        Main.Invoke(action)
    End Sub

    Public Function Ui(Of T)(getter As Func(Of T)) As T
        Return CType(Main.Invoke(getter), T)
    End Function

    ''' <summary>Polls until the value is there (not Nothing, not False), for at most 20 seconds.</summary>
    Public Shared Function WaitFor(Of T)(getter As Func(Of T)) As T
        Dim until = Date.Now.AddSeconds(20)
        Do
            Try
                Dim value = getter()
                If value IsNot Nothing AndAlso Not value.Equals(False) Then Return value
            Catch ex As Exception
                If Date.Now > until Then Throw
            End Try
            If Date.Now > until Then Return Nothing
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>
    ''' Waits for the message box the program shows on its UI thread, closes it and returns the
    ''' texts it holds.
    ''' </summary>
    Public Function CloseMessageBox() As String
        Dim box = WaitFor(Function() OpenWindows().FirstOrDefault(Function(f) f.GetType.Name.Contains("MessageBox")))
        Dim texts = box.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).
            Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(box)))
        box.Invoke(Sub() box.Close())
        Return String.Join(vbLf, texts)
    End Function

    ''' <summary>
    ''' Every form that has a window, message boxes included (Mono leaves them out of OpenForms):
    ''' read from the window table of Mono's X11 driver.
    ''' </summary>
    Private Shared Function OpenWindows() As List(Of Form)
        Dim hwndType = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd")
        Dim table = CType(hwndType.GetField("windows", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing), Collections.IDictionary)
        SyncLock table
            Return table.Values.Cast(Of Object).Select(Function(h) Control.FromHandle(CType(hwndType.GetProperty("Handle").GetValue(h), IntPtr))).OfType(Of Form).ToList()
        End SyncLock
    End Function

    Public Function HttpGet(path As String, Optional port As Integer = 0) As String
        Using client As New WebClient
            Return client.DownloadString("http://127.0.0.1:" & If(port = 0, WtPort, port) & path)
        End Using
    End Function

    Public Function HttpPost(path As String, body As String, Optional port As Integer = 0) As String
        Using client As New WebClient
            Return client.UploadString("http://127.0.0.1:" & If(port = 0, WtPort, port) & path, body)
        End Using
    End Function

    ''' <summary>One value from the tournament file, read through SQLite as the program left it.</summary>
    Public Function Scalar(sql As String) As Object
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(DataDir, "tn-01.mdb") & ";Journal Mode=WAL")
            cn.Open()
            Using cmd As New SqliteCommand(sql, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Shared Sub MakeSample(folder As String)
        Directory.CreateDirectory(folder)
        Dim sqlDir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        For Each name In {"tkw2002", "tn-01"}
            Using cn As New SqliteConnection("Data Source=" & Path.Combine(folder, name & ".mdb"))
                cn.Open()
                Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(sqlDir, name & ".sql")), cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Next
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function
End Class

''' <summary>
''' A receiver the program sends to (a result display, the external device, the results
''' receiver): an HTTP listener on 127.0.0.1 that keeps each request's path and body.
''' </summary>
Public Class Receiver
    Public ReadOnly Port As Integer = ProgramFixture.FreePort()
    Private ReadOnly listener As New HttpListener
    Private ReadOnly received As New List(Of KeyValuePair(Of String, String))

    Public Sub New()
        listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim context = listener.GetContext()
                                    Using reader As New StreamReader(context.Request.InputStream)
                                        Dim body = reader.ReadToEnd()
                                        SyncLock received
                                            received.Add(New KeyValuePair(Of String, String)(context.Request.RawUrl, body))
                                        End SyncLock
                                    End Using
                                    context.Response.Close()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>The path and body of every request so far.</summary>
    Public Function All() As List(Of KeyValuePair(Of String, String))
        SyncLock received
            Return received.ToList()
        End SyncLock
    End Function

    ''' <summary>Waits for a body that contains the text, and returns it.</summary>
    Public Function WaitForBody(text As String) As String
        Return ProgramFixture.WaitFor(Function() All().Select(Function(r) r.Value).FirstOrDefault(Function(b) b.Contains(text)))
    End Function
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
