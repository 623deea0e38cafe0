''' <summary>
''' Takes the stand-in back end that ./run.sh started away while an action runs: in its place there
''' is nothing (estado 0) or an HttpListener at the apiserver of Sierra/Url.txt that answers every
''' request with estado and cuerpo. Then the stand-in is started again as ./run.sh starts it.
''' </summary>
Friend Module BackEndDePrueba
    Private ReadOnly raiz As String = Path.GetFullPath(Path.Combine(Navegador.CarpetaSitio, ".."))

    Public Sub Con(estado As Integer, cuerpo As String, accion As Action)
        Dim pid As String = Path.Combine(raiz, ".run", "backend.pid")
        Using proceso As Process = Process.GetProcessById(CInt(File.ReadAllText(pid)))
            proceso.Kill()
            proceso.WaitForExit()
        End Using
        Dim servidor As String = File.ReadLines(Path.Combine(Navegador.CarpetaSitio, "Sierra", "Url.txt")).
            First(Function(l) l.StartsWith("apiserver")).Split("="c)(1).Trim
        Dim falso As New HttpListener
        Try
            If estado > 0 Then
                falso.Prefixes.Add(servidor)
                falso.Start()
                Task.Run(Sub()
                             While falso.IsListening
                                 Dim respuesta As HttpListenerResponse = falso.GetContext().Response
                                 respuesta.StatusCode = estado
                                 Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(cuerpo)
                                 respuesta.OutputStream.Write(bytes, 0, bytes.Length)
                                 respuesta.Close()
                             End While
                         End Sub)
            End If
            accion()
        Finally
            falso.Close()
            Dim proceso As Process = Process.Start(New ProcessStartInfo("sh", "-c ""exec mono .run/backend/Backend.exe src/Sierra/Url.txt stubs/Backend/datos.json >> .run/backend.log 2>&1 < /dev/null""") With {.WorkingDirectory = raiz, .UseShellExecute = False})
            File.WriteAllText(pid, proceso.Id.ToString)
            Dim uri As New Uri(servidor)
            For intento As Integer = 1 To 100
                Try
                    Using conexion As New Sockets.TcpClient(uri.Host, uri.Port)
                    End Using
                    Exit For
                Catch ex As Sockets.SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End Try
    End Sub
End Module
