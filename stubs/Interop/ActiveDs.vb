' Stand-in for the ActiveDs interop assembly (Active DS Type Library), which no registry serves.
' It holds only the types and members that the suite's files name.
Namespace ActiveDs
End Namespace
