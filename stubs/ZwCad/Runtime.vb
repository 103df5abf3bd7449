' Stand-in for the CAD program's .NET API (ZwSoft.ZwCAD.Runtime): the attribute that marks a
' plug-in method as a LISP function.
Namespace ZwSoft.ZwCAD.Runtime

    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class LispFunctionAttribute
        Inherits Attribute

        ''' <summary>
        ''' The name the command line calls the function by.
        ''' </summary>
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
