' Converts the code module of an Access form into CodeDom members on the given type declaration,
' with one CodeMemberMethod for each procedure. It reads procedure names from the form module
' named by frmName. For each one it derives a method name, a signature or Handles clause, a return
' type and parameters, then copies the body lines as snippet statements after passing each through
' ParseDecLines, ParseLine and, when chkDAO is set, DAOConvert. Setup statements built from the
' shared lists ColorArray, TBoxControlSource, CtrlBinding and ComboRowsource go into the Load
' handler, which is either the converted Form_Open or a separate method built when there is none.
' Grid formatting, a propOpenArgs property and navigation members follow, depending on formtype
' and AddNavButtons, and each step has its own Try with a MsgBox so a failure is reported and
' conversion goes on.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports System
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.Win32

Namespace Evolution
Partial Module Main

    ''' <summary>
    ''' Returns the same mytype it was given, with members added; if an exception reaches the outer
    ''' handler, the function name is never assigned and the result is Nothing.
    ''' </summary>
    Private Function CodeFormProcParser(ByVal mytype As CodeTypeDeclaration, ByVal myAccessApp As Access.Application) As CodeTypeDeclaration
        Try
            ' myproc is reused as the loop counter for name collection, parameter parsing and body
            ' copying; each For loop assigns it afresh before use.
            Dim NumberOfDeclarations, EndLineNum, StartLineNum, myproc, NumberofLinesinModule, NumberofRows, procbodystartline As Integer
            Dim StrProcArray, collect, strarray As Array
            ' DatagridFlag is set for a procedure whose name prefix matches a CtrlList entry and
            ' selects the control-event branch. StartFlag is set only when Form_Open is mapped to
            ' Load, and it tells the later block to put the form setup statements into that
            ' method.
            Dim DatagridFlag As Boolean = False
            Dim TableList As String
            Dim StartFlag As Boolean = False
            Dim MyLine, StrProcName, StrProName, CodeLine As String
            Dim STRNextProcName As String = String.Empty

            ' A failure here is only reported with a message, and execution carries on to the next
            ' step.
            Try
                NumberofLinesinModule = myAccessApp.Forms(frmName).Module.CountOfLines
            Catch ex As Exception
                MsgBox("Error Referencing Module - " & ex.Message)
            End Try

            NumberOfDeclarations = myAccessApp.Forms(frmName).Module.CountOfDeclarationLines

            ' Collects procedure names in module order into TableList as a comma-terminated list,
            ' such as "Form_Open,cmdOK_Click,". ProcOfLine gives the procedure a line belongs to,
            ' and the skip inside the loop jumps past the rest of that procedure's lines.
            Try
                For myproc = 1 To myAccessApp.Forms(frmName).Module.CountOfLines
                    If Not myAccessApp.Forms(frmName).Module.ProcOfLine(myproc, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc) Is Nothing Then
                        StrProcName = myAccessApp.Forms(frmName).Module.ProcOfLine(myproc, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                        If InStr("," & TableList, "," & StrProcName & ",") = 0 Then
                            TableList = TableList & StrProcName & ","
                            ' Skipping to the procedure's last line means each procedure is found
                            ' once, and Next lands on the first line of the next one. The InStr
                            ' check on the whole name also stops a name from being listed twice.
                            myproc = myproc + myAccessApp.Forms(frmName).Module.ProcCountLines(StrProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc) - 1
                        End If
                    End If
                Next myproc

            Catch ex As Exception
                MsgBox("Error getting procedure names - " & ex.Message)
            End Try

            ' TableList stays Nothing when no name was collected, and VB compares Nothing as equal
            ' to an empty string, so the per-procedure pass is skipped and only the default Load
            ' handler and the later members are built.
            If TableList <> "" Then
                ' Trimming the last comma keeps Split from producing an empty final entry, so
                ' "Form_Open,cmdOK_Click," gives exactly two names.
                TableList = TableList.TrimEnd(",")
                StrProcArray = TableList.Split(",")
                Try
                    For NPI As Integer = 0 To StrProcArray.GetUpperBound(0)
                        ' DoEvents lets the host UI process messages between procedures during a
                        ' long conversion.
                        Application.DoEvents()
                        Try
                            ' The flag and the prefix are reset for each procedure so the previous
                            ' one's values don't carry over.
                            DatagridFlag = False
                            StrProName = ""
                            StrProcName = StrProcArray(NPI)
                            ' The next name bounds where this procedure's body ends. The last
                            ' procedure has no next name and uses its own line count at the
                            ' body-copying step instead.
                            If NPI < StrProcArray.GetUpperBound(0) Then
                                STRNextProcName = StrProcArray(NPI + 1)
                            Else
                                STRNextProcName = String.Empty
                            End If
                            ' ProcBodyLine is the line holding the Sub or Function declaration
                            ' itself, after any comment lines VBE counts as the start of the
                            ' procedure; body copying begins on the line after it.
                            procbodystartline = myAccessApp.Forms(frmName).Module.ProcBodyLine(StrProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                        Catch ex As Exception
                            MsgBox("Error getting count of procedure lines in CodeFormProcParser " & ex.Message)
                        End Try

                        Dim M_Method As New CodeDom.CodeMemberMethod

                        Try
                            ' Each CtrlList entry is compared by its text before the first comma
                            ' against the name prefix derived next.
                            collect = CtrlList.ToArray
                            ' The prefix is the name with its last underscore segment dropped.
                            ' "cmd_Save_Click" splits into three parts and becomes "cmd_Save",
                            ' "Form_Open" becomes "Form", and a name with no underscore is used
                            ' whole. strarray keeps the split parts so the event name can be read
                            ' later.
                            If InStr(StrProcName, "_") > 0 Then
                                strarray = StrProcName.Split("_")
                                If strarray.GetUpperBound(0) > 1 Then
                                    StrProName = ""
                                    For I As Integer = 0 To strarray.GetUpperBound(0) - 1
                                        StrProName += strarray(I) & "_"
                                    Next
                                    StrProName = StrProName.TrimEnd("_")
                                Else
                                    StrProName = strarray(0)
                                End If
                            Else
                                StrProName = StrProcName
                            End If

                        Catch ex As Exception
                            MsgBox("Error setting procedure name  in CodeFormProcParser " & ex.Message)
                        End Try

                        Try
                            ' Matching is case-insensitive through ToUpper, and a match marks the
                            ' procedure as an event handler of a control listed in CtrlList.
                            For i As Integer = 0 To collect.GetUpperBound(0)
                                If StrProName.ToUpper = Left(collect(i), InStr(collect(i), ",") - 1).ToUpper Then
                                    DatagridFlag = True
                                Else
                                End If
                            Next
                        Catch ex As Exception
                            MsgBox("Error setting Form Event in CodeFormProcParser " & ex.Message)
                        End Try

                        ' Three cases follow. Form events become handlers on MyBase, other
                        ' non-control procedures keep their name and get a parsed signature, and
                        ' control events get a Handles clause on the control.
                        If DatagridFlag = False Then
                            If StrProName.ToUpper = "FORM" Then
                                Try
                                    M_Method.Name = frmName
                                    MyLine = strarray(strarray.GetUpperBound(0))

                                    ' Access form events are renamed to the event they map to:
                                    ' Open becomes Load and also sets StartFlag, Load becomes
                                    ' Activated, and Close becomes Closing. Any other event keeps
                                    ' its own name.
                                    Select Case MyLine.ToUpper
                                        Case "OPEN"
                                            MyLine = "Load"
                                            StartFlag = True
                                        Case "LOAD"
                                            MyLine = "Activated"
                                        Case "CLOSE"
                                            MyLine = "Closing"
                                        Case Else
                                    End Select
                                    ' The whole signature and Handles clause are carried in the
                                    ' Name text. For frmName "Main Form" and Form_Close the name
                                    ' becomes "Main_Form_Closing(ByVal sender As System.Object,
                                    ' ByVal e As System.EventArgs) Handles MyBase.Closing".
                                    M_Method.Name = frmName.Replace(" ", "_") & "_" & MyLine & "(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase." & MyLine
                                Catch ex As Exception
                                    MsgBox("Error setting Form Event in CodeFormProcParser " & ex.Message)

                                End Try

                            Else
                                M_Method.Name = StrProcName
                                ' StrProName now holds the declaration line text, which the return
                                ' type, continuation, parameter and access checks below all read.
                                StrProName = myAccessApp.Forms(frmName).Module.Lines(procbodystartline, 1)
                                Try
                                    If InStr(StrProName, ") As ") > 0 Then
                                        ' The return type is the text after ") As ", taken from
                                        ' the space after "As", so "Function Total(a As Long) As
                                        ' Double" gives " Double". If nothing follows, the code
                                        ' jumps to the label and leaves the return type unset.
                                        MyLine = Mid(StrProName, InStr(StrProName, ") As ") + 4, Len(StrProName))
                                        If MyLine = "" Then
                                            GoTo BypassReturnTypes
                                        Else
                                            M_Method.ReturnType = New CodeDom.CodeTypeReference(MyLine)
                                        End If
                                    Else
                                        ' A Function without an As clause gets Object, and a Sub
                                        ' gets no return type. Option Compare Text makes this
                                        ' InStr case-insensitive.
                                        If InStr(StrProName, "Function") > 0 Then
                                            M_Method.ReturnType = New CodeDom.CodeTypeReference(GetType(Object))
                                        End If
                                    End If
BypassReturnTypes:
                                Catch ex As Exception
                                    MsgBox("Error getting return types in CodeFormProcParser " & ex.Message)
                                End Try

                                Dim CombinedLine As String = String.Empty
                                Try
                                    ' An underscore ending the declaration is a line continuation,
                                    ' and following lines are appended until one does not end in
                                    ' one. This also moves procbodystartline, so the body copied
                                    ' later starts after the last continuation line.
                                    If StrProName.TrimEnd.EndsWith("_") Then
                                        ' The declaration lines are joined with no space, and
                                        ' underscores are removed from each continuation line.
                                        ' "Private Sub Calc(a As Integer, _" followed by "b As
                                        ' String)" becomes "Private Sub Calc(a As Integer,b As
                                        ' String)".
                                        CombinedLine = CombinedLine & StrProName.TrimEnd("_"c, Chr(0))
                                        CombinedLine = CombinedLine.Trim
                                        Do
                                            procbodystartline = procbodystartline + 1
                                            StrProName = myAccessApp.Forms(frmName).Module.Lines(procbodystartline, 1)
                                            CombinedLine = CombinedLine + StrProName.Replace("_", "").Trim
                                        Loop Until Not myAccessApp.Forms(frmName).Module.Lines(procbodystartline, 1).TrimEnd.EndsWith("_")
                                        StrProName = CombinedLine
                                    End If
                                Catch ex As Exception
                                    MsgBox("Error concatenating lines  in CodeFormProcParser " & ex.Message)
                                End Try

                                ' The parameter list is the text between the first "(" and the
                                ' first ")" of the declaration, for example "ByVal a As Integer, b
                                ' As String".
                                CombinedLine = Mid(StrProName, InStr(StrProName, "(") + 1, InStr(StrProName, ")") - InStr(StrProName, "(") - 1)
                                Try
                                    ' Parameters are added only when the list contains " As "
                                    ' somewhere, and a single parameter without an As clause is
                                    ' left out.
                                    If InStr(CombinedLine, " As ") > 0 Then
                                        Dim myparams As Array = CombinedLine.Split(",")
                                        Dim NewNumberofRows As Integer = myparams.GetUpperBound(0)
                                        For myproc = 0 To NewNumberofRows
                                            Dim ParamString As String = myparams(myproc)
                                            If InStr(ParamString, " As ") > 0 Then
                                                ' For "ByVal a As Integer", InStr finds " As " at 8,
                                                ' so the type is the substring from index 11,
                                                ' "Integer", and the name part is the first 7
                                                ' characters, "ByVal a". The regex then strips
                                                ' leading spaces and any ByVal, ByRef or Optional
                                                ' keywords, leaving "a".
                                                Dim ParamType As String = ParamString.Substring(InStr(ParamString, " As ") + 3, Len(ParamString) - InStr(ParamString, " As ") - 3)
                                                ParamString = ParamString.Substring(0, InStr(ParamString, " As ") - 1)
                                                ParamString = Regex.Replace(ParamString, "^\s*((ByVal|ByRef|Optional)\s+)*", "", RegexOptions.IgnoreCase)
                                                ' Under Option Compare Text these cases match
                                                ' regardless of case. The listed VB names map to
                                                ' System types, and any other type text is passed to
                                                ' CodeTypeReference unchanged.
                                                Select Case ParamType
                                                    Case "String"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.String)), ParamString))
                                                    Case "Integer"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.Int32)), ParamString))
                                                    Case "Long"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.Int64)), ParamString))
                                                    Case "Boolean"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.Boolean)), ParamString))
                                                    Case "Double"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.Double)), ParamString))
                                                    Case "Object"
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(GetType(System.Object)), ParamString))
                                                    Case Else
                                                        M_Method.Parameters.Add(New CodeParameterDeclarationExpression(New CodeTypeReference(ParamType), ParamString))
                                                End Select
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception
                                    MsgBox("Error Adding CodeTypeReference in CodeFormProcParser " & ex.Message)
                                End Try

                            End If

                        Else
                            Try
                                ' In the control branch the last name segment is the event, with
                                ' Exit mapped to Leave, so "txtName_Exit" gets "Handles
                                ' txtName.Leave". The default signature uses EventArgs, and
                                ' KeyPress and KeyDown are rebuilt with their own event argument
                                ' types.
                                MyLine = strarray(strarray.GetUpperBound(0))
                                If MyLine.ToUpper = "EXIT" Then
                                    MyLine = "Leave"
                                End If
                                M_Method.Name = StrProcName & "(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles " & StrProName & "." & MyLine
                                Select Case MyLine.ToUpper
                                    Case "KEYPRESS"
                                        M_Method.Name = StrProcName & "(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles " & StrProName & "." & MyLine
                                    Case "KEYDOWN"
                                        M_Method.Name = StrProcName & "(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles " & StrProName & "." & MyLine
                                    Case Else
                                End Select
                            Catch ex As Exception
                                MsgBox("Error Adding KEYPRESS Event in CodeFormProcParser " & ex.Message)
                            End Try

                        End If

                        Try
                            ' Public is tested second, so it wins if both words appear. In the
                            ' form and control branches StrProName holds only the name prefix, so
                            ' these checks see declaration text only for ordinary procedures.
                            If InStr(StrProName, "Private ") > 0 Then
                                M_Method.Attributes = CodeDom.MemberAttributes.Private
                            End If
                            If InStr(StrProName, "Public ") > 0 Then
                                M_Method.Attributes = CodeDom.MemberAttributes.Public
                            End If
                        Catch ex As Exception
                            MsgBox("Error Adding MyMember.Attributes in CodeFormProcParser " & ex.Message)
                        End Try

                        Dim myArray As Array

                        Dim myItem As Array
                        ' The setup statements are added before the Try snippet, so in the
                        ' generated Load handler they run ahead of, and outside, the error handler
                        ' around the converted Open code. StartFlag is cleared at the end so no
                        ' later method receives them.
                        If StartFlag Then
                            'BEGIN ADDING CONTROL COLOURS
                            myArray = ColorArray.ToArray
                            Try
                                ' Each ColorArray entry is "control,kind,value". Kind "F" sets
                                ' ForeColor and any other kind sets BackColor, so "txtName,F,255"
                                ' gives an assignment of ColorTranslator.FromOle(255) to the
                                ' ForeColor of the txtName field on Me.
                                For NumberofRows = 0 To myArray.GetUpperBound(0)
                                    MyLine = myArray(NumberofRows)
                                    myItem = MyLine.Split(",")
                                    StrProName = myItem(0)
                                    If myItem(1) = "F" Then
                                        M_Method.Statements.Add(New CodeAssignStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, StrProName & ".ForeColor"), New CodeSnippetExpression("System.Drawing.ColorTranslator.FromOle(" & myItem(2) & ")")))
                                    Else
                                        M_Method.Statements.Add(New CodeAssignStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, StrProName & ".BackColor"), New CodeSnippetExpression("System.Drawing.ColorTranslator.FromOle(" & myItem(2) & ")")))
                                    End If
                                Next
                            Catch ex As Exception
                                MsgBox("Error Adding the color modifiers in CodeFormProcParser " & ex.Message)
                            End Try

                            'END ADDING CONTROL COLOURS

                            'BEGIN ADDING DataGrid DATA BINDING
                            Try
                                If formtype = 1 Then
                                    AddDataGridDataBindings(myAccessApp, StrProName, MyLine, NumberofRows, M_Method, myArray, myItem)
                                End If

                            Catch ex As Exception
                                MsgBox("Error Adding the Data Grid Bindings in CodeFormProcParser " & ex.Message)
                            End Try
                            'END ADDING DataGrid DATA BINDING

                            'BEGIN ADDING CONTROL SOURCES
                            Try
                                If Not IsNothing(TBoxControlSource) Then
                                    If TBoxControlSource.Count > 0 Then
                                        ' A snippet holding a VB comment marks where the control
                                        ' source assignments start in the generated code.
                                        M_Method.Statements.Add(New CodeSnippetExpression("'Start of Control Source Expressions"))
                                        myArray = TBoxControlSource.ToArray
                                        For NumberofRows = 0 To myArray.GetUpperBound(0)
                                            MyLine = myArray(NumberofRows)
                                            ' TBoxControlSource entries are "control~expression",
                                            ' and the expression text is written as given as the
                                            ' right side of an assignment to that control's Text.
                                            myItem = MyLine.Split("~")
                                            StrProName = myItem(0)
                                            M_Method.Statements.Add(New CodeAssignStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, StrProName & ".Text"), New CodeSnippetExpression(myItem(1))))
                                        Next
                                    End If
                                End If

                            Catch ex As Exception
                                MsgBox("Error Text Box Control Sources in CodeFormProcParser " & ex.Message)
                            End Try


                            'END ADDING CONTROL SOURCES

                            'BEGIN ADDING BINDING MANAGER BASE
                            Try
                                ' AndAlso runs the Count test only when CtrlBinding is not Nothing.
                                If Not IsNothing(CtrlBinding) _
                                        AndAlso formtype = 0 AndAlso CtrlBinding.Count > 0 Then
                                    ' Binding manager setup is used only for formtype 0 with a
                                    ' non-empty CtrlBinding, while formtype 1 gets the grid
                                    ' bindings above instead.
                                    AddBindingManagerBase(myAccessApp, StrProName, MyLine, NumberofRows, M_Method, myArray, myItem)
                                End If
                                If Not IsNothing(ComboRowsource) Then
                                    If ComboRowsource.Count > 0 Then
                                        GetControlRowSourcesFromComboRowSource(StrProName, MyLine, NumberofRows, M_Method, myArray, myItem)
                                    End If
                                End If
                            Catch ex As Exception
                                MsgBox("Error Adding Binding Manager Base Variables in CodeFormProcParser " & ex.Message)
                            End Try
                            'END ADDING BINDING MANAGER BASE
                            StartFlag = False
                        End If

                        ' Try, Catch and End Try are added as raw snippets around the copied body
                        ' lines, so the generated body is wrapped in an error handler that names
                        ' the procedure.
                        M_Method.Statements.Add(New CodeSnippetExpression("Try"))

                        ' StartLineNum and EndLineNum, from ProcStartLine and ProcCountLines, are
                        ' passed to DAOConvert along with each line's number. For the last
                        ' procedure they also fix where the body ends.
                        StartLineNum = myAccessApp.Forms(frmName).Module.ProcStartLine(StrProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)

                        EndLineNum = myAccessApp.Forms(frmName).Module.ProcCountLines(StrProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)

                        If STRNextProcName <> String.Empty Then
                            Try
                                ' Every procedure except the last is read from the line after its
                                ' declaration up to the line before its End line, which is the
                                ' line before the start line of the next procedure.
                                For myproc = procbodystartline + 1 To myAccessApp.Forms(frmName).Module.ProcStartLine(STRNextProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc) - 2
                                    CodeLine = myAccessApp.Forms(frmName).Module.Lines(myproc, 1)

                                    ' Each body line goes through ParseDecLines, then ParseLine,
                                    ' then DAOConvert when chkDAO is set. Each step works on the
                                    ' previous one's output, and the result is added as a snippet
                                    ' statement.
                                    CodeLine = ParseDecLines(CodeLine)

                                    Dim newstatement As CodeSnippetStatement

                                    CodeLine = ParseLine(CodeLine)

                                    If chkDAO Then

                                        CodeLine = DAOConvert(CodeLine, myproc, StrProcName, EndLineNum, StartLineNum, myAccessApp, frmName)

                                    End If

                                    newstatement = New CodeSnippetStatement(CodeLine)
                                    M_Method.Statements.Add(newstatement)
                                Next
                            Catch ex As Exception
                                MsgBox("Error processing DAO in CodeFormProcParser " & ex.Message)
                            End Try
                        Else
                            Try
                                ' The last procedure's End line is StartLineNum plus its line
                                ' count minus 1, so copying stops one line before it. With start
                                ' 40 and 8 lines the End line is 47 and the body runs to 46.
                                For myproc = procbodystartline + 1 To myAccessApp.Forms(frmName).Module.ProcCountLines(StrProcName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc) + StartLineNum - 2
                                    CodeLine = myAccessApp.Forms(frmName).Module.Lines(myproc, 1)
                                    CodeLine = ParseDecLines(CodeLine)

                                    CodeLine = ParseLine(CodeLine)

                                    If chkDAO Then

                                        CodeLine = DAOConvert(CodeLine, myproc, StrProcName, EndLineNum, StartLineNum, myAccessApp, frmName)

                                    End If

                                    Dim newstatement As CodeSnippetStatement
                                    newstatement = New CodeSnippetStatement(CodeLine)
                                    M_Method.Statements.Add(newstatement)
                                Next

                            Catch ex As Exception
                                MsgBox("Error processing DAO in CodeFormProcParser " & ex.Message)
                            End Try
                        End If

                        M_Method.Statements.Add(New CodeSnippetExpression("Catch ex as Exception"))
                        ' For procedure "cmdOK_Click" the generated line reads msgbox ("Error in
                        ' cmdOK_Click - " & ex.message, MsgBoxStyle.Critical, "Error in
                        ' Application " & Me.Name).
                        M_Method.Statements.Add(New CodeSnippetExpression("msgbox (" & Chr(34) & "Error in " & StrProcName & " - " & Chr(34) & " & ex.message, MsgBoxStyle.Critical, " & Chr(34) & "Error in Application " & Chr(34) & " & Me.Name)"))
                        M_Method.Statements.Add(New CodeSnippetExpression("End Try"))


                        ' Methods are added to mytype in module order.
                        mytype.Members.Add(M_Method)
                    Next

                Catch ex As Exception
                    ' This handler sits outside the loop, so an exception that escapes an inner
                    ' step ends the pass over all remaining procedures.
                    MsgBox("Error processing Procedures in CodeFormProcParser " & ex.Message)
                End Try

            End If
            ' TableList has lost its trailing comma, so it is wrapped in commas on both sides to
            ' test for the whole name Form_Open, and Option Compare Text makes the test
            ' case-insensitive. "Form_Load,cmdOK_Click" becomes ",Form_Load,cmdOK_Click,", the
            ' search fails, and a Load handler is built.
            If InStr("," & TableList & ",", ",Form_Open,") = 0 Then
                ' With no Form_Open procedure in the module, a Load handler is built only to hold
                ' the colour, grid, control source and binding setup.
                Dim LoadArray, LoadItem As Array
                Dim M_LoadEvent As New CodeDom.CodeMemberMethod

                M_LoadEvent.Name = frmName.Replace(" ", "_") & "_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load"
                M_LoadEvent.Attributes = CodeDom.MemberAttributes.Private

                ' Setup is added in the same order as in the Form_Open branch: colours, then grid
                ' bindings for formtype 1, control sources, binding manager base for formtype 0,
                ' and finally combo row sources.
                AddColorModifiers(StrProName, MyLine, NumberofRows, M_LoadEvent, LoadArray, LoadItem)

                If formtype = 1 Then
                    AddDataGridDataBindings(myAccessApp, StrProName, MyLine, NumberofRows, M_LoadEvent, LoadArray, LoadItem)
                End If

                If TBoxControlSource.Count > 0 Then
                    GetControlControlSourcesFromTBoxControlSource(StrProName, MyLine, NumberofRows, M_LoadEvent, LoadArray, LoadItem)

                End If

                If Not IsNothing(CtrlBinding) _
                    AndAlso formtype = 0 AndAlso CtrlBinding.Count > 0 Then
                    AddBindingManagerBase(myAccessApp, StrProName, MyLine, NumberofRows, M_LoadEvent, LoadArray, LoadItem)
                End If
                If Not IsNothing(ComboRowsource) Then
                    If ComboRowsource.Count > 0 Then
                        GetControlRowSourcesFromComboRowSource(StrProName, MyLine, NumberofRows, M_LoadEvent, LoadArray, LoadItem)
                    End If
                End If

                mytype.Members.Add(M_LoadEvent)
            End If

            ' For formtype 1 the grid formatting member is added after all procedures and the Load
            ' handler.
            If formtype = 1 Then
                AddInSubFormatGrid(mytype, StrProName, MyLine, NumberofRows)
            End If


            Try
                ' propOpenArgs exposes the form's OpenArgs field through a public Object property,
                ' and its setter assigns the VB setter's implicit Value argument to that field.
                Dim myProp As New CodeDom.CodeMemberProperty
                With myProp
                    .HasGet = True
                    .HasSet = True
                    .Attributes = CodeDom.MemberAttributes.Public
                    .Name = "propOpenArgs"
                    .Type = New CodeTypeReference("Object")
                    .GetStatements.Add(New CodeMethodReturnStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, "OpenArgs")))
                    .SetStatements.Add(New CodeAssignStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, "OpenArgs"), _
                        New CodeArgumentReferenceExpression("Value")))
                    mytype.Members.Add(myProp)
                End With
            Catch ex As Exception
                MsgBox("Error adding form arguments in CodeFormProcParser " & ex.Message)
            End Try

            ' Navigation members are added only when AddNavButtons is set: standard buttons for
            ' formtype 1, and AddNavigationForBindingManagerBase for any other formtype.
            If AddNavButtons Then
                If formtype = 1 Then
                    AddStandardNavigationButtons(mytype)
                Else
                    AddNavigationForBindingManagerBase(mytype)
                End If
            End If
            CodeFormProcParser = mytype

        Catch ex As Exception
            ' Ending here leaves the function result unassigned, so the caller receives Nothing
            ' instead of mytype.
            MsgBox("CodeFormProcParser Error - " & ex.Message & " -" & ex.Source, MsgBoxStyle.Critical, "Evolution Error")
        End Try

    End Function


End Module
End Namespace
