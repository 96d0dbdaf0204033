''' <summary>
''' xUnit tests that exercise the TorleNor client pointed at localhost, each building its own
''' instance through Client, so no state is shared between tests. FreePort supplies a loopback port
''' that nothing is listening on, so network calls are expected to fail with MIVIROException. The
''' tests pin the exact messages for credential and attachment checks, and the operation prefix each
''' failed call adds. They also check that XML deserialization of QueryFaxResponse sets
''' lastDeliveryDateSpecified. Finally, they call the private getFaxdatafiles helper through
''' reflection to check how attachments map to Data entries.
''' </summary>
Public Class TorleNorTests

    Private Shared Function Client(ByVal email As String, ByVal password As String, ByVal port As Integer) As Global.TorleNor.TorleNor
        Dim c As New Global.TorleNor.TorleNor()
        c.Host = "localhost"
        c.Port = port
        c.emailAddress = email
        c.Password = password
        Return c
    End Function

    ''' <summary>
    ''' Binding to port 0 lets the OS pick an unused port, and the port number is read after Start.
    ''' Stop then releases it before the client connects there.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim listener As New System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, System.Net.IPEndPoint).Port
        listener.Stop()
    End Function

    <Fact>
    Public Sub EmptyCredentialsAreRejectedBeforeAnyCall()
        ' The port never matters here, because both calls are expected to throw on a blank
        ' credential before connecting: queryFax checks the email, KillFaxResponse the password.
        Dim noEmail = Assert.Throws(Of MIVIROException)(Sub() Client("", "secret", 8443).queryFax("UC1"))
        Assert.Equal("Invalid connection Email address", noEmail.Message)
        Dim noPassword = Assert.Throws(Of MIVIROException)(Sub() Client("user@localhost", "", 8443).KillFaxResponse("UC1"))
        Assert.Equal("Invalid connection password", noPassword.Message)
    End Sub

    <Fact>
    Public Sub SendFaxNeedsReadableAttachments()
        Dim c = Client("user@localhost", "secret", FreePort())
        ' An empty list gets its own message, without the "Send Fax Exception" prefix that a
        ' failed file read carries.
        Dim none = Assert.Throws(Of MIVIROException)(Function() c.sendFax("5551234", "", "UC1", "", "", "", "", "", "", New List(Of FileInfo)()))
        Assert.Equal("Exception: attachments must be present to fax.", none.Message)

        ' A fresh GUID name in the temp folder gives a path that does not exist, and the expected
        ' message quotes its full path.
        Dim missing As New FileInfo(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".pdf"))
        Dim unreadable = Assert.Throws(Of MIVIROException)(Function() c.sendFax("5551234", "", "UC1", "", "", "", "", "", "", New List(Of FileInfo) From {missing}))
        Assert.Equal("Send Fax Exception: File " & missing.FullName & " could not be properly read into buffer", unreadable.Message)
    End Sub

    <Fact>
    Public Sub FailedCallsCarryTheirOperationPrefix()
        Dim c = Client("user@localhost", "secret", FreePort())
        ' GetTempFileName creates a real empty file, and Finally deletes it even when an assertion
        ' fails.
        Dim file As String = Path.GetTempFileName()
        Try
            Assert.StartsWith("Query Fax Exception: ", Assert.Throws(Of MIVIROException)(Function() c.queryFax("UC1")).Message)
            Assert.StartsWith("Send Fax Exception: ", Assert.Throws(Of MIVIROException)(Function() c.sendFax("5551234", "", "UC1", "", "", "", "", "", "", New List(Of FileInfo) From {New FileInfo(file)})).Message)
            Assert.StartsWith("Kill Fax Exception: ", Assert.Throws(Of MIVIROException)(Function() c.KillFaxResponse("UC1")).Message)
            Assert.StartsWith("Resend Fax Exception: ", Assert.Throws(Of MIVIROException)(Function() c.resendFaxResponse("UC1", "5551234")).Message)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub AQueryReplyWithADeliveryDateMarksItSpecified()
        Dim xml As String = "<QueryFaxResponse><status>Sent</status><lastDeliveryDate>2026-12-15T03:10:53Z</lastDeliveryDate></QueryFaxResponse>"
        Dim reply = CType(New System.Xml.Serialization.XmlSerializer(GetType(QueryFaxResponse)).Deserialize(New StringReader(xml)), QueryFaxResponse)
        Assert.True(reply.lastDeliveryDateSpecified)
        ' ToUniversalTime keeps the comparison independent of the DateTimeKind the serializer
        ' assigns.
        Assert.Equal(New DateTime(2026, 12, 15, 3, 10, 53, DateTimeKind.Utc), reply.lastDeliveryDate.ToUniversalTime())
    End Sub

    <Fact>
    Public Sub EachAttachmentFillsOneSlotInOrder()
        Dim files As New List(Of FileInfo) From {New FileInfo(Path.GetTempFileName()), New FileInfo(Path.GetTempFileName())}
        Try
            ' Only the second file gets content, so the result shows both the slot order and that
            ' an empty file yields "".
            System.IO.File.WriteAllText(files(1).FullName, "page")
            ' getFaxdatafiles is private and Shared, so it is found with NonPublic Or Static and
            ' invoked with Nothing as the target.
            Dim getFaxdatafiles = GetType(Global.TorleNor.TorleNor).GetMethod("getFaxdatafiles", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            Dim list = CType(getFaxdatafiles.Invoke(Nothing, New Object() {files}), Data())
            Assert.Equal(2, list.Length)
            Assert.Equal("", list(0).fileContent)
            ' For "page" the expected string is "cGFnZQ==".
            Assert.Equal(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes("page")), list(1).fileContent)
        Finally
            files.ForEach(Sub(f) f.Delete())
        End Try
    End Sub
End Class
