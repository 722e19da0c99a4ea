''' <summary>
''' Stand-in for the licence server, which is another program and not part of this library.
''' It serves iLicense at LockInfo.URI on LockInfo.Port and always refuses.
''' </summary>
Public Class LicenseServer
    Inherits MarshalByRefObject
    Implements iLicense

    Private Function Refuse(ByVal call_name As String, ByVal RequestData As LockInfo) As String
        Console.WriteLine(call_name & ": " & RequestData.ToString())
        Return "Refused: " & RequestData.ToString()
    End Function

    Public Function Validate(ByVal RequestData As LockInfo) As String Implements iLicense.Validate
        Return Refuse("Validate", RequestData)
    End Function

    Public Function Acquire(ByVal RequestData As LockInfo, ByVal limited_mode As Boolean) As String Implements iLicense.Acquire
        Return Refuse("Acquire", RequestData)
    End Function

    Public Function Verify(ByVal RequestData As LockInfo) As Boolean Implements iLicense.Verify
        Refuse("Verify", RequestData)
        Return False
    End Function

    Public Sub Release(ByVal RequestData As LockInfo) Implements iLicense.Release
        Console.WriteLine("Release: " & RequestData.ToString())
    End Sub

    Public Function GetRegisteredLevel(ByVal public_key As String) As String Implements iLicense.GetRegisteredLevel
        Console.WriteLine("GetRegisteredLevel: " & public_key)
        Return "No registered level for " & public_key
    End Function

    Public Function GetRegisteredLevel_s(ByVal public_key As String) As String Implements iLicense.GetRegisteredLevel_s
        Console.WriteLine("GetRegisteredLevel_s: " & public_key)
        Return "No registered level for " & public_key
    End Function

    Public Shared Sub Main(ByVal args() As String)
        LockInfo.Configure(args(0))
        ChannelServices.RegisterChannel(New TcpChannel(LockInfo.Port), False)
        RemotingConfiguration.RegisterWellKnownServiceType(GetType(LicenseServer), LockInfo.URI, WellKnownObjectMode.Singleton)
        Console.WriteLine("Stand-in licence server at " & LockInfo.URL)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
