Public Class FormTests
    Implements IDisposable

    Private ReadOnly _form As New Form1

    Public Sub New()
        _form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
    End Sub

    <Fact>
    Public Sub StartShowsTitleStatusAndColumns()
        Assert.Equal("Radios.ru", _form.Text)
        Assert.Equal("Готов", _form.lblStatus.Text)
        Assert.Equal({"Name", "Country", "Tags", "Bitrate"}, _form.lstEstacoes.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
    End Sub

    <Fact>
    Public Sub StopStopsThePlayerAndEmptiesItsUrl()
        _form.AxWindowsMediaPlayer1.URL = "http://rock.example/stream.mp3"
        _form.btnParar.PerformClick()
        Assert.False(_form.AxWindowsMediaPlayer1.Playing)
        Assert.Equal("", _form.AxWindowsMediaPlayer1.URL)
        Assert.Equal("Parado", _form.lblStatus.Text)
    End Sub

End Class
