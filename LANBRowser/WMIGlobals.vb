''' <summary>
''' Holds shared WMI connection settings: namespace, credentials, impersonation level text, an
''' authentication on/off flag and query parameters.
''' </summary>
Module WMIGlobals
    Public WMInamespace As String = "ROOT\Cimv2"
    Public Username As String = "Administrator"
    Public UserPass As String = "<PASSWORD>"
    Public Impersonationlevelstring As String = "{Impersonationlevel = impersonate}"
    Public UseAuthentication As Boolean = False
    Public WMIQueryParameters As String = String.Empty
End Module
