' Stand-in for the VLC media player, which is not rebuilt here: it plays nothing, and records the
' address it is started with, printed and added as a line to received.txt beside it. Then it keeps
' running, as VLC does while it plays, until it is ended.
Module Program

    Sub Main(ByVal args As String())
        Dim address As String = String.Join(" ", args)
        Console.WriteLine("VLC stand-in received: " & address)
        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "received.txt"), address & vbLf)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
