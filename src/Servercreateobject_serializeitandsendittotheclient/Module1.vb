Module Module1

    Dim s As System.Net.Sockets.TcpListener
    Sub Main()
        Dim c As Sockets.TcpClient
        ' Listen on port 8080 on any local address.
        s = New Sockets.TcpListener(8080)                               'creatge the listener
        s.Start()                                                       'start the listener
        Console.WriteLine("Waiting for connections")
        ' Never exits, so accepting resumes at once while each client is served on its own
        ' thread.
        While (1)

            c = s.AcceptTcpClient()
            Console.WriteLine("connection received")
            Dim r As New handlerequest()                                'create the request
            Dim t As New System.Threading.Thread(AddressOf r.start)     'create a thread to proces the request
            ' Must happen before t.Start so start never reads an empty tcpclient.
            r.tcpclient = c                                             'set the tcp client for this request
            t.Start()                                                   'strt the request
        End While
    End Sub

End Module
