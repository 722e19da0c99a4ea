''' <summary>
''' Defines license operations on a LockInfo request (validate, acquire with an optional limited
''' mode, verify and release), plus registered-level lookups by public key.
''' </summary>
Public Interface iLicense
  Function Validate(ByVal RequestData As LockInfo) As String
  Function Acquire(ByVal RequestData As LockInfo, ByVal limited_mode As Boolean) As String
  Function Verify(ByVal RequestData As LockInfo) As Boolean
  Sub Release(ByVal RequestData As LockInfo)

    Function GetRegisteredLevel(ByVal public_key As String) As String
    Function GetRegisteredLevel_s(ByVal public_key As String) As String
End Interface
