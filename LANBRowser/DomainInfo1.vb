''' <summary>
''' Events of a workgroup/domain lookup, as frmDomainCfg and frmDomainCfg2 handle them:
''' LookupFailed(name, win32 error code), Info(message), WorkGroupInfo(name),
''' NT4DomainInfo(name), ADDomainInfo(name, DNS name).
''' </summary>
Public Class DomainInfo1
    Public Event LookupFailed(ByVal Name As String, ByVal eCode As String)
    Public Event Info(ByVal s As String)
    Public Event WorkGroupInfo(ByVal name As String)
    Public Event NT4DomainInfo(ByVal name As String)
    Public Event ADDomainInfo(ByVal name As String, ByVal DNSName As String)
End Class
