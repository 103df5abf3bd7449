' Stand-in for the CAD program's command line: ZwCad.exe PLUGIN.dll FUNCTION [SETTINGS.reg ...]
' imports each .reg file into the registry, loads the plug-in, runs the method marked
' <LispFunction(FUNCTION)> and prints the number it returns on its last line.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Runtime

Public Module Program

    <STAThread>
    Public Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: ZwCad.exe PLUGIN.dll FUNCTION [SETTINGS.reg ...]")
            Return 2
        End If
        For Each settings In args.Skip(2)
            ImportRegFile(settings)
        Next
        Dim pluginPath = Path.GetFullPath(args(0))
        ' The plug-in's own libraries lie beside it, as in the CAD program's plug-in folder.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim candidate = Path.Combine(Path.GetDirectoryName(pluginPath), New AssemblyName(e.Name).Name & ".dll")
                Return If(File.Exists(candidate), Assembly.LoadFrom(candidate), Nothing)
            End Function
        Dim method = FindLispFunction(Assembly.LoadFrom(pluginPath), args(1))
        If method Is Nothing Then
            Console.Error.WriteLine("Unknown function: " & args(1))
            Return 1
        End If
        Dim target = If(method.IsStatic, Nothing, Activator.CreateInstance(method.DeclaringType))
        Console.WriteLine(method.Invoke(target, {New ResultBuffer()}))
        Return 0
    End Function

    ''' <summary>
    ''' LISP names are not case sensitive.
    ''' </summary>
    Public Function FindLispFunction(plugin As Assembly, name As String) As MethodInfo
        Return plugin.GetTypes().SelectMany(Function(t) t.GetMethods()).FirstOrDefault(
            Function(m) m.GetCustomAttributes(GetType(LispFunctionAttribute), False).Cast(Of LispFunctionAttribute)().
                Any(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>
    ''' What Windows does with a .reg file: each [key] section is created and its "name"="string"
    ''' values are set.
    ''' </summary>
    Public Sub ImportRegFile(fileName As String)
        Dim key As String = Nothing
        Dim value = New Regex("^""((?:[^""\\]|\\.)*)""=""((?:[^""\\]|\\.)*)""$")
        For Each line In File.ReadAllLines(fileName).Select(Function(l) l.Trim())
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                key = line.Substring(1, line.Length - 2)
                Continue For
            End If
            Dim m = value.Match(line)
            If key Is Nothing OrElse Not m.Success Then Continue For
            Registry.SetValue(key, Unescape(m.Groups(1).Value), Unescape(m.Groups(2).Value))
        Next
    End Sub

    Private Function Unescape(text As String) As String
        Return Regex.Replace(text, "\\(.)", "$1")
    End Function

End Module
