' Generates Windows Forms designer-style code through CodeDom for a form under construction. One
' routine adds a DataGridView with one text column for each qualifying detail-control entry. The
' other adds a row of four record-navigation buttons and a position text box. Both routines add
' field declarations to the type passed in as MyType and append statements to the shared
' InitializeMethod, so emitted statements appear in the order the routines are called. Column data
' comes from the module-level DetailctrlList and button placement from frmHeight, neither of which
' is set here. Any exception is shown in a message box and swallowed, and whatever was already
' added stays in place.
Option Compare Text

Imports Microsoft.Win32
Imports Microsoft.Office.Interop.Access
Imports system.IO
Imports System.Text
Imports System.Collections
Imports System.CodeDom

Namespace Evolution
Partial Friend Module Main

    ''' <summary>
    ''' The grid's height is DetailHeight, its top sits 5 below HeadHeight, and its width is the sum
    ''' of the visible columns' scaled widths. MyType receives the field declarations and
    ''' InitializeMethod receives the construction statements.
    ''' </summary>
    Private Sub AddDataGrid(ByVal fname As String, _
          ByVal myAccessApp As Microsoft.Office.Interop.Access.Application, _
            ByVal ctrl As Microsoft.Office.Interop.Access.Control, _
               ByVal HeadHeight As Double, ByVal DetailHeight As Double, _
                  ByRef MyType As System.CodeDom.CodeTypeDeclaration, _
                       ByVal InitializeMethod As System.CodeDom.CodeMemberMethod)

        ' Every failure below is caught at the end and shown as a message box, and the caller
        ' carries on. Members and statements added before the failure are not removed, so the type
        ' can be left partly built.
        Try


            'Data Grid variables
            Dim GridMember As CodeDom.CodeMemberField
            Dim GridArray As CodeDom.CodeMemberField
            Dim GridCurrencyManager As CodeDom.CodeMemberField
            Dim GridDataView As CodeDom.CodeMemberField

            Dim GridColumns As CodeDom.CodeMemberField
            Dim DGTableStyle As CodeDom.CodeMemberField
            Dim GridName As CodeDom.CodeMemberField
            Dim Controls As Array
            Dim index As Long
            Dim ctrlString As String
            Dim names As Array
            Dim controlname As String
            ' Names of the controls that became grid columns, in list order, later joined into the
            ' AddRange list.
            Dim ColHeaders As ArrayList
            Dim ColHeadFor As StringBuilder
            ' Collects, for each column, a commented header and three property assignments,
            ' emitted as one multi-line snippet after the grid's size is set.
            Dim formats As StringBuilder
            ' Starts at 0 and grows only for visible columns, so with no columns the grid is
            ' emitted with width 0.
            Dim colwidth As Single
            Dim ThisColHead As String

            ' Create the list to hold the column names
            ColHeaders = New ArrayList
            ColHeadFor = New StringBuilder

            ' Add a member variable to the class to store a reference
            ' to the current control; it is done as a declaration and as 
            ' a property. Data entry fields can have their properties set
            ' from other code, hence the need to generate this code.
            formats = New StringBuilder

            ' The WithEvents keyword travels inside the field name text so the emitted declaration
            ' carries it. Every snippet below refers to the grid as Me.MyGrid, so this name and
            ' those strings must change together.
            GridName = New CodeDom.CodeMemberField("System.Windows.Forms.DataGridView", "Withevents MyGrid")
            GridName.Attributes = MemberAttributes.FamilyAndAssembly
            MyType.Members.Add(GridName)

            'Build Column Array 
            Controls = DetailctrlList.ToArray

            ' Each entry is a comma-separated string: field 0 is the control name, 1 a type code,
            ' 2 the data property the column binds to, 3 a True/False flag and 4 a width value. An
            ' empty list gives an upper bound of -1, so the loop is skipped.
            For index = 0 To Controls.GetUpperBound(0)

                ctrlString = Controls(index)
                ' Each entry needs at least two fields, and entries with code 109 need five, or
                ' the indexing below throws into the Catch.
                names = ctrlString.Split(",")
                controlname = names(0)
                ' Only entries whose type code is 109 become columns; all others pass through
                ' without effect.
                If names(1) = "109" Then
                    'Add column declaration as separate member for visual studio    
                    If names(3) = "True" Then
                        ' The field and every generated reference use the control name plus the
                        ' suffix DataGridViewTextBoxColumn, so two entries with the same name
                        ' would declare the same field twice.
                        GridColumns = New CodeDom.CodeMemberField("System.Windows.Forms.DataGridViewTextBoxColumn", "WithEvents " & controlname & "DataGridViewTextBoxColumn")
                        GridColumns.Attributes = MemberAttributes.FamilyAndAssembly
                        MyType.Members.Add(GridColumns)
                        'Add the column to the initialise method
                        InitializeMethod.Statements.Add( _
                           (New CodeDom.CodeSnippetExpression("Me." & controlname & "DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()")))
                        ColHeaders.Add(controlname)
                        ' The width text is converted implicitly and scaled. A value of 1440 adds
                        ' 1440/15 + 2 = 98, so columns of 1440 and 2160 give a grid width of 98 +
                        ' 146 = 244. A non-numeric width throws into the Catch.
                        colwidth = colwidth + (names(4) / 15 + 2)
                        'Add Columns to InitializeMethod
                        formats.Append("'" & vbCrLf & "'" & controlname & "DataGridViewTextBoxColumn" & vbCrLf & "'" & vbCrLf)
                        ' The column binds to field 2 and takes its caption and name from the
                        ' control name. For example, control Qty bound to Quantity gives
                        ' DataPropertyName "Quantity" and header text "Qty".
                        formats.Append("Me." & controlname & "DataGridViewTextBoxColumn.DataPropertyName=" & Chr(34) & names(2) & Chr(34) & vbCrLf)
                        formats.Append("Me." & controlname & "DataGridViewTextBoxColumn.HeaderText =" & Chr(34) & controlname & Chr(34) & vbCrLf)
                        formats.Append("Me." & controlname & "DataGridViewTextBoxColumn.Name =" & Chr(34) & _
                                          controlname & "DataGridViewTextBoxColumn" & Chr(34) & vbCrLf)
                    End If
                End If
            Next

            ' The loop has already emitted the column constructors, so the columns exist before
            ' AddRange references them; the grid itself is created only here.
            InitializeMethod.Statements.Add( _
                                    (New CodeDom.CodeSnippetExpression("Me.MyGrid = New System.Windows.Forms.DataGridView")))

            ' BeginInit pairs with the EndInit emitted as the grid's last statement, so the
            ' settings in between are applied as one batch.
            InitializeMethod.Statements.Add( _
                                   (New CodeDom.CodeSnippetExpression("CType(Me.MyGrid, System.ComponentModel.ISupportInitialize).BeginInit()")))
            InitializeMethod.Statements.Add( _
                                   (New CodeDom.CodeSnippetExpression("Me.SuspendLayout()")))

            InitializeMethod.Statements.Add( _
                                  (New CodeDom.CodeSnippetExpression("'MyGrid")))
            InitializeMethod.Statements.Add( _
                                  (New CodeDom.CodeSnippetExpression("'")))
            ' Turning off automatic columns keeps the grid to the columns added explicitly, so
            ' binding a data source does not add a column per data field.
            InitializeMethod.Statements.Add( _
                                  (New CodeDom.CodeSnippetExpression("Me.MyGrid.AutoGenerateColumns =False")))
            InitializeMethod.Statements.Add( _
                                  (New CodeDom.CodeSnippetExpression("Me.MyGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize")))


            ' For example, columns Name and Qty give
            ' "Me.NameDataGridViewTextBoxColumn,Me.QtyDataGridViewTextBoxColumn," before trimming,
            ' in the order the entries appeared.
            For Each ThisColHead In ColHeaders
                ColHeadFor.Append("Me." & ThisColHead & "DataGridViewTextBoxColumn,")
            Next
            ' This drops the trailing comma left by the loop above. With no visible columns the
            ' builder is empty and the grid gets no columns.
            If ColHeadFor.Length > 0 Then ColHeadFor = ColHeadFor.Remove(ColHeadFor.Length - 1, 1)
            ' The list sits inside an array initializer, which yields an empty array when no
            ' column qualified.
            InitializeMethod.Statements.Add( _
                                  (New CodeDom.CodeSnippetExpression("Me.MyGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {" & ColHeadFor.ToString & "})")))

            ' The grid starts at x -20 and 5 below HeadHeight, so HeadHeight 40 gives
            ' Point(-20,45). Both numbers are concatenated into the snippet as text.
            InitializeMethod.Statements.Add( _
                            (New CodeDom.CodeSnippetExpression("Me.MyGrid.Location = New System.Drawing.Point(-20," & HeadHeight + 5 & ")")))
            InitializeMethod.Statements.Add( _
                                 (New CodeDom.CodeSnippetExpression("Me.MyGrid.Name = " & Chr(34) & "MyGrid" & Chr(34))))
            ' The width is the column total summed in the loop; the height is the DetailHeight
            ' passed in.
            InitializeMethod.Statements.Add( _
                   (New CodeDom.CodeSnippetExpression("Me.MyGrid.Size = New System.Drawing.Size(" & colwidth & "," & DetailHeight & ")")))
            ' The column property block goes in after the grid's own settings and before EndInit.
            ' When no column qualified the block is empty and is not added.
            If formats.Length > 0 Then
                InitializeMethod.Statements.Add( _
                     (New CodeDom.CodeSnippetExpression(formats.ToString)))
            End If
            InitializeMethod.Statements.Add( _
                                    (New CodeDom.CodeSnippetExpression("CType(Me.MyGrid, System.ComponentModel.ISupportInitialize).EndInit()")))


            '****************************************************

            ''Create new Member for DataGrid Location 
            GridArray = New CodeDom.CodeMemberField("Point", "DGpt")
            GridCurrencyManager = New CodeDom.CodeMemberField("Array", "ArrDGResult")
            GridMember = New CodeDom.CodeMemberField("CurrencyManager", "cManagerDG")
            GridDataView = New CodeDom.CodeMemberField("DataView", "viewDG")
            DGTableStyle = New CodeDom.CodeMemberField("DataGridTableStyle", "DGtableStyle")

            ' These five fields are typed Point, Array, CurrencyManager, DataView and
            ' DataGridTableStyle and are named DGpt, ArrDGResult, cManagerDG, viewDG and
            ' DGtableStyle. Go by the constructor arguments, since the local variable names do not
            ' match the types they hold. Nothing here assigns them, and their short type names
            ' must resolve in the generated code.
            With MyType
                GridArray.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(GridArray)
                Gridcurrencymanager.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(GridCurrencyManager)
                gridMember.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(gridMember)

                GridDataView.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(GridDataView)
                DGTableStyle.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(DGTableStyle)


                '******************************
            End With
        Catch ex As Exception
            MsgBox("AddDataGrid() Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")

        End Try

    End Sub
    ''' <summary>
    ''' Declares four buttons and a text box as WithEvents fields. For each one it then emits a
    ''' creation, an add to the form's controls, and its size, position and caption. Left edges and
    ''' widths tile a single row without gaps: first 2 to 27, previous 27 to 50, text box 50 to 118,
    ''' next 118 to 141, last 141 to 166.
    ''' </summary>
    Private Sub AddNavigationControls(ByVal MyType As CodeDom.CodeTypeDeclaration, ByVal InitializeMethod As CodeDom.CodeMemberMethod)
        Dim cButton As CodeDom.CodeMemberField
        Dim cButtonLast As CodeDom.CodeMemberField
        Dim cButtonPrevious As CodeDom.CodeMemberField
        Dim cButtonNext As CodeDom.CodeMemberField
        Dim tTextBox As CodeDom.CodeMemberField

        ' Failures are shown in a message box and swallowed, as in AddDataGrid.
        Try

            ' As with MyGrid, the field names carry WithEvents. The statements below refer to them
            ' as BNavFirst, tNavPos and so on, which still resolve because VB identifiers are not
            ' case-sensitive.
            cButton = New CodeDom.CodeMemberField("System.Windows.Forms.Button", "Withevents bNavFirst")
            cButtonPrevious = New CodeDom.CodeMemberField("System.Windows.Forms.Button", "Withevents bNavPrevious")
            cButtonNext = New CodeDom.CodeMemberField("System.Windows.Forms.Button", "Withevents bNavNext")
            cButtonLast = New CodeDom.CodeMemberField("System.Windows.Forms.Button", "Withevents bNavLast")
            tTextBox = New CodeDom.CodeMemberField("System.Windows.Forms.TextBox", "Withevents TNavPos")

            With MyType
                cButton.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(cButton)

                cButtonPrevious.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(cButtonPrevious)
                cButtonNext.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(cButtonNext)
                cButtonLast.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(cButtonLast)

                tTextBox.Attributes = MemberAttributes.FamilyAndAssembly
                .Members.Add(tTextBox)
            End With

            With InitializeMethod.Statements
                ' A field name holding a dotted path, such as BNavFirst.Height, is written out as
                ' text, producing an assignment to Me.BNavFirst.Height.
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavFirst"), _
                    New CodeDom.CodeObjectCreateExpression( _
                        New CodeDom.CodeTypeReference(GetType(System.Windows.Forms.Button)))))
                ' Each control joins the form's Controls collection right after creation, and its
                ' size and position are set afterwards.
                .Add(New CodeDom.CodeSnippetStatement("Me.controls.add(BNavFirst)"))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavFirst.Height"), _
                New CodeDom.CodePrimitiveExpression(23)))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavFirst.Width"), _
                New CodeDom.CodePrimitiveExpression(25)))
                ' frmHeight is read when this runs and baked in as a literal, so it must already
                ' hold the intended value. Later changes to it do not move the buttons.
                .Add(New CodeDom.CodeAssignStatement( _
                     New CodeDom.CodeFieldReferenceExpression( _
                         New CodeDom.CodeThisReferenceExpression(), "BNavFirst.Top"), _
                       New CodeDom.CodePrimitiveExpression(frmHeight - 2)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavFirst.left"), _
                     New CodeDom.CodePrimitiveExpression(2)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavFirst.Text"), _
                     New CodeDom.CodePrimitiveExpression("<<")))

                '************************
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavPrevious"), _
                    New CodeDom.CodeObjectCreateExpression( _
                        New CodeDom.CodeTypeReference(GetType(System.Windows.Forms.Button)))))
                .Add(New CodeDom.CodeSnippetStatement("Me.controls.add(BNavPrevious)"))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavPrevious.Height"), _
                New CodeDom.CodePrimitiveExpression(23)))
                ' The inner buttons are 23 wide and the outer ones 25, which keeps the row
                ' contiguous with the left values used here.
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavPrevious.Width"), _
                New CodeDom.CodePrimitiveExpression(23)))
                .Add(New CodeDom.CodeAssignStatement( _
                     New CodeDom.CodeFieldReferenceExpression( _
                         New CodeDom.CodeThisReferenceExpression(), "BNavPrevious.Top"), _
                       New CodeDom.CodePrimitiveExpression(frmHeight - 2)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavPrevious.left"), _
                     New CodeDom.CodePrimitiveExpression(27)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavPrevious.Text"), _
                     New CodeDom.CodePrimitiveExpression("<")))

                '************************
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavNext"), _
                    New CodeDom.CodeObjectCreateExpression( _
                        New CodeDom.CodeTypeReference(GetType(System.Windows.Forms.Button)))))
                .Add(New CodeDom.CodeSnippetStatement("Me.controls.add(BNavNext)"))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavNext.Height"), _
                New CodeDom.CodePrimitiveExpression(23)))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavNext.Width"), _
                New CodeDom.CodePrimitiveExpression(23)))
                .Add(New CodeDom.CodeAssignStatement( _
                     New CodeDom.CodeFieldReferenceExpression( _
                         New CodeDom.CodeThisReferenceExpression(), "BNavNext.Top"), _
                       New CodeDom.CodePrimitiveExpression(frmHeight - 2)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavNext.left"), _
                     New CodeDom.CodePrimitiveExpression(118)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavNext.Text"), _
                     New CodeDom.CodePrimitiveExpression(">")))

                '************************
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavLast"), _
                    New CodeDom.CodeObjectCreateExpression( _
                        New CodeDom.CodeTypeReference(GetType(System.Windows.Forms.Button)))))
                .Add(New CodeDom.CodeSnippetStatement("Me.controls.add(BNavLast)"))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavLast.Height"), _
                New CodeDom.CodePrimitiveExpression(23)))
                .Add(New CodeDom.CodeAssignStatement( _
                    New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "BNavLast.Width"), _
                New CodeDom.CodePrimitiveExpression(25)))
                .Add(New CodeDom.CodeAssignStatement( _
                     New CodeDom.CodeFieldReferenceExpression( _
                         New CodeDom.CodeThisReferenceExpression(), "BNavLast.Top"), _
                       New CodeDom.CodePrimitiveExpression(frmHeight - 2)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavLast.left"), _
                     New CodeDom.CodePrimitiveExpression(141)))
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "BNavLast.Text"), _
                     New CodeDom.CodePrimitiveExpression(">>")))

                '************************
                .Add(New CodeDom.CodeAssignStatement( _
             New CodeDom.CodeFieldReferenceExpression( _
                        New CodeDom.CodeThisReferenceExpression(), "tNavPos"), _
                    New CodeDom.CodeObjectCreateExpression( _
                        New CodeDom.CodeTypeReference(GetType(System.Windows.Forms.TextBox)))))


                .Add(New CodeDom.CodeSnippetStatement("Me.controls.add(tNavPos)"))

                ' The text box is 20 high against the buttons' 23 and shares their top, so its
                ' bottom edge sits 3 above theirs.
                .Add(New CodeDom.CodeAssignStatement( _
                   New CodeDom.CodeFieldReferenceExpression( _
                       New CodeDom.CodeThisReferenceExpression(), "tNavPos.Height"), _
                     New CodeDom.CodePrimitiveExpression(20)))
                .Add(New CodeDom.CodeAssignStatement( _
                  New CodeDom.CodeFieldReferenceExpression( _
                      New CodeDom.CodeThisReferenceExpression(), "tNavPos.Width"), _
                    New CodeDom.CodePrimitiveExpression(68)))
                .Add(New CodeDom.CodeAssignStatement( _
                  New CodeDom.CodeFieldReferenceExpression( _
                      New CodeDom.CodeThisReferenceExpression(), "tNavPos.Top"), _
                          New CodeDom.CodePrimitiveExpression(frmHeight - 2)))
                ' The text box fills the gap between the previous and next buttons. No text is
                ' assigned, so it starts empty.
                .Add(New CodeDom.CodeAssignStatement( _
                  New CodeDom.CodeFieldReferenceExpression( _
                      New CodeDom.CodeThisReferenceExpression(), "tNavPos.left"), _
                    New CodeDom.CodePrimitiveExpression(50)))

            End With
        Catch ex As Exception
            MsgBox("AddNavigationControls() Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

End Module
End Namespace
