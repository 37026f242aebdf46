Imports System.Runtime.CompilerServices

Namespace My.Resources
End Namespace
