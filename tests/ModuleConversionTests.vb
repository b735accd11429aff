''' <summary>Modules converted behind the licence, as Translate_Modules joins them.</summary>
<Collection("Main window")>
Public Class ModuleConversionTests

    <Fact>
    Public Sub WritesEveryFieldAndProcedure()
        ' The module mixes Global and Dim declarations, with and without types, and has two names
        ' on one Dim line. It also declares parameters with no ByVal or ByRef, uses Optional
        ' ByRef, and calls Execute on a Database.
        Dim run As New Conversion(Conversion.Module("modUtils", "
Option Compare Database
Option Explicit
Global Const APP_NAME As String = ""Shop""
Dim mCount As Integer
Dim lastName As String
Dim castList As Variant
Dim lastVisit
Dim basket As Integer, lastOrder As Variant
Global gDatabase As String
Global gAlias As Variant
Global Const BASE_RATE As Variant = 5

Public Function Add_Tax(amount As Double) As Double
    Add_Tax = amount * 1.2
End Function

Public Sub CountUp()
    mCount = mCount + 1
End Sub

' Sets the count
Public Sub Count(ByVal n As Long, Optional ByRef total As Double)
    mCount = n
End Sub
Private Sub Reset()
    Dim myDb As Database
    Set myDb = CurrentDb
    myDb.Execute ""DELETE FROM Orders""
End Sub

Public Function Greeting(who As String) As String
    Greeting = ""Hello "" & who
End Function"))
        run.Convert({}, {"modUtils"})

        Dim code As String = run.Output("modUtils.vb")
        ' Global becomes Friend.
        Assert.Matches("Friend\s+Const APP_NAME\s+As\s+String = ""Shop""", code)
        ' Dim at module level becomes Private.
        Assert.Matches("Private mCount\s+As\s+Integer", code)
        ' Names holding "as" keep it: only the word As splits a declaration.
        Assert.Matches("Private lastName\s+As\s+String", code)
        Assert.Matches("Private castList\s+As\s+Variant", code)
        ' Dim lastVisit gives no type and comes out as Variant.
        Assert.Matches("Private lastVisit\s+As\s+Variant", code)
        Assert.Matches("Private basket\s+As\s+Integer", code)
        ' Each name of a two-name Dim gets a declaration of its own, with its own type.
        Assert.Matches("Private\s+lastOrder\s+As\s+Variant", code)
        Assert.Matches("Friend\s+gDatabase\s+As\s+String", code)
        Assert.Matches("Friend\s+gAlias\s+As\s+Variant", code)
        Assert.Matches("Const\s+BASE_RATE\s", code)
        ' A parameter with neither ByVal nor ByRef comes out as ByVal.
        Assert.Contains("Function Add_Tax(ByVal amount As Double)", code)
        Assert.Contains("Add_Tax = amount * 1.2", code)
        ' Public Sub becomes Friend Overridable Sub.
        Assert.Matches("Friend Overridable Sub CountUp\s", code)
        Assert.Contains("mCount = mCount + 1", code)
        Assert.Matches("Private Sub Reset\s", code)
        Assert.Contains("Sub Count(ByVal n As Long, ByVal total As Double)", code)
        ' Reset follows Count with no blank line between them.
        Assert.Equal(1, Regex.Matches(code, "Sub Reset\b").Count)
        ' myDb.Execute comes out as a call to ExecuteNonQuery with the same SQL.
        Assert.Contains("ExecuteNonQuery (""DELETE FROM Orders"")", code)
        Assert.Contains("Function Greeting(ByVal who As String)", code)
    End Sub

    ''' <summary>Generic DAL, the default tick: what a first open writes is declared.</summary>
    <Fact>
    Public Sub GenericDalDeclaresEachRecordsetOnItsFirstOpen()
        ' CountAll opens the same recordset twice, and AddCustomer opens a table by name.
        Dim run As New Conversion(Conversion.Module("modData", "
Public Function CountAll() As Long
    Dim rs As Recordset
    Set rs = CurrentDb.OpenRecordset(""SELECT COUNT(*) AS Total FROM Customers"")
    CountAll = rs!Total
    Set rs = CurrentDb.OpenRecordset(""SELECT COUNT(*) AS Total FROM Orders"")
    CountAll = CountAll + rs!Total
End Function

Public Sub AddCustomer()
    Dim rs As Recordset
    Set rs = CurrentDb.OpenRecordset(""Customers"")
    rs.AddNew
    rs!CustName = ""New""
    rs.Update
End Sub"))
        run.Convert({}, {"modData"})

        Dim code As String = run.Output("modData.vb")
        ' The output is cut at the first "AddCustomer", so the checks apply to each procedure
        ' apart. This assumes CountAll is written first.
        Dim countAll As String = code.Substring(0, code.IndexOf("AddCustomer"))
        ' The Dataset is declared once, although rs is opened twice.
        Assert.Equal(1, Regex.Matches(countAll, "Dim myDSrs as new Dataset\(\)").Count)
        Assert.Contains("Dim myDRrs As DataRow", countAll)
        ' The second open assigns the same Dataset through GetDataSet with the table name
        ' "myTable".
        Assert.Contains("myDSrs = GetDataSet(""SELECT COUNT(*) AS Total FROM Orders"",""myTable"")", countAll)
        Dim addCustomer As String = code.Substring(code.IndexOf("AddCustomer"))
        ' The table open declares a DataTable and fills it from the first table of myDSrs.
        Assert.Contains("Dim myDTrs as Datatable", addCustomer)
        Assert.Contains("myDTrs = myDSrs.Tables(0)", addCustomer)
    End Sub
End Class
