' Stand-in for the CAD program's .NET API (ZwSoft.ZwCAD.ApplicationServices): the application and
' its open drawing, as far as the plug-in reaches them.
Namespace ZwSoft.ZwCAD.ApplicationServices

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

    Public Class DocumentCollection
        ''' <summary>
        ''' The stand-in starts with one new drawing open, as the CAD program does.
        ''' </summary>
        Public ReadOnly Property MdiActiveDocument As New Document
    End Class

    Public Class Document
        Public ReadOnly Property ZcadDocument As New Global.ZWCAD.ZcadDocument
    End Class

End Namespace
