' Empty form class declared inside the AIFP namespace.
Namespace AIFP

Public Class Form1

End Class

End Namespace
