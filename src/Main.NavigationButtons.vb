' Builds Visual Basic source for First, Previous, Next and Last record-navigation click handlers
' and adds it to a CodeDom type declaration. There are two alternative builders. The grid-oriented
' one emits handlers that move cManagerDG, copy the current grid row's values into ArrDGResult,
' and rewrite the tNavPos caption themselves. The binding-manager one emits shorter handlers that
' only move MyBmb, plus a PositionChanged handler that keeps the caption current. Both emit
' methods with the same names, so a given type should receive only one of them. The emitted code
' uses names such as MyGrid, cManagerDG and tNavPos that the target type must already declare.
Option Compare Text

Namespace Evolution
Partial Module Main

    ''' <summary>
    ''' Adds four Private handlers in the order First, Previous, Next, Last. Each body is a run of
    ''' single-line snippets whose Try, If, Else, End If and End Try keywords only balance as a
    ''' whole. Adding, dropping or reordering one line therefore breaks the emitted code, not this
    ''' routine.
    ''' </summary>
    Private Sub AddStandardNavigationButtons(ByVal mytype As System.CodeDom.CodeTypeDeclaration)
        Try
            'To be used with DataGrid with data set as datasource
            Dim method7 As New System.CodeDom.CodeMemberMethod
            With method7
                ' Name holds the whole signature text, including the parameter list and the
                ' Handles clause, rather than a bare identifier. That text is what ties the
                ' emitted method to the bNavFirst.Click event.
                .Name = "bNavFirst_Click(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles bNavFirst.Click"
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Try"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Dim CurrRow as DataRow"))
                ' When already on the first row, the position is left alone but the row is still
                ' re-read, so ArrDGResult is refreshed on every click either way.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("If cManagerDG.Position = 0 Then"))
                ' The current row comes from the grid's own BindingContext entry for its
                ' DataSource and DataMember. The cast to DataRowView requires the grid to be bound
                ' to a DataSet-style source, as the comment above says.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Else"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("cManagerDG.Position = 0"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End If"))
                ' The caption is one-based: Position 0 with Count 12 shows "1 of 12".
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("tNavPos.Text = String.Format(""{0} of {1}"", cManagerDG.Position + 1,cManagerDG.Count)"))
                ' Any exception in the emitted handler is caught there and shown in a message box
                ' titled with the form's name, so a click does not propagate it.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Catch ex As Exception"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MsgBox(""Error Occurred in Procedure bNavFirst_Click - "" & ex.message, MsgBoxStyle.Critical,Me.Name & "" Error"")"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End Try"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Name = "bNavPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNavPrevious.Click"
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Try"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Dim CurrRow as DataRow"))
                ' This guard keeps Position from going below zero. On the first row a click only
                ' rewrites the caption, and ArrDGResult keeps its previous value.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("If cManagerDG.Position > 0 Then"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("cManagerDG.Position -= 1"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End If"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("tNavPos.Text = String.Format(""{0} of {1}"", cManagerDG.Position + 1,cManagerDG.Count)"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Catch ex As Exception"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MsgBox(""Error Occurred in Procedure bNavPrevious_Click - "" & ex.message, MsgBoxStyle.Critical,Me.Name & "" Error"")"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End Try"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Name = "bNavNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNavNext.Click"
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Try"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Dim CurrRow as DataRow"))
                ' Upper guard: with Count 5, Position 3 moves to 4 and shows "5 of 5". A further
                ' click fails the test 4 < 4 and only rewrites the caption.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("If cManagerDG.Position < cManagerDG.Count - 1 Then"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("cManagerDG.Position += 1"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End If"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("tNavPos.Text = String.Format(""{0} of {1}"", cManagerDG.Position + 1,cManagerDG.Count)"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Catch ex As Exception"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MsgBox(""Error Occurred in Procedure bNavNext_Click - "" & ex.message, MsgBoxStyle.Critical,Me.Name & "" Error"")"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End Try"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Name = "bNavLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNavLast.Click"
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Try"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Dim CurrRow as DataRow"))
                ' Same shape as the First handler. If already on the last row it re-reads that
                ' row; otherwise it jumps to Count - 1, so Count 5 lands on Position 4.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("If cManagerDG.Position = cManagerDG.Count - 1 Then"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Else"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("cManagerDG.Position = cManagerDG.Count - 1"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("CurrRow = CType(MyGrid.BindingContext(MyGrid.DataSource, MyGrid.DataMember).Current, DataRowView).Row"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("ArrDGResult  = CurrRow.ItemArray"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End If"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("tNavPos.Text = String.Format(""{0} of {1}"", cManagerDG.Position + 1,cManagerDG.Count)"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("Catch ex As Exception"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MsgBox(""Error Occurred in Procedure bNavLast_Click - "" & ex.message, MsgBoxStyle.Critical,Me.Name & "" Error"")"))
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("End Try"))
                mytype.Members.Add(method7)
            End With
        Catch ex As Exception
            ' A failure while building stops at that point. Handlers added before it stay in
            ' mytype, so the type can end up with only some of the four.
            MsgBox("AddStandardNavigationButtons() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

    ''' <summary>
    ''' Emits four handlers that only change MyBmb.Position, plus MyBmb_PositionChanged, which
    ''' rewrites tNavPos. In this variant the caption follows any change of position, whether made
    ''' by these buttons or by other code moving MyBmb.
    ''' </summary>
    Private Sub AddNavigationForBindingManagerBase(ByVal mytype As System.CodeDom.CodeTypeDeclaration)
        Try
            'To be used with binding manager base used to navigate forms data eg cust_name etc
            Dim method7 As New System.CodeDom.CodeMemberMethod
            With method7
                .Name = "bNavFirst_Click(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles bNavFirst.Click"
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MyBmb.Position = 0"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Name = "bNavPrevious_Click(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles bNavPrevious.Click"
                ' The emitted line has no bounds test of its own, unlike bNavPrevious in the grid
                ' variant. What happens at Position 0 is left to MyBmb's Position setter.
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MyBmb.Position -= 1"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Name = "bNavNext_Click(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles bNavNext.Click"
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MyBmb.Position += 1"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Attributes = System.CodeDom.MemberAttributes.Private
                .Name = "bNavLast_Click(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles bNavLast.Click"
                ' The last index is Count - 1: Count 8 gives Position 7, which the PositionChanged
                ' handler shows as "8 of 8".
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("MyBmb.Position = MyBmb.Count -1"))
                mytype.Members.Add(method7)
            End With

            method7 = New System.CodeDom.CodeMemberMethod
            With method7
                .Attributes = System.CodeDom.MemberAttributes.Private
                ' This is the only handler that writes the caption in this variant.
                .Name = "MyBmb_PositionChanged(ByVal sender as System.Object, ByVal e as System.EventArgs) Handles MyBmb.PositionChanged"
                .Statements.Add(New System.CodeDom.CodeSnippetExpression("tNavPos.Text = String.Format(""{0} of {1}"", MyBmb.Position + 1,MyBmb.Count)"))
                mytype.Members.Add(method7)
            End With
        Catch ex As Exception
            ' As in the grid variant, handlers added before a failure remain in mytype.
            MsgBox("AddNavigationForBindingManagerBase() Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub


End Module
End Namespace
