Imports System.Reflection

''' <summary>
''' Runs every xunit Fact of this assembly on this one thread, which is the wizard's UI thread, and
''' prints one line a test and the summary. Facts marked with the trait Start=dbinstall run only
''' when "/dbinstall" is on the command line (the database-only start), the others only without it.
''' </summary>
Module TestRunner

    Function Main(args() As String) As Integer
        Dim dbonly As Boolean = Environment.CommandLine.IndexOf("/dbinstall") >= 0
        Dim filter As String = args.FirstOrDefault(Function(a) Not a.StartsWith("/"))
        Dim passed, failed As Integer
        For Each t In GetType(TestRunner).Assembly.GetTypes().OrderBy(Function(x) x.FullName)
            For Each m In t.GetMethods().Where(Function(x) x.GetCustomAttributes(GetType(FactAttribute), True).Any()).OrderBy(Function(x) x.MetadataToken)
                Dim name As String = t.Name & "." & m.Name
                Dim traits = t.GetCustomAttributesData().Concat(m.GetCustomAttributesData()).Where(Function(a) a.AttributeType Is GetType(TraitAttribute))
                If traits.Any(Function(a) CStr(a.ConstructorArguments(1).Value) = "dbinstall") <> dbonly Then Continue For
                If filter IsNot Nothing AndAlso name.IndexOf(filter, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                Try
                    m.Invoke(Activator.CreateInstance(t), Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & name & ": " & ex.InnerException.ToString())
                End Try
            Next
        Next
        Console.WriteLine(String.Format("{0} passed, {1} failed", passed, failed))
        Return If(failed > 0 OrElse passed = 0, 1, 0)
    End Function

End Module
