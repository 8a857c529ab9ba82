Public Class handlerequest

    Public tcpclient As System.Net.Sockets.TcpClient

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Runs on its own thread, once per connection. tcpclient must already be set when this
    ''' starts.
    ''' </summary>
    Sub start()
        Dim s As New System.IO.BufferedStream(tcpclient.GetStream())        'make a buffer for the transport stream
        Dim c As New ClassToSerialize.MyClass1()                            'create the class for serialisation
        c.DateOfBirth = New Date(2000, 12, 12)                               'assign some data
        c.Name = "john"

        Dim f As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()   'create a binary formatter
        Try
            f.Serialize(s, c)                                                           'write the object to the stream

            ' Push the buffered serialized bytes out to the network before closing.
            s.Flush()                                                       'flush and close the stream
            ' Closing the buffered stream also closes the network stream beneath it.
            s.Close()
            Console.WriteLine("class1 delivered")
        Catch ex As System.IO.IOException
            ' The client left before the object was sent; only this request ends.
            Console.WriteLine("class1 not delivered: " & ex.Message)
        Finally
            tcpclient.Close()                                               'close the connection on every path
        End Try
    End Sub

End Class
