''' <summary>Each option, ticked through its menu handler after the window loads.</summary>
<Collection("Main window")>
Public Class OptionTests
    Implements IClassFixture(Of LicenceService)

    ''' <summary>
    ''' Form layout with one control, txtFlat, on the Detail section; the conversion must still
    ''' write it as a TextBox once the flat text box option is unticked.
    ''' </summary>
    Private Const FlatTextBox As String = "<Section Name=""Detail"" Height=""600""><Control Name=""txtFlat"" ControlType=""109"" Width=""900"" Height=""300"" Enabled=""False"" /></Section>"

    ''' <summary>
    ''' Module source for the data tests: CountCustomers reads one value from a SELECT and closes
    ''' its recordset, AddCustomer opens a table, adds a row and leaves it open, and the unassigned
    ''' String declaration serves the string initialisation test.
    ''' </summary>
    Private Const DaoModule As String = "
Public Function CountCustomers() As Long
    Dim text As String
    Dim rs As Recordset
    Set rs = CurrentDb.OpenRecordset(""SELECT COUNT(*) AS Total FROM Customers"")
    CountCustomers = rs!Total
    rs.Close
End Function

Public Sub AddCustomer()
    Dim rs As Recordset
    Set rs = CurrentDb.OpenRecordset(""Customers"")
    rs.AddNew
    rs!CustName = ""New""
    rs.Update
End Sub"

    ''' <summary>The window as the program starts it, with one click on each handler named.</summary>
    Private Shared Function Loaded(ByVal database As String, ByVal ParamArray clicks As String()) As Conversion
        Dim run As New Conversion(database)
        ' The load handler runs before any click, so each click toggles the option from its
        ' starting tick, and two clicks on one handler put it back where it was.
        run.Invoke("Form1_Load")
        For Each handler As String In clicks
            run.Invoke(handler)
        Next
        Return run
    End Function

    <Fact>
    Public Sub FlatTextBoxesStayTextBoxesOnceUnticked()
        ' One click on the flat text box handler, which leaves that option unticked.
        Dim run As Conversion = Loaded(Conversion.Form("Customers", "", FlatTextBox), "mnConvertTB_Click")
        ' Only the form is converted and the module list is empty, so the designer file is the
        ' output under test.
        run.Convert({"Customers"}, {})

        Assert.False(run.Window.mnConvertTB.Checked)
        Assert.Contains("txtFlat As System.Windows.Forms.TextBox", run.Output("Customers.Designer.vb"))
    End Sub

    <Fact>
    Public Sub DaoStaysDaoOnceUnticked()
        ' With DAO unticked, the declared Recordset should be qualified as DAO.Recordset and no
        ' dataset call should appear.
        Dim run As Conversion = Loaded(Conversion.Module("modData", DaoModule), "mnDAO_Click")
        run.Convert({}, {"modData"})

        Dim code As String = run.Output("modData.vb")
        Assert.Contains("Dim rs As DAO.Recordset", code)
        Assert.DoesNotContain("GetDataSet", code)
    End Sub

    <Fact>
    Public Sub GenericDalStartsTickedAndOneClickGivesAdoNet()
        ' No clicks are made, so the ticks are those set by the load handler.
        Dim run As Conversion = Loaded(Conversion.Module("modData", DaoModule))
        Assert.True(run.Window.MnDAL.Checked)
        ' One click unticks the generic data layer option, which should give plain ADO.NET code.
        run.Invoke("MnDAL_Click")
        ConvertsToAdoNet(run)
    End Sub

    <Fact>
    Public Sub DalTickAndModeAgreeWhenDaoIsTurnedBackOn()
        ' DAO is turned off and on again; the data layer item must then be enabled but unticked,
        ' matching the ADO.NET output rather than the data layer.
        Dim run As Conversion = Loaded(Conversion.Module("modData", DaoModule), "mnDAO_Click", "mnDAO_Click")
        Assert.True(run.Window.MnDAL.Enabled)
        Assert.False(run.Window.MnDAL.Checked)
        ConvertsToAdoNet(run)
    End Sub

    ''' <summary>
    ''' Shared by both ADO.NET tests, it splits the output at the first AddCustomer, so the closing
    ''' code must fall in CountCustomers and the command checks apply to AddCustomer alone.
    ''' </summary>
    Private Shared Sub ConvertsToAdoNet(ByVal run As Conversion)
        run.Convert({}, {"modData"})
        Dim code As String = run.Output("modData.vb")
        Assert.Contains("New SqlDataAdapter(""SELECT COUNT(*) AS Total FROM Customers"",myConnrs)", code)
        ' rs.Close gives the read-only closing code.
        Assert.Contains("myConnrs.Close", code.Substring(0, code.IndexOf("AddCustomer")))
        ' The trailing space means only the exact name myComrs is counted, and it must be declared
        ' exactly once.
        Assert.Equal(1, Regex.Matches(code.Substring(code.IndexOf("AddCustomer")), "Dim myComrs ").Count)
        Assert.DoesNotContain("GetDataSet", code)
    End Sub

    <Fact>
    Public Sub StringsStayUninitialisedOnceUnticked()
        ' One click unticks string initialisation, so the declared String keeps no initial value.
        Dim run As Conversion = Loaded(Conversion.Module("modData", DaoModule), "MnInitStrings_Click")
        run.Convert({}, {"modData"})

        Dim code As String = run.Output("modData.vb")
        Assert.Contains("Dim text As String", code)
        Assert.DoesNotContain("String.Empty", code)
    End Sub
End Class
