' Stand-in for the CAD program's .NET API (ZwSoft.ZwCAD.DatabaseServices): the argument list that
' the command line hands to a LISP function. The plug-in reads none of it.
Namespace ZwSoft.ZwCAD.DatabaseServices

    Public Class ResultBuffer
    End Class

End Namespace
