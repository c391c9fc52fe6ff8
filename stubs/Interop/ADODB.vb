' Stand-in for the ADODB interop assembly (Microsoft ActiveX Data Objects), which no registry serves.
' It holds only the types and members that the suite's files name.
Namespace ADODB
End Namespace
