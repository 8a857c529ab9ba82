Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml

Public Class ServerTests

    <Fact>
    Public Sub XmlServerSendsTheDocumentToEachClient()
        Using server As New ServerRun("ServerSendxmlusingxmlwriter.exe")
            ' Two connections in a row show the server keeps accepting after serving the first
            ' client.
            For connection = 1 To 2
                Dim document As New XmlDocument()
                ' Receive reads until the server closes the connection, so the whole document is
                ' loaded.
                document.Load(server.Receive())
                Dim child = document.DocumentElement("child")
                Assert.Equal("myroot", document.DocumentElement.Name)
                Assert.Equal("my attr value", child.GetAttribute("myattr"))
                Assert.Equal("My value", child.InnerText)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SerializingServerSendsMyClass1()
        Using server As New ServerRun("Servercreateobjectserializeitand.exe")
            ' BinaryFormatter needs the ClassToSerialize assembly loaded to rebuild the sent
            ' object.
            Dim sent = CType(New BinaryFormatter().Deserialize(server.Receive()), ClassToSerialize.MyClass1)
            Assert.Equal("john", sent.Name)
            Assert.Equal(New Date(2000, 12, 12), sent.DateOfBirth)
        End Using
    End Sub

    <Fact>
    Public Sub SerializingServerGoesOnAfterAClientLeavesFirst()
        ' Port 8080 is fixed, which is why ServerRun turns off parallel tests.
        Using server As New ServerRun("Servercreateobjectserializeitand.exe")
            Using leaving As New TcpClient("localhost", 8080)
                leaving.LingerState = New LingerOption(True, 0)     ' closing resets the connection
            End Using
            ' The pause gives the server time to meet the reset connection and return to accepting
            ' before the next client connects.
            Threading.Thread.Sleep(500)
            Dim sent = CType(New BinaryFormatter().Deserialize(server.Receive()), ClassToSerialize.MyClass1)
            Assert.Equal("john", sent.Name)
        End Using
    End Sub
End Class
