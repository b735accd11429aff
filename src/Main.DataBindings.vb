' Builds Visual Basic source for a generated Windows form by appending CodeDOM statements, mostly
' raw CodeSnippetExpression text, to a CodeMemberMethod, or by adding whole members to a
' CodeTypeDeclaration. The input comes from the Access form's properties and from module-level
' lists of delimited strings such as CtrlBinding, DetailctrlList, ColorArray, TBoxControlSource
' and ComboRowsource. Each entry is split on "~" or "," and its pieces are spliced into the
' emitted code, so each piece must already be valid code in its position. The grid snippets from
' AddDataGridDataBindings call FormatGrid and BindControl, which AddInSubFormatGrid adds to the
' type. The ByRef string, integer and array parameters are scratch variables that each method
' overwrites, so the caller's variables end up holding the last entry processed. Each method
' catches its own exceptions, shows a message box and keeps any statements it has already
' appended.
Option Compare Text
Option Strict Off
Option Explicit On 

Imports System.Reflection
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.data.SqlTypes
Imports Evolution


Namespace Evolution
Partial Friend Module Main

    ''' <summary>
    ''' Emits code that fills a DataSet from the Access form's RecordSource over a SQL Server
    ''' connection and binds each CtrlBinding control's Text to a column of its first table. The
    ''' order is connect, open, fill and close, then bind, then fetch the manager, so the DataSet
    ''' holds rows before any binding is created.
    ''' </summary>
    Private Sub AddBindingManagerBase(ByVal myAccessApp As Microsoft.Office.Interop.Access.Application, ByRef tempNameStr As String, ByRef tempStr As String, _
                                    ByRef ColorCount As Integer, ByVal MyMember As CodeMemberMethod, _
                                    ByRef myArray As Array, ByRef myItem As Array)
        Try
            With MyMember.Statements
                .Add(New CodeSnippetExpression(ControlChars.NewLine & "'Start of Control Data Source Bindings"))
                ' The generated connection string is read at run time from the AppSettings key
                ' "SQLConnect". MyBMBConn, MyBmbAdapt, MyBmbDS and MyBmb are assigned without Dim,
                ' so the generated class must declare them.
                .Add(New CodeSnippetExpression("MyBMBConn = new SQLConnection(configurationsettings.AppSettings(" & Chr(34) & "SQLConnect" & Chr(34) & "))"))
                ' RecordSource is placed inside a quoted string literal with every ";" removed and
                ' every quote doubled.
                .Add(New CodeSnippetExpression("MyBmbAdapt = new SQLDataAdapter(" & Chr(34) & myAccessApp.Forms(frmName).RecordSource.Replace(";", "").Replace(Chr(34), Chr(34) & Chr(34)) & Chr(34) & ",MyBmbConn)"))
                ' The adapter line above turns a form source such as SELECT * FROM T WHERE a="x";
                ' into the literal "SELECT * FROM T WHERE a=""x""", which keeps the generated
                ' string closed at the right place.
                .Add(New CodeSnippetExpression("MyBmbConn.Open()"))

                .Add(New CodeSnippetExpression("MyBmbDS = New DataSet"))
                .Add(New CodeSnippetExpression("MyBmbAdapt.Fill(MyBmbDS)"))
                .Add(New CodeSnippetExpression("MyBmbConn.Close()"))

                ''Add all Bindings for the DataBindings object
                myArray = CtrlBinding.ToArray()
                ' Each CtrlBinding entry is "control~field", and only the first two pieces are
                ' used; "txtName~Cust_Name" emits txtName.DataBindings.Add("Text",
                ' MYBmbDS.Tables(0),"Cust_Name"). An entry with no "~" makes myItem(1) throw, and
                ' the Catch reports it after the earlier lines were already added. For an empty
                ' list the upper bound is -1, so nothing is emitted.
                For ColorCount = 0 To myArray.GetUpperBound(0)
                    tempStr = myArray(ColorCount)
                    myItem = tempStr.Split("~"c)
                    tempNameStr = myItem(0)
                    .Add(New CodeSnippetExpression(tempNameStr & ".DataBindings.Add(" & Chr(34) & "Text" & Chr(34) & ", " & "MYBmbDS.Tables(0)," & Chr(34) & myItem(1) & Chr(34) & ")"))
                Next

                ' VB identifiers ignore case, so MYBmb and MyBMBDS name the same variables as
                ' above; the manager is taken for the same table the controls were bound to, so
                ' moving it moves them.
                .Add(New CodeSnippetExpression("MYBmb = me.BindingContext(MyBMBDS.Tables(0))"))
                ' The generated code moves the manager to the end and then back to row 0, so the
                ' bound controls show the first record.
                .Add(New CodeSnippetExpression("MyBmb.Position = MyBmb.Count"))
                .Add(New CodeSnippetExpression("MyBmb.Position = 0"))

                '' Bring down comments here on how to save data back to datasource
                .Add(New CodeSnippetExpression(ControlChars.NewLine & "'Add the following code into your form Save Procedure to save changes in text boxes back to the Data Source"))
                .Add(New CodeSnippetExpression("'Dim MyBuild as new SqlCommandBuilder(MyBmbAdapt)"))
                .Add(New CodeSnippetExpression("'MyBmbDS.Tables(0).Rows(MyBmb.Position).BeginEdit()"))
                .Add(New CodeSnippetExpression("'MyBmbDS.Tables(0).Rows(MyBmb.Position)(" & Chr(34) & "Cust_Name" & Chr(34) & ") = TextBox1.Text"))
                .Add(New CodeSnippetExpression("'MyBmbDS.Tables(0).Rows(MyBmb.Position).EndEdit()"))
                .Add(New CodeSnippetExpression("'MyBmbAdapt.UpdateCommand = MyBuild.GetUpdateCommand"))
                .Add(New CodeSnippetExpression("'MyBmbAdapt.Update(MyBmbDS)" & ControlChars.NewLine & ControlChars.NewLine))
            End With
        Catch ex As Exception
            MsgBox("AddBindingManagerBase() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

    ''' <summary>
    ''' Emits code that loads the RecordSource into a DataSet table named "UserTable" and wraps it
    ''' in a DataView whose AllowNew and AllowEdit copy the Access form's AllowAdditions and
    ''' AllowEdits. It then hides the selected columns and binds the view to MyGrid.
    ''' </summary>
    Private Sub AddDataGridDataBindings(ByVal myAccessApp As Microsoft.Office.Interop.Access.Application, ByRef tempNameStr As String, ByRef tempStr As String, _
                                            ByRef ColorCount As Integer, ByVal MyMember As CodeMemberMethod, _
                                            ByRef myArray As Array, ByRef myItem As Array)
        Try
            'Add all Declarations for the DataGrid object
            With MyMember.Statements
                .Add(New CodeSnippetExpression(ControlChars.NewLine & ControlChars.NewLine & "'Data Grid Bindings"))
                .Add(New CodeSnippetExpression("Dim MyDGDS as New DataSet"))
                .Add(New CodeSnippetExpression("Dim MyDGV as New DataView"))

                ' The MappingName "UserTable" matches the table name passed to GetDataSet below,
                ' and a DataGridTableStyle applies only to a table with that name.
                .Add(New CodeSnippetExpression("DGtableStyle = New DataGridTableStyle"))
                .Add(New CodeSnippetExpression("DGtableStyle.MappingName =" & Chr(34) & "UserTable" & Chr(34)))
                .Add(New CodeSnippetExpression("DGtableStyle.ReadOnly = True "))
                .Add(New CodeSnippetExpression("MyGrid.TableStyles.Clear"))
                .Add(New CodeSnippetExpression("MyGrid.TableStyles.Add(DGtableStyle)"))

                ' An empty or Nothing RecordSource emits placeholder query text instead; otherwise
                ' the RecordSource is placed unchanged between the quotes.
                If myAccessApp.Forms(frmName).RecordSource = vbNullString Then
                    .Add(New CodeSnippetExpression("MyDGDS = GetDataSet(" & Chr(34) & "Put Recordsource SQL here" & Chr(34) & "," & Chr(34) & "UserTable" & Chr(34) & ")"))
                Else
                    .Add(New CodeSnippetExpression("MyDGDS = GetDataSet(" & Chr(34) & myAccessApp.Forms(frmName).RecordSource & Chr(34) & "," & Chr(34) & "UserTable" & Chr(34) & ")"))
                End If
                ' This opens an If in the generated code that the final "End If" snippet closes,
                ' so everything emitted in between runs only when the query returned rows.
                .Add(New CodeSnippetExpression("If MyDGDS.Tables(0).Rows.Count > 0 Then"))
                .Add(New CodeSnippetExpression("FormatGrid"))
                .Add(New CodeSnippetExpression("MyDGV = New DataView(MyDGDS.Tables(0))"))
                ' The Boolean properties concatenate as True or False, which are valid literals in
                ' the generated code.
                .Add(New CodeSnippetExpression("MyDGV.AllowNew = " & myAccessApp.Forms(frmName).AllowAdditions))
                .Add(New CodeSnippetExpression("MyDGV.AllowEdit = " & myAccessApp.Forms(frmName).AllowEdits))

                myArray = DetailctrlList.ToArray()
                ' DetailctrlList entries are "name,code,field,flag". A line is emitted only when
                ' the code piece is "109" and the flag is "False", compared without regard to case
                ' under Option Compare Text. For "txtId,109,Cust_ID,False" the output is
                ' MyDGDS.Tables(0).Columns("Cust_ID").ColumnMapping = MappingType.Hidden. The flag
                ' is read only after the code matches, so entries with other codes may have just
                ' two pieces.
                For ColorCount = 0 To myArray.GetUpperBound(0)
                    tempStr = myArray(ColorCount)
                    myItem = tempStr.Split(","c)
                    tempNameStr = myItem(0)
                    If myItem(1) = "109" Then
                        If myItem(3) = "False" Then '' column is hidden, set the Column Type
                            .Add(New CodeSnippetExpression("MyDGDS.Tables(0).Columns(" & Chr(34) & myItem(2) & Chr(34) & ").ColumnMapping = MappingType.Hidden"))
                        End If
                    End If
                Next
                ' The generated MouseDown handler relies on this binding when it casts
                ' MyGrid.DataSource back to DataView.
                .Add(New CodeSnippetExpression("MyGrid.DataSource = MyDGV"))
                .Add(New CodeSnippetExpression("BindControl(MyDGV)"))
                .Add(New CodeSnippetExpression("End If" & ControlChars.NewLine & ControlChars.NewLine))
            End With
        Catch ex As Exception
            MsgBox("AddDataGridDataBindings() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

    ''' <summary>
    ''' Emits one assignment for each ColorArray entry "name,kind,value": kind "F" sets ForeColor
    ''' and any other kind sets BackColor. The value piece goes to ColorTranslator.FromOle as
    ''' written, so "Label1,F,255" becomes Me.Label1.ForeColor =
    ''' System.Drawing.ColorTranslator.FromOle(255).
    ''' </summary>
    Private Sub AddColorModifiers(ByRef tempNameStr As String, ByRef tempStr As String, _
                                        ByRef ColorCount As Integer, ByVal MyMember As CodeMemberMethod, _
                                        ByRef myArray As Array, ByRef myItem As Array)
        Try
            myArray = ColorArray.ToArray()
            For ColorCount = 0 To myArray.GetUpperBound(0)
                tempStr = myArray(ColorCount)
                myItem = tempStr.Split(","c)
                tempNameStr = myItem(0)
                If myItem(1) = "F" Then
                    ' The dotted text "name.ForeColor" is passed as one field name, so the
                    ' generator writes the whole path after Me.
                    MyMember.Statements.Add(New CodeAssignStatement _
                            (New CodeFieldReferenceExpression(New CodeThisReferenceExpression, tempNameStr & ".ForeColor"), New CodeSnippetExpression("System.Drawing.ColorTranslator.FromOle(" & myItem(2) & ")")))
                Else
                    MyMember.Statements.Add(New CodeAssignStatement _
                            (New CodeFieldReferenceExpression(New CodeThisReferenceExpression, tempNameStr & ".BackColor"), New CodeSnippetExpression("System.Drawing.ColorTranslator.FromOle(" & myItem(2) & ")")))

                End If
            Next
        Catch ex As Exception
            MsgBox("AddColorModifiers() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub



    ''' <summary>
    ''' Emits Me.name.Text = expression for each TBoxControlSource entry "name~expression". The
    ''' expression becomes generated code verbatim, and if it contains another "~", only the text
    ''' before it is used.
    ''' </summary>
    Private Sub GetControlControlSourcesFromTBoxControlSource(ByRef tempNameStr As String, ByRef tempStr As String, _
                                        ByRef ColorCount As Integer, ByVal MyMember As CodeMemberMethod, _
                                        ByRef myArray As Array, ByRef myItem As Array)
        Try
            ''For TextBox Controls
            With MyMember.Statements
                .Add(New CodeSnippetExpression("'Start of Control Source Expressions"))
                myArray = TBoxControlSource.ToArray()
                For ColorCount = 0 To myArray.GetUpperBound(0)
                    tempStr = myArray(ColorCount)
                    myItem = tempStr.Split("~"c)
                    tempNameStr = myItem(0)
                    .Add(New CodeAssignStatement _
                            (New CodeFieldReferenceExpression(New CodeThisReferenceExpression, tempNameStr & ".Text"), New CodeSnippetExpression(myItem(1))))
                Next
            End With

        Catch ex As Exception
            MsgBox("GetControlControlSourcesFromTBoxControlSource() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

    ''' <summary>
    ''' For each ComboRowsource entry "name~query", emits code that runs the query through
    ''' getdataset, with the table named after the control, and sets that control's DataSource to
    ''' the resulting table.
    ''' </summary>
    Private Sub GetControlRowSourcesFromComboRowSource(ByRef tempNameStr As String, ByRef tempStr As String, _
                                          ByRef ColorCount As Integer, ByVal MyMember As CodeMemberMethod, _
                                          ByRef myArray As Array, ByRef myItem As Array)
        Try
            With MyMember.Statements
                .Add(New CodeSnippetExpression("'Start of Combo/ListBox Row Source Expressions"))
                myArray = ComboRowsource.ToArray()
                ' MyComboDS is declared once before the loop and reassigned for each entry; a Dim
                ' inside the loop would emit duplicate declarations in the same generated method
                ' whenever there are two or more entries.
                .Add(New CodeSnippetExpression("Dim MyComboDS as DataSet"))
                For ColorCount = 0 To myArray.GetUpperBound(0)
                    tempStr = myArray(ColorCount)
                    myItem = tempStr.Split("~"c)
                    tempNameStr = myItem(0)
                    .Add(New CodeSnippetExpression("MyComboDS = New DataSet"))
                    .Add(New CodeSnippetExpression("MyComboDS = getdataset(" & Chr(34) & myItem(1) & Chr(34) & "," & Chr(34) & myItem(0) & Chr(34) & ")"))
                    .Add(New CodeSnippetExpression(tempNameStr & ".DataSource = MyComboDS.tables(0)"))
                Next
            End With

        Catch ex As Exception
            MsgBox("GetControlRowSourcesFromComboRowSource() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

    ''' <summary>
    ''' Adds three private members to the generated type: FormatGrid, the MyGrid_MouseDown handler
    ''' and BindControl, which the grid snippets call. Each body is wrapped in a generated Try whose
    ''' Catch names the failing procedure, so the Try, Catch and End Try snippets must stay in that
    ''' order around the body.
    ''' </summary>
    Private Sub AddInSubFormatGrid(ByVal mytype As CodeTypeDeclaration, _
                                    ByRef tempNameStr As String, ByRef tempStr As String, _
                                    ByRef ColorCount As Integer)
        Try
            Dim MyMember As New CodeMemberMethod
            With MyMember
                .Name = "FormatGrid"
                .Attributes = MemberAttributes.Private
                .Statements.Add(New CodeSnippetExpression("'This Sub Sets the Visual Format for the Data Grid"))
                .Statements.Add(New CodeSnippetExpression("Try"))
                .Statements.Add(New CodeSnippetExpression("Dim DGTablStyle as DataGridTableStyle"))
                .Statements.Add(New CodeSnippetExpression("Dim DGCol as DataGridTextBoxColumn"))
                .Statements.Add(New CodeSnippetExpression("MyGrid.TableStyles.Clear"))
                .Statements.Add(New CodeSnippetExpression("DGTablStyle = New DataGridTableStyle"))
                ' FormatGrid runs after the read-only style has been added, then clears it and
                ' adds this style, which does not set ReadOnly and hides the column headers and
                ' caption.
                .Statements.Add(New CodeSnippetExpression("DGTablStyle.MappingName =" & Chr(34) & "UserTable" & Chr(34)))
                .Statements.Add(New CodeSnippetExpression("MyGrid.ColumnHeadersVisible = False"))
                .Statements.Add(New CodeSnippetExpression("MyGrid.CaptionVisible = False"))
                .Statements.Add(New CodeSnippetExpression("MyGrid.TableStyles.Add(DGTablStyle)"))
                .Statements.Add(New CodeSnippetExpression("Catch ex as Exception"))
                ' The quoting here produces MsgBox("Error Occurred in Procedure FormatGrid - " &
                ' ex.message, MsgBoxStyle.Critical,Me.Name & " Error") in the generated code.
                .Statements.Add(New CodeSnippetExpression("MsgBox(" & Chr(34) & "Error Occurred in Procedure FormatGrid - " & Chr(34) & " & ex.message, MsgBoxStyle.Critical,Me.Name & " & Chr(34) & " Error" & Chr(34) & ")"))
                .Statements.Add(New CodeSnippetExpression("End Try"))
                mytype.Members.Add(MyMember)
            End With

            MyMember = New CodeMemberMethod
            With MyMember
                ' The parameter list and Handles clause are written into Name instead of being
                ' added as CodeDOM parameters, so this text is emitted as part of the declaration.
                .Name = "MyGrid_MouseDown (ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyGrid.MouseDown"
                .Attributes = MemberAttributes.Private
                .Statements.Add(New CodeSnippetExpression("Try"))
                ' DGpt and ArrDGResult are assigned without Dim, so the generated form must
                ' declare them. A click on a cell or a row header copies that row's values from
                ' the DataView into ArrDGResult, and a column-header click does nothing.
                .Statements.Add(New CodeSnippetExpression("DGpt = New Point(e.X, e.Y)"))
                .Statements.Add(New CodeSnippetExpression("Dim hti As DataGrid.HitTestInfo = MyGrid.HitTest(DGpt)"))
                .Statements.Add(New CodeSnippetExpression("If hti.Type = DataGrid.HitTestType.Cell Then"))
                .Statements.Add(New CodeSnippetExpression("ArrDGResult = CType(MyGrid.DataSource, DataView).Item(hti.Row).Row.ItemArray"))
                .Statements.Add(New CodeSnippetExpression("ElseIf hti.Type = DataGrid.HitTestType.RowHeader Then"))
                .Statements.Add(New CodeSnippetExpression("ArrDGResult = CType(MyGrid.DataSource, DataView).Item(hti.Row).Row.ItemArray"))
                .Statements.Add(New CodeSnippetExpression("ElseIf hti.Type = DataGrid.HitTestType.ColumnHeader Then"))
                .Statements.Add(New CodeSnippetExpression("'Placeholder for ColumnHeader Click"))
                .Statements.Add(New CodeSnippetExpression(" End If"))
                .Statements.Add(New CodeSnippetExpression(" Catch ex As Exception"))
                .Statements.Add(New CodeSnippetExpression("MsgBox(" & Chr(34) & "Error Occurred in Procedure MyGrid_MouseDown - " & Chr(34) & " & ex.message, MsgBoxStyle.Critical,Me.Name & " & Chr(34) & " Error" & Chr(34) & ")"))
                .Statements.Add(New CodeSnippetExpression("End Try"))
                mytype.Members.Add(MyMember)
            End With
            MyMember = New CodeMemberMethod
            With MyMember
                ' The DataView parameter is likewise written into Name. cManagerDG must be
                ' declared by the generated form; it receives the form's CurrencyManager for that
                ' view, and setting Position to 0 selects the first row.
                .Name = "BindControl(ByVal myTable As DataView)"
                .Attributes = MemberAttributes.Private
                .Statements.Add(New CodeSnippetExpression("Try"))
                .Statements.Add(New CodeSnippetExpression("cManagerDG = CType(Me.BindingContext(myTable), CurrencyManager)"))
                .Statements.Add(New CodeSnippetExpression("cManagerDG.Position = 0"))
                .Statements.Add(New CodeSnippetExpression("Catch ex As Exception"))
                .Statements.Add(New CodeSnippetExpression("MsgBox(" & Chr(34) & "Error Occurred in Procedure BindControl - " & Chr(34) & " & ex.message, MsgBoxStyle.Critical,Me.Name & " & Chr(34) & " Error" & Chr(34) & ")"))
                .Statements.Add(New CodeSnippetExpression("End Try"))
                mytype.Members.Add(MyMember)
            End With
        Catch ex As Exception
            MsgBox("AddInSubFormatGrid() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub
End Module
End Namespace
