Imports System.Reflection
Imports Xunit.Abstractions
Imports Xunit.Sdk

<Assembly: TestFramework("BlastStation.Tests.OneTest", "BlastStation.Tests")>

''' <summary>
''' The program opens the first command-line argument that does not start with "/" as a job, so
''' the runner is started with the test assembly's full path alone and the test to run is named
''' by BS_TEST (Class.Method). tests/run starts one runner per test, each with its own empty home.
''' </summary>
Public Class OneTest
    Inherits XunitTestFramework

    Public Sub New(ByVal sink As IMessageSink)
        MyBase.New(sink)
    End Sub

    Protected Overrides Function CreateExecutor(ByVal name As AssemblyName) As ITestFrameworkExecutor
        Return New Executor(name, SourceInformationProvider, DiagnosticMessageSink)
    End Function

    Private Class Executor
        Inherits XunitTestFrameworkExecutor

        Public Sub New(ByVal name As AssemblyName, ByVal source As ISourceInformationProvider, ByVal sink As IMessageSink)
            MyBase.New(name, source, sink)
        End Sub

        Protected Overrides Sub RunTestCases(ByVal testCases As IEnumerable(Of IXunitTestCase), ByVal sink As IMessageSink, ByVal options As ITestFrameworkExecutionOptions)
            Dim wanted As String = Environment.GetEnvironmentVariable("BS_TEST")
            Dim chosen As New List(Of IXunitTestCase)
            For Each t As IXunitTestCase In testCases
                If wanted Is Nothing OrElse t.TestMethod.TestClass.Class.Name.EndsWith("." & wanted.Substring(0, wanted.LastIndexOf("."))) AndAlso t.TestMethod.Method.Name = wanted.Substring(wanted.LastIndexOf(".") + 1) Then chosen.Add(t)
            Next
            MyBase.RunTestCases(chosen, sink, options)
        End Sub
    End Class
End Class
