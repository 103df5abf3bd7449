' Stand-in for the CAD program's automation interface (ZWCAD): the drawing, its application's
' version and the utility that turns a number into text.
Imports System.Globalization

Namespace ZWCAD

    Public Enum ZcUnits
        zcDecimal = 2
    End Enum

    Public Class ZcadDocument
        Public ReadOnly Property Application As New ZcadApplication
        Public ReadOnly Property Utility As New ZcadUtility
    End Class

    Public Class ZcadApplication
        Public ReadOnly Property Version As String = GetType(ZcadApplication).Assembly.GetName().Version.ToString()
    End Class

    Public Class ZcadUtility
        ''' <summary>
        ''' Decimal units: the value rounded to exactly Precision decimals, with a point.
        ''' </summary>
        Public Function RealToString(Value As Double, Unit As ZcUnits, Precision As Integer) As String
            Return Value.ToString("F" & Precision, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
