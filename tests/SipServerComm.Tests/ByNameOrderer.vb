Imports Xunit.Abstractions
Imports Xunit.Sdk

''' <summary>
''' Runs a class's tests in the order of their names. The client keeps one transport for the whole
''' process, so the test that makes it switch transports has to come last.
''' </summary>
Public Class ByNameOrderer
    Implements ITestCaseOrderer

    Public Function OrderTestCases(Of TTestCase As ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements ITestCaseOrderer.OrderTestCases
        Return testCases.OrderBy(Function(t) t.TestMethod.Method.Name)
    End Function

End Class
