Imports System.Net
Imports System.Reflection

' Starts the search API stand-in, points the proxy setting at it, and installs the VLC stand-in as
' VLC installs itself, in a Mono registry of the tests' own.
Public Class StandIns
    Implements IDisposable

    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly _server As Process

    Public Sub New()
        ' Passed to the server as the port it listens on, and used below for the proxy address and
        ' the readiness check.
        Dim port As Integer = FreePort()
        _server = Process.Start(IO.Path.Combine(Folder, "RadioBrowser.exe"), port.ToString())
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
        ' Set before the registry is first touched on the next line, so the VLC key is written
        ' under this test folder.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", IO.Path.Combine(Folder, "registry"))
        ' FindVLC adds "\vlc.exe" to InstallDir: the trailing "/" keeps that a file in this folder.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\VideoLAN\VLC").SetValue("InstallDir", Folder & "/")
        WaitFor(Function() Accepts(port))
    End Sub

    Private Shared Function Accepts(ByVal port As Integer) As Boolean
        Try
            Using client As New Sockets.TcpClient("127.0.0.1", port)
            End Using
            Return True
        Catch ex As Sockets.SocketException
            Return False
        End Try
    End Function

    ' Waits up to ten seconds for the condition.
    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        ' 100 tries with 100 ms between them; no timeout is reported, so callers assert the
        ' outcome themselves.
        For tries As Integer = 1 To 100
            If condition() Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the system choose one; it is released again at once, so it can be handed to
        ' the server or used as a port with no listener.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' As a class fixture this runs once, after every test of FormTests has finished.
        _server.Kill()
    End Sub
End Class

Public Class FormTests
    Implements IClassFixture(Of StandIns), IDisposable

    Private ReadOnly _standIns As StandIns
    Private ReadOnly _form As New Form1

    Public Sub New(ByVal standIns As StandIns)
        _standIns = standIns
        _form.Show()
    End Sub

    ' Stop ends the VLC stand-in that a test left playing.
    Public Sub Dispose() Implements IDisposable.Dispose
        _form.btnParar.PerformClick()
        _form.Dispose()
    End Sub

    ' Runs the action and closes the message box it shows; returns that box's text, or Nothing.
    Private Function CloseMessageBox(ByVal action As Action) As String
        Dim shown As String = Nothing
        ' The Forms timer ticks on the UI thread, which keeps pumping messages while a modal box
        ' blocks inside action, so the box can be found and closed. If action shows no box, shown
        ' stays Nothing.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot _form).ToList()
                                           ' Reads the box's private msgbox_text field by
                                           ' reflection; a box type without that field makes this
                                           ' throw.
                                           shown = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return shown
    End Function

    Private Function Search(ByVal name As String) As String
        _form.txtBusca.Text = name
        Return CloseMessageBox(AddressOf _form.btnBuscar.PerformClick)
    End Function

    Private Function DoubleClick(ByVal row As Integer) As String
        _form.lstEstacoes.Items(row).Selected = True
        ' OnDoubleClick is protected, so it is called by reflection to raise the list's
        ' DoubleClick as a real double-click would, on the row selected above.
        Return CloseMessageBox(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(_form.lstEstacoes, {EventArgs.Empty}))
    End Function

    ' Double-clicks the row and returns the address that VLC was started with.
    Private Function Play(ByVal row As Integer) As String
        ' Counting lines first lets a new address be told apart from ones earlier tests left in
        ' the file.
        Dim before As Integer = Received().Length
        ' A successful start shows no message box.
        Assert.Null(DoubleClick(row))
        StandIns.WaitFor(Function() Received().Length > before)
        Return Received().Last()
    End Function

    Private Function Received() As String()
        Dim file As String = IO.Path.Combine(_standIns.Folder, "received.txt")
        ' No file yet, because no VLC was started, counts as no lines.
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    <Fact>
    Public Sub StartShowsTitleStatusAndColumns()
        Assert.Equal("Radios.ru", _form.Text)
        Assert.Equal("Готов", _form.lblStatus.Text)
        Assert.Equal({"Name", "Country", "Tags", "Bitrate"}, _form.lstEstacoes.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
    End Sub

    <Fact>
    Public Sub StopEndsVlcStopsThePlayerAndEmptiesItsUrl()
        Search("radio")
        Play(0)
        Dim vlc As Process = CType(GetType(Form1).GetField("vlc", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(_form), Process)
        ' The player's URL setter marks it as playing, so the asserts below show that Stop undid
        ' that.
        _form.AxWindowsMediaPlayer1.URL = "http://rock.example/stream.mp3"
        _form.btnParar.PerformClick()
        Assert.True(vlc.WaitForExit(10000))
        Assert.False(_form.AxWindowsMediaPlayer1.Playing)
        Assert.Equal("", _form.AxWindowsMediaPlayer1.URL)
        Assert.Equal("Parado", _form.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub SearchListsWorkingMp3StationsMostClickedFirst()
        Assert.Null(Search("radio"))
        Dim rows = _form.lstEstacoes.Items.Cast(Of ListViewItem)
        Assert.Equal({"Radio Record", "Jazz Radio Paris", "Rock Radio One", "Radio No Stream"}, rows.Select(Function(r) r.Text))
        Assert.Equal({"Radio Record", "Russia", "dance,electronic", "320"}, rows(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.Equal({"http://record.example/rr_320", "http://jazz.example/live.mp3", "http://rock.example/stream.mp3", ""}, rows.Select(Function(r) r.Tag))
        Assert.Equal("4 станций найдено", _form.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub SearchThatMatchesNothingSaysSoAndEnablesTheButton()
        Assert.Null(Search("zzz"))
        Assert.Equal("Станции не найдены", _form.lblStatus.Text)
        Assert.True(_form.btnBuscar.Enabled)
    End Sub

    <Fact>
    Public Sub SearchWithTheApiUnreachableReportsTheErrorAndEnablesTheButton()
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' Points requests at a port nothing listens on; restored in Finally because later tests
        ' share this setting.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", StandIns.FreePort())
        Try
            Assert.StartsWith("Ошибка поиска: ", Search("radio"))
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
        Assert.Equal("Ошибка поиска", _form.lblStatus.Text)
        Assert.True(_form.btnBuscar.Enabled)
    End Sub

    <Fact>
    Public Sub SearchWithAnEmptyFieldAsksForANameAndSendsNothing()
        ' Whitespace alone counts as an empty field, and the status stays unchanged.
        Assert.Equal("Введите название станции!", Search("  "))
        Assert.Equal("Готов", _form.lblStatus.Text)
    End Sub

    <Fact>
    Public Sub DoubleClickStartsVlcOnTheStationsStream()
        Search("radio")
        Assert.Equal("http://record.example/rr_320", Play(0))
        Assert.Equal("Играет в VLC: Radio Record", _form.lblStatus.Text)
        _form.btnParar.PerformClick()
        ' A link that ends in a backslash reaches VLC unchanged.
        Search("slash")
        Assert.Equal("http://slash.example/live\", Play(0))
    End Sub

    <Fact>
    Public Sub DoubleClickOnAStationWithoutAStreamStartsNothing()
        Search("radio")
        Dim before As Integer = Received().Length
        ' Row 3 is "Radio No Stream", whose tag is "".
        Assert.Equal("У этой станции нет ссылки для потокового вещания.", DoubleClick(3))
        ' Nor does a link that is no http or https link but a VLC option.
        Search("option")
        Assert.Equal("У этой станции нет ссылки для потокового вещания.", DoubleClick(0))
        Threading.Thread.Sleep(1000)
        Assert.Equal(before, Received().Length)
        ' The status reflects the last search, "option", which found a single station.
        Assert.Equal("1 станций найдено", _form.lblStatus.Text)
    End Sub
End Class
