Imports System.Reflection

''' <summary>
''' Runs every public method marked Test of this assembly's fixtures, in the program's own
''' process layout (TalvoZo.exe and its config beside this exe), on one STA thread as WinForms
''' wants, and ends with the line "N passed, N failed".
''' </summary>
Module Program
    <STAThread()>
    Function Main(ByVal args() As String) As Integer
        Dim iPassed As Integer = 0
        Dim iFailed As Integer = 0
        For Each objType As Type In GetType(Program).Assembly.GetTypes().Where(Function(t) t.GetCustomAttributes(GetType(TestFixtureAttribute), False).Any()).OrderBy(Function(t) t.Name)
            For Each objMethod As MethodInfo In objType.GetMethods().Where(Function(m) m.GetCustomAttributes(GetType(TestAttribute), False).Any()).OrderBy(Function(m) m.Name)
                If args.Length > 0 AndAlso Not (objType.Name & "." & objMethod.Name).Contains(args(0)) Then Continue For
                Dim objFixture As Object = Activator.CreateInstance(objType)
                ' NUnit keeps an assertion's failure in the current result: each test starts a new one.
                Internal.TestExecutionContext.CurrentContext.CurrentResult = New Internal.TestCaseResult(New Internal.TestMethod(New Internal.MethodWrapper(objType, objMethod)))
                Try
                    For Each objSetUp As MethodInfo In objType.GetMethods().Where(Function(m) m.GetCustomAttributes(GetType(SetUpAttribute), True).Any())
                        objSetUp.Invoke(objFixture, Nothing)
                    Next
                    objMethod.Invoke(objFixture, Nothing)
                    iPassed += 1
                    Console.WriteLine("PASS " & objType.Name & "." & objMethod.Name)
                Catch ex As TargetInvocationException
                    iFailed += 1
                    Console.WriteLine("FAIL " & objType.Name & "." & objMethod.Name & ": " & ex.InnerException.ToString)
                End Try
            Next
        Next
        Console.WriteLine(iPassed & " passed, " & iFailed & " failed")
        Return If(iFailed = 0, 0, 1)
    End Function
End Module
