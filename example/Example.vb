''' <summary>
''' A licence client: Example.exe ini_file product version key
''' </summary>
Module Example
    ''' <summary>
    ''' Fewer than four arguments makes the first args index that is out of range throw, before
    ''' anything else happens.
    ''' </summary>
    Sub Main(ByVal args() As String)
        ' Configure must run before LockInfo.URL is read for the proxy, since it sets the shared
        ' address from the ini file.
        LockInfo.Configure(args(0))
        Dim info As New LockInfo()
        info.ProductName = args(1)
        info.ProductVersion = args(2)
        info.ProductKey = args(3)
        info.UserName = Environment.UserName
        info.MachineName = Environment.MachineName
        ' Only the first address the resolver returns is used, and it may be IPv4 or IPv6.
        info.IPAddress = Dns.GetHostAddresses(Dns.GetHostName())(0).ToString()
        ' OrderBy on a Boolean sorts False before True, so non-loopback interfaces come first and
        ' loopback is taken only when nothing else exists.
        info.MacAddress = NetworkInterface.GetAllNetworkInterfaces().OrderBy(Function(n) n.NetworkInterfaceType = NetworkInterfaceType.Loopback).First().GetPhysicalAddress().ToString()
        info.RequestDate = Now
        info.LastPoll = Now
        ' GetObject only builds a proxy; a server that cannot be reached first fails at the
        ' Validate call.
        Dim server As iLicense = Activator.GetObject(GetType(iLicense), LockInfo.URL)
        Console.WriteLine("Validate: " & server.Validate(info))
        Console.WriteLine("Acquire: " & server.Acquire(info, False))
        Console.WriteLine("Verify: " & server.Verify(info))
        Console.WriteLine("GetRegisteredLevel: " & server.GetRegisteredLevel(info.ProductKey))
        Console.WriteLine("GetRegisteredLevel_s: " & server.GetRegisteredLevel_s(info.ProductKey))
        server.Release(info)
        Console.WriteLine("Released " & info.UniqueID)
    End Sub
End Module
