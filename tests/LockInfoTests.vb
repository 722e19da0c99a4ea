' Port and URL are Shared, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class LockInfoTests
    ''' <summary>
    ''' DescribesARequest shows that ToString uses only UserName, IPAddress, ProductName and
    ''' ProductVersion, and that UniqueID joins MacAddress and ProductKey; MachineName and the dates
    ''' stay unset.
    ''' </summary>
    Private Shared Function Request() As LockInfo
        Dim info As New LockInfo()
        info.ProductName = "Product"
        info.ProductVersion = "2.1"
        info.ProductKey = "KEY-1"
        info.UserName = "user"
        info.IPAddress = "127.0.0.1"
        info.MacAddress = "00AABBCCDDEE"
        Return info
    End Function

    ' Configure leaves the file open when it throws, so each case writes a file of its own.
    Private Shared Function Ini(ByVal name As String, ByVal ParamArray lines() As String) As String
        ' With no lines this still creates an empty file, which empty.ini needs, and the full path
        ' returned is what Configure puts in its error message.
        IO.File.WriteAllLines(name, lines)
        Return IO.Path.GetFullPath(name)
    End Function

    <Fact>
    Public Sub DescribesARequest()
        Dim info = Request()
        Assert.Equal("00AABBCCDDEEKEY-1", info.UniqueID)
        Assert.Equal("user@127.0.0.1 using Product 2.1", info.ToString())
    End Sub

    <Fact>
    Public Sub DatesTakeWhatConvertsToADate()
        Dim info As New LockInfo()
        info.RequestDate = "2026-12-16"
        info.LastPoll = "2026-12-17"
        Assert.Equal(New Date(2026, 12, 16), info.RequestDate)
        Assert.Equal(New Date(2026, 12, 17), info.LastPoll)
        Assert.Throws(Of InvalidCastException)(Sub() info.RequestDate = "not a date")
        Assert.Throws(Of InvalidCastException)(Sub() info.LastPoll = "not a date")
    End Sub

    <Fact>
    Public Sub SetIpAndPortSetsTheSharedAddress()
        Call New LockInfo().set_ip_and_port("127.0.0.1", 3030)
        Assert.Equal(3030, LockInfo.Port)
        Assert.Equal("tcp://127.0.0.1:3030/ActiveLock.rem", LockInfo.URL)
    End Sub

    <Fact>
    Public Sub ConfigureReadsIpAndPort()
        ' Only the first two lines are used, the IP and then the port.
        LockInfo.Configure(Ini("good.ini", "127.0.0.1", "4040", "ignored"))
        Assert.Equal(4040, LockInfo.Port)
        Assert.Equal("tcp://127.0.0.1:4040/ActiveLock.rem", LockInfo.URL)
    End Sub

    <Fact>
    Public Sub ConfigureRejectsBadFiles()
        For Each file In {Ini("empty.ini"), Ini("no-port.ini", "127.0.0.1")}
            ' A file that is empty or lacks a port line gives a NullReferenceException whose
            ' message names the file's full path.
            Assert.Contains(file, Assert.Throws(Of NullReferenceException)(Sub() LockInfo.Configure(file)).Message)
        Next
        LockInfo.Configure(Ini("good.ini", "127.0.0.1", "4040"))
        ' A port that is not a number throws, and the assertions below require that neither the
        ' bad file's IP nor its port is kept.
        Assert.Throws(Of InvalidCastException)(Sub() LockInfo.Configure(Ini("bad-port.ini", "127.0.0.2", "port")))
        Assert.Equal(4040, LockInfo.Port)
        Assert.Equal("tcp://127.0.0.1:4040/ActiveLock.rem", LockInfo.URL)
    End Sub

    <Fact>
    Public Sub RequestCrossesTheWire()
        Dim channel As New TcpChannel(New Hashtable() From {{"port", 20211}, {"bindTo", "127.0.0.1"}}, Nothing, Nothing)
        ChannelServices.RegisterChannel(channel, False)
        Try
            RemotingConfiguration.RegisterWellKnownServiceType(GetType(LicenseServer.LicenseServer), LockInfo.URI, WellKnownObjectMode.Singleton)
            ' This points the shared URL at the channel opened above.
            Call New LockInfo().set_ip_and_port("127.0.0.1", 20211)
            Dim server As iLicense = Activator.GetObject(GetType(iLicense), LockInfo.URL)
            Dim info = Request()
            ' The stub refuses every request with "Refused: " plus the request's ToString, so
            ' equality shows the LockInfo reached the server with those fields intact.
            Assert.Equal("Refused: " & info.ToString(), server.Validate(info))
            Assert.False(server.Verify(info))
        Finally
            ChannelServices.UnregisterChannel(channel)
        End Try
    End Sub
End Class
