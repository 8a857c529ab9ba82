Imports System.Net.Sockets
Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Xml


Public Class handlerequest
    Public tcpclient As TcpClient
    Sub start()
        Dim bs As New BufferedStream(tcpclient.GetStream)
        Dim tb As New XmlTextWriter(bs, System.Text.Encoding.UTF8)
        tb.WriteStartDocument()
        ' create root element
        tb.WriteStartElement("myroot")
        ' create element
        tb.WriteStartElement("child")
        ' add new attribute to element
        tb.WriteAttributeString("myattr", "my attr value")
        ' set inner text to element
        tb.WriteString("My value")
        ' close element and root
        tb.WriteEndElement()
        tb.WriteEndElement()
        tb.WriteEndDocument()
        ' The document is still buffered here; it reaches the network on Flush.
        Try
            tb.Flush()
            ' Closing the writer also closes the buffered and network streams, which ends the
            ' client's connection.
            tb.Close()
            Console.WriteLine("XML document delivered")
        Catch ex As IOException
            ' The client left before the document was sent; only this request ends.
            Console.WriteLine("XML document not delivered: " & ex.Message)
        Finally
            tcpclient.Close()
        End Try
    End Sub
End Class
Module Module1
Dim s As TcpListener
<STAThread>
Sub Main()
    s = New TcpListener(8080)
    s.Start()
    Dim mythread As Thread
    Console.WriteLine("Waiting for connections")
    ' Never exits; each client gets its own thread, so a slow client does not hold up
    ' accepting others.
    Do
        Dim tcp As TcpClient = s.AcceptTcpClient
        Console.WriteLine("connection received")
        Dim hr As New handlerequest
        mythread = New Thread(AddressOf hr.start)
        ' Must be set before mythread.Start(), or start() would read a Nothing client.
        hr.tcpclient = tcp
        mythread.Start()
    Loop
End Sub
End Module
