''' <summary>
''' Searches an online radio directory by name and plays a chosen station in an external VLC
''' process. The search button sends an HTTP query asking for at most 40 mp3 stations, parses the
''' XML reply and fills the list view, storing each station's stream link in the item's Tag.
''' Double-clicking a row reads that Tag, accepts only http or https links, finds vlc.exe through
''' the registry or fixed folders, and starts it, keeping the process in the vlc field. The stop
''' button kills that process and also stops the embedded media player control.
''' </summary>
Public Class Form1

    ' The VLC started by a double-click, which Останавливаться ends.
    Private vlc As System.Diagnostics.Process

    ''' <summary>
    ''' Any designer columns are cleared and four are added in the same order the search handler
    ''' adds sub-items, so adding or reordering a column needs the matching change in
    ''' btnBuscar_Click.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Radios.ru"
        lblStatus.Text = "Готов"
        With lstEstacoes
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .Columns.Clear()
            .Columns.Add("Name", 220)
            .Columns.Add("Country", 100)
            .Columns.Add("Tags", 180)
            .Columns.Add("Bitrate", 70)
        End With
    End Sub


    Private Sub btnBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscar.Click
        Dim busca As String = txtBusca.Text.Trim()
        ' Trimming first means a box holding only spaces counts as empty and no request is sent.
        If busca = "" Then
            MessageBox.Show("Введите название станции!")
            Return
        End If

        lstEstacoes.Items.Clear()
        ' The request runs on the UI thread, so the button is disabled to block a second search,
        ' and DoEvents lets the cleared list and status label repaint before the call blocks.
        btnBuscar.Enabled = False
        lblStatus.Text = "Поиск станций..."
        Application.DoEvents()

        Try
            ' Usando API oficial Radio Browser com busca por nome
            Dim url As String = "http://de1.api.radio-browser.info/xml/stations/search?name=" & _
                                System.Uri.EscapeDataString(busca) & _
                                "&limit=40&hidebroken=true&order=clickcount&reverse=true&codec=mp3"

            ' EscapeDataString keeps spaces, ampersands or other reserved characters in the search
            ' text from breaking the query string.
            Dim req As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
            req.UserAgent = "Radiostar/1.0"
            ' The timeout is in milliseconds; a timeout or HTTP error throws and lands in the
            ' Catch below, which reports it and falls through to re-enable the button.
            req.Timeout = 15000

            Dim xml As String
            Using resp As System.Net.WebResponse = req.GetResponse()
                Using read As New System.IO.StreamReader(resp.GetResponseStream())
                    xml = read.ReadToEnd()
                End Using
            End Using

            ' Decodificando XML
            Dim doc As New System.Xml.XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities that the reply
            ' might reference.
            doc.XmlResolver = Nothing
            doc.LoadXml(xml)
            ' Station data is read from attributes of each station element, found at any depth.
            Dim nodes As System.Xml.XmlNodeList = doc.SelectNodes("//station")

            If nodes.Count = 0 Then
                lblStatus.Text = "Станции не найдены"
                ' This early return skips the re-enable at the end of the method, so it must do it
                ' here.
                btnBuscar.Enabled = True
                Return
            End If

            'estaçoes
            For Each node As System.Xml.XmlNode In nodes
                Dim nome As String = GetAttr(node, "name")
                Dim pais As String = GetAttr(node, "country")
                Dim tags As String = GetAttr(node, "tags")
                Dim bitrate As String = GetAttr(node, "bitrate")
                Dim url_resolved As String = GetAttr(node, "url_resolved")
                ' url_resolved is preferred and url is the fallback; if both are missing the Tag
                ' ends up empty and the double-click handler rejects it.
                If url_resolved = "" Then url_resolved = GetAttr(node, "url")

                Dim item As New ListViewItem(nome)
                item.SubItems.Add(pais)
                item.SubItems.Add(tags)
                item.SubItems.Add(bitrate)
                item.Tag = url_resolved 'url de streaming
                lstEstacoes.Items.Add(item)
            Next

            lblStatus.Text = nodes.Count.ToString() & " станций найдено"

        Catch ex As System.Exception
            MessageBox.Show("Ошибка поиска: " & ex.Message)
            lblStatus.Text = "Ошибка поиска"
        End Try

        btnBuscar.Enabled = True
    End Sub

    ''' <summary>
    ''' Gives an empty string for a missing attribute, so callers never receive Nothing and the cell
    ''' is simply blank.
    ''' </summary>
    Private Function GetAttr(ByVal node As System.Xml.XmlNode, ByVal nome As String) As String
        If node.Attributes(nome) IsNot Nothing Then
            Return node.Attributes(nome).Value
        End If
        Return ""
    End Function

    Private Sub lstEstacoes_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstEstacoes.DoubleClick
        If lstEstacoes.SelectedItems.Count = 0 Then Return

        ' Starting from an empty string lets the StartsWith checks below run safely when the Tag
        ' is Nothing.
        Dim url As String = ""
        If lstEstacoes.SelectedItems(0).Tag IsNot Nothing Then
            url = CStr(lstEstacoes.SelectedItems(0).Tag)
        End If

        ' Only an http or https link is played, so VLC never reads the link as its options.
        If Not (url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse url.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
            MessageBox.Show("У этой станции нет ссылки для потокового вещания.")
            Return
        End If

        'Прямая реализация VLC
        Try
            Dim vlcPath As String = FindVLC()
            If vlcPath <> "" AndAlso System.IO.File.Exists(vlcPath) Then
                ' The URL is wrapped in quotes, embedded quotes become %22 and trailing backslashes
                ' are doubled, so VLC always receives it unchanged as one argument even when it
                ' contains spaces or quotes or ends in a backslash.
                vlc = System.Diagnostics.Process.Start(vlcPath, """" & System.Text.RegularExpressions.Regex.Replace(url.Replace("""", "%22"), "\\+$", "$0$0") & """")
                ' Only the latest started process is held in vlc, so the stop button ends that
                ' one.
                lblStatus.Text = "Играет в VLC: " & lstEstacoes.SelectedItems(0).Text
            Else
                MessageBox.Show("VLC Media Player не найден на этом компьютере.")
                lblStatus.Text = "VLC не найден"
            End If
        Catch ex As System.Exception
            MessageBox.Show("Ошибка: " & ex.Message & vbCrLf & vbCrLf & "URL: " & url)
            lblStatus.Text = "Ошибка воспроизведения"
        End Try
    End Sub

    ''' <summary>
    ''' Checks the VideoLAN key, then its WOW6432Node copy, then four fixed folders, returning the
    ''' first vlc.exe that exists, or an empty string when none is found or any lookup throws.
    ''' </summary>
    Private Function FindVLC() As String
        Try
            Dim reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\VideoLAN\VLC")
            If reg IsNot Nothing Then
                Dim p As Object = reg.GetValue("InstallDir")
                ' The key is closed before the value is used, whether or not the path it gives
                ' exists.
                reg.Close()
                If p IsNot Nothing Then
                    Dim path As String = p.ToString() & "\vlc.exe"
                    If System.IO.File.Exists(path) Then Return path
                End If
            End If
            reg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\WOW6432Node\VideoLAN\VLC")
            If reg IsNot Nothing Then
                Dim p As Object = reg.GetValue("InstallDir")
                reg.Close()
                If p IsNot Nothing Then
                    Dim path As String = p.ToString() & "\vlc.exe"
                    If System.IO.File.Exists(path) Then Return path
                End If
            End If
            'Buscando diretórios padrão
            Dim paths As String() = New String() {"C:\Program Files\VideoLAN\VLC\vlc.exe", "C:\Program Files (x86)\VideoLAN\VLC\vlc.exe", "C:\Program Files\VLC\vlc.exe", "C:\Program Files (x86)\VLC\vlc.exe"}
            For Each p As String In paths
                If System.IO.File.Exists(p) Then Return p
            Next
        Catch
        End Try
        ' Reached on no match or after a swallowed exception; the caller treats the empty string
        ' as not installed.
        Return ""
    End Function

    Private Sub btnParar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParar.Click
        Try
            ' HasExited is checked so Kill is only called on a running process; any failure here
            ' is swallowed and leaves the status label unchanged.
            If vlc IsNot Nothing AndAlso Not vlc.HasExited Then vlc.Kill()
            AxWindowsMediaPlayer1.Ctlcontrols.stop()
            ' Clearing URL after stopping unloads the current media from the embedded player
            ' control.
            AxWindowsMediaPlayer1.URL = ""
            lblStatus.Text = "Parado"
        Catch
        End Try
    End Sub

End Class
