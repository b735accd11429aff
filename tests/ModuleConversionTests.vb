''' <summary>Job 6b: modules converted behind the licence, as Translate_Modules joins them.</summary>
<Collection("Main window")>
Public Class ModuleConversionTests

    <Fact>
    Public Sub WritesEveryFieldAndProcedure()
        Dim run As New Conversion(Conversion.Module("modUtils", "
Option Compare Database
Option Explicit
Global Const APP_NAME As String = ""Shop""
Dim mCount As Integer

Public Function Add_Tax(amount As Double) As Double
    Add_Tax = amount * 1.2
End Function

Public Sub CountUp()
    mCount = mCount + 1
End Sub

Private Sub Reset()
    mCount = 0
End Sub

Public Function Greeting(who As String) As String
    Greeting = ""Hello "" & who
End Function"))
        run.Convert({}, {"modUtils"})

        Dim code As String = run.Output("modUtils.vb")
        Assert.Matches("Friend\s+Const APP_NAME\s+As\s+String = ""Shop""", code)
        Assert.Matches("Private mCount\s+As\s+Integer", code)
        Assert.Contains("Function Add_Tax(ByVal amount As Double)", code)
        Assert.Contains("Add_Tax = amount * 1.2", code)
        Assert.Matches("Friend Overridable Sub CountUp\s", code)
        Assert.Contains("mCount = mCount + 1", code)
        Assert.Matches("Private Sub Reset\s", code)
        Assert.Contains("Function Greeting(ByVal who As String)", code)
    End Sub
End Class
