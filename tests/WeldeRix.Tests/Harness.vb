Imports System.Configuration
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as a user runs it: the seeded database stand-in, one UI thread holding the program's
''' forms, and the seeded trial user signed in through the login window.
''' </summary>
Public Module Harness
    Public Const User As String = "thandi", Password As String = "weld2024"
    Public Const Invoices As String = "Invoices/STEELWORKS01"
    Private ReadOnly Http As New HttpClient()
    Private ReadOnly Gate As New Object()
    Private uiThread As Thread
    Private uiControl As Control
    Private server As Process
    Private logo As HttpListener
    Private mainWindow As Global.WeldeRix.Form1

    ''' <summary>
    ''' LogInCount on the server before the sign-in, the user's record right after it (a child process of
    ''' ExitTests signs in and out again), and the invoice number the main window first showed.
    ''' </summary>
    Public LoginsBefore As Integer, UserAfterSignIn As JToken, NumberAtLoad As String

    Public Sub Start()
        SyncLock Gate
            If uiThread IsNot Nothing Then Exit Sub
            If Environment.GetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST") Is Nothing Then StartServer()
            Dim ready As New ManualResetEventSlim()
            uiThread = New Thread(Sub()
                                      SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                                      uiControl = New Control()
                                      uiControl.CreateControl()
                                      ready.Set()
                                      Application.Run()
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
            ready.Wait()
        End SyncLock
    End Sub

    ''' <summary>Starts the database stand-in from the seed on a free port of this machine.</summary>
    Private Sub StartServer()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(dir, "stubs"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        dir = Path.Combine(dir, "stubs", "firebase-server")
        Dim port = FreePort()
        ' The shell stops the server when this process ends and its input closes, however the test host ends it.
        server = Process.Start(New ProcessStartInfo("/bin/sh", $"-c ""node_modules/.bin/firebase-server -e -a 127.0.0.1 -p {port} -f seed.json & read _; kill $!""") With
                               {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardInput = True})
        Environment.SetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST", "127.0.0.1:" & port)
        Dim until = DateTime.Now.AddSeconds(30)
        Do
            Try
                Db("")
                Exit Do
            Catch When DateTime.Now < until
                Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Private Function FreePort() As Integer
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    ''' <summary>The seeded trial user signed in through the login window; the main window, loaded.</summary>
    Public Function SignedIn() As Global.WeldeRix.Form1
        SyncLock Gate
            If mainWindow IsNot Nothing Then Return mainWindow
            Start()
            ServeLogo()
            ' A new user's settings. Under a test host the program's App.config is not the configuration
            ' file, and Mono saves a setting it holds only as a default as empty: FBDBURL is set as App.config gives it.
            Dim config = ConfigurationManager.OpenExeConfiguration(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WeldeRix.exe"))
            Dim settings = CType(config.GetSection("userSettings/WeldeRix.My.MySettings"), ClientSettingsSection)
            Dim mySettings = Global.WeldeRix.My.MySettings.Default
            For Each setting As SettingsProperty In mySettings.Properties
                mySettings(setting.Name) = setting.DefaultValue
            Next
            mySettings.FBDBURL = settings.Settings.Get("FBDBURL").Value.ValueXml.InnerText
            LoginsBefore = Db($"users/{User}/LogInCount").ToObject(Of Integer)()
            UiPost(Sub()
                       Dim login = Harness.Login()
                       login.Show()
                       login.txtUsername.Text = User.ToUpper()
                       login.txtPassword.Text = Password
                       login.OK.PerformClick()
                   End Sub)
            Dim f As Global.WeldeRix.Form1 = Nothing
            WaitFor(Function()
                        If Global.WeldeRix.LoginForm1.currentLoggedInUser Is Nothing Then Return False
                        f = Global.WeldeRix.My.MyProject.Forms.Form1
                        Return f.Visible AndAlso f.dgvInvoices.Rows.Count > 0 AndAlso f.dgvInvoiceItems.Columns.Count = 4
                    End Function, "the main window")
            UserAfterSignIn = Db($"users/{User}")
            NumberAtLoad = Ui(Function() f.txtInvoiceNum.Text)
            mainWindow = f
            Return f
        End SyncLock
    End Function

    ''' <summary>Whether the UI thread's message loop has ended within the given time.</summary>
    Public Function UiEnded(seconds As Integer) As Boolean
        Return uiThread.Join(seconds * 1000)
    End Function

    Public Function Login() As Global.WeldeRix.LoginForm1
        Return Global.WeldeRix.My.MyProject.Forms.LoginForm1
    End Function

    ''' <summary>Serves a logo on this machine and points the user's LogoURL at it.</summary>
    Private Sub ServeLogo()
        Dim port = FreePort()
        logo = New HttpListener()
        logo.Prefixes.Add($"http://127.0.0.1:{port}/")
        logo.Start()
        Dim png As New MemoryStream()
        Using image As New Bitmap(80, 40)
            Graphics.FromImage(image).Clear(Color.SteelBlue)
            image.Save(png, Imaging.ImageFormat.Png)
        End Using
        Dim serve = Sub()
                        Do
                            Dim context = logo.GetContext()
                            context.Response.OutputStream.Write(png.ToArray(), 0, CInt(png.Length))
                            context.Response.Close()
                        Loop
                    End Sub
        Dim thread As New Thread(serve) With {.IsBackground = True}
        thread.Start()
        DbPut($"users/{User}/LogoURL", $"""http://127.0.0.1:{port}/logo.png""")
    End Sub

    ''' <summary>Runs f on the UI thread and returns its result.</summary>
    Public Function Ui(Of T)(f As Func(Of T)) As T
        Return CType(uiControl.Invoke(f), T)
    End Function

    Public Sub Ui(action As Action)
        uiControl.Invoke(action)
    End Sub

    ''' <summary>Queues action on the UI thread without waiting: a click may end in a modal message box.</summary>
    Public Sub UiPost(action As Action)
        uiControl.BeginInvoke(action)
    End Sub

    Public Sub WaitFor(condition As Func(Of Boolean), what As String, Optional seconds As Integer = 30)
        Dim until = DateTime.Now.AddSeconds(seconds)
        Do Until Ui(condition)
            If DateTime.Now > until Then
                Dim box = OpenMessageBox()
                Throw New TimeoutException("Timed out waiting for " & what & If(box Is Nothing, "", ", with a message box open: " & CStr(PrivateField(box, "msgbox_text"))))
            End If
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>The message box open now, if any.</summary>
    Public Function OpenMessageBox() As Form
        Return Ui(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm"))
    End Function

    ''' <summary>Waits for the program's message box, presses button and returns "caption: text".</summary>
    Public Function Dialog(Optional button As String = "OK") As String
        WaitFor(Function() OpenMessageBox() IsNot Nothing, "a message box")
        Dim box = OpenMessageBox()
        Return Ui(Function()
                      Dim text = CStr(PrivateField(box, "msgbox_text"))
                      Dim buttons = CType(PrivateField(box, "buttons"), Button())
                      buttons.First(Function(b) b IsNot Nothing AndAlso b.Text.Replace("&", "") = button).PerformClick()
                      Return box.Text & ": " & text
                  End Function)
    End Function

    ''' <summary>Raises a control's event as Windows Forms does, through its protected On method.</summary>
    Public Sub Raise(control As Object, method As String, args As EventArgs)
        control.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(control, {args})
    End Sub

    Public Function PrivateField(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(target)
    End Function

    Public Function Db(path As String) As JToken
        Return JToken.Parse(Http.GetStringAsync(DbUrl(path)).Result)
    End Function

    Public Sub DbPut(path As String, json As String)
        Http.PutAsync(DbUrl(path), New StringContent(json)).Result.EnsureSuccessStatusCode()
    End Sub

    Public Sub DbDelete(path As String)
        Http.DeleteAsync(DbUrl(path)).Result.EnsureSuccessStatusCode()
    End Sub

    Private Function DbUrl(path As String) As String
        Return $"http://{Environment.GetEnvironmentVariable("FIREBASE_DATABASE_EMULATOR_HOST")}/{path}.json"
    End Function

    ''' <summary>Clicks a history row as a user does, and waits until its items have loaded.</summary>
    Public Sub SelectInvoice(f As Global.WeldeRix.Form1, number As String)
        Ui(Sub() f.btnClear.PerformClick())
        Dim row = HistoryRow(f, "Invoice", number).Index
        UiPost(Sub()
                   f.dgvInvoices.CurrentCell = f.dgvInvoices.Rows(row).Cells(1)
                   Raise(f.dgvInvoices, "OnCellClick", New DataGridViewCellEventArgs(1, row))
               End Sub)
        WaitFor(Function() f.txtInvoiceNum.Text = number AndAlso f.txtAttention.Text <> "" AndAlso f.dgvInvoiceItems.Rows.Count > 1, "invoice " & number)
    End Sub

    ''' <summary>
    ''' On the UI thread: types text into an item cell as a user does, then presses key if one is given, and
    ''' moves to the first cell. Tells whether the key got through.
    ''' </summary>
    Public Function TypeIntoItem(f As Global.WeldeRix.Form1, row As Integer, column As Integer, text As String, Optional key As Char = Nothing) As Boolean
        f.dgvInvoiceItems.CurrentCell = f.dgvInvoiceItems.Rows(row).Cells(column)
        f.dgvInvoiceItems.BeginEdit(True)
        f.dgvInvoiceItems.EditingControl.Text = text
        Dim press As New KeyPressEventArgs(key)
        If key <> Nothing Then Raise(f.dgvInvoiceItems.EditingControl, "OnKeyPress", press)
        f.dgvInvoiceItems.EndEdit()
        f.dgvInvoiceItems.CurrentCell = f.dgvInvoiceItems.Rows(0).Cells(0)
        Return Not press.Handled
    End Function

    ''' <summary>The row of the history grid that shows column = value, if any.</summary>
    Public Function HistoryRow(f As Global.WeldeRix.Form1, column As String, value As String) As DataGridViewRow
        Return Ui(Function() f.dgvInvoices.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Cells(column).Value) = value))
    End Function
End Module
