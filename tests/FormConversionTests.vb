''' <summary>Forms converted behind the licence, as Translate_Forms joins them.</summary>
<Collection("Main window")>
Public Class FormConversionTests

    ''' <summary>
    ''' A form header holding one label, reused by several tests so that a form has a section and a
    ''' control even when its own layout is not under test.
    ''' </summary>
    Private Const Header As String = "<Section Name=""FormHeader"" Height=""600""><Control Name=""lblTitle"" ControlType=""100"" Left=""120"" Top=""60"" Width=""3000"" Height=""400"" Caption=""Title"" /></Section>"

    <Fact>
    Public Sub WritesDesignerAndCodeWithEveryProcedure()
        ' The module puts a comment line before the declarations and leaves no blank line between
        ' Save_Record and Record. Parameters use both ByVal and ByRef, and four handlers are named
        ' after control events.
        Dim run As New Conversion(Conversion.Form("Customers", "Caption=""Customer Details"" Width=""7200""",
            Header & "<Section Name=""Detail"" Height=""3000"">
              <Control Name=""txtName"" ControlType=""109"" Left=""1500"" Top=""150"" Width=""2400"" Height=""300"" SpecialEffect=""2"" />
              <Control Name=""cmdSave"" ControlType=""104"" Left=""1500"" Top=""600"" Width=""1200"" Height=""300"" Caption=""Save"" /></Section>", "
Option Compare Database
' Dimensions are in twips
Dim mDimension As Long
Dim mAlias As String

Private Sub cmdSave_Click()
    Save_Record
End Sub

Private Sub Save_Record()
txtName = ""saved""
End Sub
Private Sub Record(ByVal qty As Integer, ByRef price As Double)
    Beep
End Sub

Private Sub cmdSave_GotFocus()
    Beep
End Sub

Private Sub txtName_Change()
    Beep
End Sub

Private Sub txtName_LostFocus()
    Beep
End Sub"))
        ' Only Customers is listed and selected, and no module is.
        run.Convert({"Customers"}, {})

        Dim designer As String = run.Output("Customers.Designer.vb")
        Assert.Contains("Partial Public Class Customers", designer)
        Assert.Contains("Me.txtName = New System.Windows.Forms.TextBox()", designer)
        ' Left 1500 twips becomes 100 pixels, which is 15 twips to a pixel. The R suffix marks a
        ' Double literal.
        Assert.Contains("Me.txtName.left = 100R", designer)
        Assert.Contains("Me.cmdSave.text = ""Save""", designer)
        Assert.Contains("Me.Text = ""Customer Details""", designer)
        Dim code As String = run.Output("Customers.vb")
        ' The comment must keep a line of its own, so the multiline regex anchors it at a line
        ' start and allows an optional CR before the end.
        Assert.Matches("(?m)^\s*' Dimensions are in twips\r?$", code)
        Assert.Matches("Private mDimension\s+As", code)
        ' The type of mAlias comes out bracketed as [String], although the name ends in "as".
        Assert.Matches("Private mAlias\s+As\s+\[String\]", code)
        Assert.Contains("Private Sub Save_Record", code)
        Assert.Contains("txtName.Text = ""saved""", code)
        ' Record follows Save_Record with no blank line between them.
        Assert.Equal(1, Regex.Matches(code, "Sub Record\b").Count)
        ' ByRef price comes out as ByVal, as this expected signature shows.
        Assert.Contains("Sub Record(ByVal qty As Integer, ByVal price As Double)", code)
        For Each handler As String In {"cmdSave_Click", "cmdSave_GotFocus", "txtName_Change", "txtName_LostFocus"}
            ' Each event handler gains the sender and e parameters and a Handles clause.
            ' Save_Record and Record carry no control event name and are not checked for this.
            Assert.Contains("Sub " & handler & "(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ", code)
        Next
    End Sub

    <Fact>
    Public Sub SecondFormBindsOnlyItsOwnControls()
        ' Two bound forms are converted in one run. The assertions below check that nothing of the
        ' first form's controls shows up in the second form's code.
        Dim run As New Conversion(
            Conversion.Form("Customers", "RecordSource=""SELECT * FROM Customers WHERE Region = &quot;North&quot;""", "<Section Name=""Detail"" Height=""3000"">
              <Control Name=""txtCity"" ControlType=""109"" Top=""100"" Width=""900"" Height=""300"" ControlSource=""City"" SpecialEffect=""2"" />
              <Control Name=""txtTotal"" ControlType=""109"" Top=""500"" Width=""900"" Height=""300"" ControlSource=""=[txtCity]"" SpecialEffect=""2"" />
              <Control Name=""cboRegion"" ControlType=""111"" Top=""900"" Width=""900"" Height=""300"" RowSource=""SELECT Region FROM Regions"" /></Section>"),
            Conversion.Form("Suppliers", "RecordSource=""SELECT * FROM Suppliers""", "<Section Name=""Detail"" Height=""3000"">
              <Control Name=""txtSupplier"" ControlType=""109"" Top=""100"" Width=""900"" Height=""300"" ControlSource=""Supplier"" SpecialEffect=""2"" /></Section>", "
Private Sub txtSupplier_Change()
    Beep
End Sub"))
        run.Convert({"Customers", "Suppliers"}, {})

        ' The &quot; entity in the RecordSource attribute reads as a double quote, and the output
        ' doubles it inside its VB string literal. Region = "North" becomes Region = ""North"" in
        ' the adapter's query text.
        Assert.Contains("new SQLDataAdapter(""SELECT * FROM Customers WHERE Region = """"North"""""",MyBmbConn)", run.Output("Customers.vb"))

        Dim code As String = run.Output("Suppliers.vb")
        ' A text box is bound through its Text property to the first table of MYBmbDS, by its
        ' ControlSource field name.
        Assert.Contains("txtSupplier.DataBindings.Add(""Text"", MYBmbDS.Tables(0),""Supplier"")", code)
        Assert.DoesNotContain("txtCity", code)
        Assert.DoesNotContain("txtTotal", code)
        Assert.DoesNotContain("cboRegion", code)
    End Sub

    <Fact>
    Public Sub PlacesControlsInsideOptionGroupsAndTabPages()
        ' The page sits at 100,100 pixels and every control on it at 150,150 on the form.
        Dim onPage As String = " Left=""2250"" Top=""2250"" Width=""900"" Height=""300"" />"
        ' Type 107 is the option group holding one option button. Type 123 is the tab control,
        ' whose page (124) holds a label, an option button, a check box and a toggle button. Two
        ' names contain a space.
        Dim run As New Conversion(Conversion.Form("Colours", "", "<Section Name=""Detail"" Height=""6000"">
              <Control Name=""grpColour"" ControlType=""107"" Left=""1500"" Top=""300"" Width=""3000"" Height=""1200"">
                <Control Name=""opt Red"" ControlType=""105"" Left=""2100"" Top=""600"" Width=""900"" Height=""300"" /></Control>
              <Control Name=""tabMain"" ControlType=""123"" Left=""1500"" Top=""1500"" Width=""6000"" Height=""3000"">
                <Control Name=""pg First"" ControlType=""124"" Left=""1500"" Top=""1500"" Width=""6000"" Height=""3000"">
                  <Control Name=""lblPage"" ControlType=""100""" & onPage & "
                  <Control Name=""optPage"" ControlType=""105""" & onPage & "
                  <Control Name=""chkPage"" ControlType=""106""" & onPage & "
                  <Control Name=""tglPage"" ControlType=""122""" & onPage & "
                </Control></Control></Section>"))
        run.Convert({"Colours"}, {})

        Dim designer As String = run.Output("Colours.Designer.vb")
        ' "opt Red" becomes opt_Red and is added to the group rather than the form.
        Assert.Contains("grpColour.controls.add(Me.opt_Red)", designer)
        ' The position is taken relative to the group. For left, 2100 minus 1500 is 600 twips, and
        ' 600 / 15 gives 40.
        Assert.Contains("Me.opt_Red.left = 40", designer)
        ' For top, 600 minus 300 is 300 twips, and 300 / 15 gives 20.
        Assert.Contains("Me.opt_Red.top = 20", designer)
        Assert.Contains("Friend WithEvents pg_First As", designer)
        For Each name As String In {"lblPage", "optPage", "chkPage", "tglPage"}
            Assert.Contains("pg_First.controls.add(Me." & name & ")", designer)
            ' On the form the control is at 2250 / 15 = 150 pixels; less the page's 100 that
            ' leaves 50. The check on the next line makes sure the absolute 150 is not written
            ' instead.
            Assert.Contains("Me." & name & ".left = 50R", designer)
            Assert.DoesNotContain("Me." & name & ".left = 150R", designer)
        Next
    End Sub

    <Fact>
    Public Sub NavigationFieldsShareOneScope()
        ' The form has a RecordSource but holds only the header label.
        Dim run As New Conversion(Conversion.Form("Customers", "RecordSource=""SELECT * FROM Customers""", Header))
        run.Convert({"Customers"}, {})

        Dim designer As String = run.Output("Customers.Designer.vb")
        ' Both fields are declared once, as Friend fields in the designer file, rather than inside
        ' a procedure.
        Assert.Contains("Friend MyBmbAdapt As SqlDataAdapter", designer)
        Assert.Contains("Friend MyBmbConn As SQLConnection", designer)
    End Sub

    <Fact>
    Public Sub NamesHandlersOfFormsWithSpaces()
        ' Spaces in form names are replaced by underscores in handler names. Only Goods List has
        ' code, yet both forms are expected to get a Load handler.
        Dim run As New Conversion(
            Conversion.Form("Goods List", "", Header, "
Private Sub Form_Open(Cancel As Integer)
    Beep
End Sub"),
            Conversion.Form("Stock Items", "", Header))
        run.Convert({"Goods List", "Stock Items"}, {})

        ' Form_Open is written as the form's Load handler, named after the form and handling
        ' MyBase.Load.
        Assert.Contains("Sub Goods_List_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load", run.Output("Goods List.vb"))
        Assert.Contains("Sub Stock_Items_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load", run.Output("Stock Items.vb"))
    End Sub

    <Fact>
    Public Sub ContinuousFormStylesTheGridFieldItDeclares()
        ' DefaultView 1 is a continuous form. Notes has no bound control, so its grid gets no
        ' columns.
        Dim run As New Conversion(Conversion.Form("Orders", "DefaultView=""1"" RecordSource=""SELECT * FROM Orders""",
            Header & "<Section Name=""Detail"" Height=""400""><Control Name=""txtOrderNo"" ControlType=""109"" Width=""1200"" Height=""300"" ControlSource=""OrderNo"" SpecialEffect=""2"" /></Section>"),
            Conversion.Form("Notes", "DefaultView=""1"" RecordSource=""SELECT * FROM Notes""",
            "<Section Name=""Detail"" Height=""400""><Control Name=""lblNote"" ControlType=""100"" Width=""1200"" Height=""300"" Caption=""Note"" /></Section>"))
        run.Convert({"Orders", "Notes"}, {})

        ' A grid with no columns is still finished.
        Assert.Contains("CType(Me.MyGrid, System.ComponentModel.ISupportInitialize).EndInit()", run.Output("Notes.Designer.vb"))

        ' The table style is declared as a field in the designer, while the code file creates it
        ' and adds it to MyGrid.
        Assert.Contains("Friend DGtableStyle As DataGridTableStyle", run.Output("Orders.Designer.vb"))
        Dim code As String = run.Output("Orders.vb")
        Assert.Contains("DGtableStyle = New DataGridTableStyle", code)
        Assert.Contains("MyGrid.TableStyles.Add(DGtableStyle)", code)
    End Sub

    <Fact>
    Public Sub OpensTheFormThatTheCodeNames()
        ' The second OpenForm passes "42" as its seventh argument, and that value ends up in
        ' propOpenArgs.
        Dim run As New Conversion(Conversion.Form("Customers", "", Header, "
Private Sub cmdOrders_Click()
    DoCmd.OpenForm ""Orders""
    DoCmd.OpenForm ""Invoices"", , , , , , ""42""
End Sub"))
        run.Convert({"Customers"}, {})

        Dim code As String = run.Output("Customers.vb")
        ' Each form the code opens gets a variable named MyFrm plus the form name.
        Assert.Contains("Dim MyFrmOrders As New Orders", code)
        Assert.Contains("MyFrmInvoices.propOpenArgs =  ""42""", code)
        ' Customers is the converted form itself and is never opened by its code, so no variable
        ' is declared for it.
        Assert.DoesNotContain("MyFrmCustomers", code)
    End Sub

    <Fact>
    Public Sub DeclaresTheDatasetsOfSameNamedProceduresInEachForm()
        ' The same procedure goes into two forms. It opens rs, edits a field and updates it.
        Const Save As String = "
Private Sub cmdSave_Click()
    Dim rs As Recordset
    Set rs = CurrentDb.OpenRecordset(""SELECT * FROM Staff"", dbOpenDynaset)
    rs.Edit
    rs!Name = ""Saved""
    rs.Update
End Sub"
        ' Depots' procedure starts below the line where Staff's ends.
        Dim run As New Conversion(Conversion.Form("Staff", "", Header, Save),
            Conversion.Form("Depots", "", Header, "
' Depots
'
'
'
'
'
'
'
'
" & Save))
        run.Convert({"Staff", "Depots"}, {})
        ' Depots is converted again in a fresh run without Staff, so the declarations must appear
        ' whether or not a same-named procedure was converted before it.
        Dim again As New Conversion(Conversion.Form("Depots", "", Header, Save))
        again.Convert({"Depots"}, {})

        For Each code As String In {run.Output("Staff.vb"), run.Output("Depots.vb"), again.Output("Depots.vb")}
            ' The DataSet and DataRow names are built from the recordset variable rs.
            Assert.Contains("Dim myDSrs as new Dataset()", code)
            Assert.Contains("Dim myDRrs As DataRow", code)
        Next
    End Sub
End Class
