' Turns the module-level declarations of an Access form's code module into a CodeDom class and
' writes it out as Visual Basic source. CodeFormDeclarationParser builds a compile unit holding
' one namespace and one public class. It reads each declaration line through the late-bound Access
' object model, turns Dim lines into private fields and whole-line comments into class comments,
' and then hands the class to CodeFormProcParser. After that it generates code into a .tmp file
' and calls CodeCleanup. The form read is the one named by frmName, while fname only names the
' class and the output file.
Option Compare Text
#Region "Header"
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Environment
Imports Microsoft.Office.Interop

#End Region
Namespace Evolution
Partial Module Main

#Region "Functions"

	''' <summary>
	''' Returns the class declaration that also sits inside the generated compile unit. If any step
	''' outside the inner generation Try throws, a message box is shown and the result stays Nothing
	''' because it was never assigned. path is joined to fname with no separator, so it must already
	''' end with one.
	''' </summary>
	Private Function CodeFormDeclarationParser(ByVal path As String, ByVal fname As String, ByVal myAccessApp As Access.Application) As CodeDom.CodeTypeDeclaration
        Dim strLine As String = System.String.Empty
        Dim strRemainder As String = System.String.Empty
        Dim strDeclaration As String = System.String.Empty
        Dim codeCU As CodeDom.CodeCompileUnit
        Dim namespaceCur As CodeDom.CodeNamespace
        Dim lineCount As Integer
        Dim commentCount As Integer
        Dim i As Integer
        Dim intcount As Integer
        Dim k As Integer
        Dim j As Integer
        Dim strStore As System.Array
        Dim stritems As System.Array

        ' The compile unit owns the namespace and the namespace owns the class, so every member
        ' added to codeProject later is emitted by GenerateCodeFromCompileUnit without further
        ' wiring.
        codeCU = New CodeDom.CodeCompileUnit
        namespaceCur = New CodeDom.CodeNamespace("MyProject")
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("system"))
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("system.Drawing"))
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("system.Windows.Forms"))
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("system.Data"))
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("system.Data.SQlClient"))
        namespaceCur.Imports.Add(New CodeDom.CodeNamespaceImport("System.Configuration"))
        codeCU.Namespaces.Add(namespaceCur)
        ' Spaces become underscores, so a form name such as "Order Entry" yields the identifier
        ' Order_Entry; other characters pass through unchanged.
        Dim codeProject As New CodeDom.CodeTypeDeclaration(fname.Replace(" ", "_"))
        codeProject.IsClass = True
        codeProject.TypeAttributes = Reflection.TypeAttributes.Public
        namespaceCur.Types.Add(codeProject)

        Try

            lineCount = myAccessApp.Forms(frmName).Module.CountOfLines
            commentCount = myAccessApp.Forms(frmName).Module.CountOfDeclarationLines

            If (commentCount > 0) Then
                For i = 1 To commentCount
                    ' DoEvents lets the user interface keep responding while each line is fetched
                    ' from Access.
                    Application.DoEvents()
                    strLine = myAccessApp.Forms(frmName).Module.Lines(i, 1)
                    ' ISRecordset receives every declaration line, Dim or not, before the line is
                    ' classified.
                    Call ISRecordset(strLine)

                    ' Only lines that start with the word Dim, in any case, are declarations here.
                    ' Other lines, such as Private or Public declarations, fall through to the
                    ' comment check below.
                    If Regex.IsMatch(strLine, "^\s*Dim\s", RegexOptions.IgnoreCase) Then
                        ' A line with no comma holds one variable; a line with commas goes to the
                        ' list branch, which splits it into items.
                        If (InStr(strLine, ",", CompareMethod.Text) = 0) Then
                            ' A Dim with no As clause, or any text containing Variant in any case,
                            ' becomes an Object field. For example, "Dim total" and "Dim v As
                            ' Variant" both take this branch, while "Dim n As Long" goes to the
                            ' typed branch.
                            If ((Not Regex.IsMatch(strLine, "\bAs\b", RegexOptions.IgnoreCase)) Or _
                                (InStr(strLine, "Variant", CompareMethod.Text) > 0)) Then
                                ' Any line containing Option in any case is skipped here and adds
                                ' no field.
                                If (InStr(strLine, "Option", CompareMethod.Text) = 0) Then
                                    ' Splitting on "As " leaves the name part in element 0. With
                                    ' no As clause nothing splits, j is 0, and the whole line is
                                    ' used as the name.
                                    strStore = Regex.Split(strLine, "\bAs ", RegexOptions.IgnoreCase)
                                    j = strStore.GetUpperBound(0)
                                    If j > 0 Then
                                        strRemainder = CStr(strStore(0))
                                        strDeclaration = CStr(strStore(1))
                                    Else
                                        strRemainder = strLine
                                    End If
                                    ' The leading word Dim and its space are dropped, e.g. "Dim x "
                                    ' becomes "x ".
                                    While Regex.IsMatch(strRemainder, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                        ' TrimStart runs first so that indented lines still lose
                                        ' exactly the four characters of "Dim " and its separator.
                                        ' The loop repeats only while the text still begins with
                                        ' Dim followed by whitespace.
                                        strRemainder = strRemainder.TrimStart.Remove(0, 4)
                                    End While
                                    ' Fields from this branch always get this fixed type string,
                                    ' so a declared Variant type is never passed to ParseLine.
                                    Dim cmfDim1 As New CodeDom.CodeMemberField("Object'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead.", strRemainder)
                                    cmfDim1.Attributes = CodeDom.MemberAttributes.Private
                                    codeProject.Members.Add(cmfDim1)
                                End If
                            Else
                                ' Unlike the Object branch, a split that yields one element adds
                                ' no field at all. For example, "Dim n As" at the end of a line
                                ' matches the As test but has no "As " to split on.
                                strStore = Regex.Split(strLine, "\bAs ", RegexOptions.IgnoreCase)
                                j = strStore.GetUpperBound(0)
                                If j > 0 Then
                                    strRemainder = CStr(strStore(0))
                                    strDeclaration = CStr(strStore(1))
                                    While Regex.IsMatch(strRemainder, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                        strRemainder = strRemainder.TrimStart.Remove(0, 4)
                                    End While
                                    ' Only the text after As goes through ParseLine, and its
                                    ' result becomes the field type. For example, "Dim n As Long"
                                    ' gives the name "n " and the type text "Long" before
                                    ' ParseLine.
                                    strDeclaration = ParseLine(strDeclaration)
                                    Dim cmfDim2 As New CodeDom.CodeMemberField(strDeclaration, strRemainder)
                                    cmfDim2.Attributes = CodeDom.MemberAttributes.Private
                                    codeProject.Members.Add(cmfDim2)
                                End If
                            End If
                        Else ' dimd list of variables all as one type
                            ' Each comma-separated item is classified on its own, so "Dim a, b As
                            ' Long" gives a as Object and b as whatever ParseLine makes of Long.
                            ' Only the first item still begins with Dim for the While loops to
                            ' strip.
                            stritems = strLine.Split(","c)
                            'Parse If there is an As <datatype>
                            intcount = stritems.GetUpperBound(0)
                            For k = 0 To intcount
                                ' strLine is overwritten with the item text, so the rest of this
                                ' iteration sees only that item.
                                strLine = stritems(k)
                                If ((Not Regex.IsMatch(strLine, "\bAs\b", RegexOptions.IgnoreCase)) Or _
                                    (InStr(strLine, "Variant", CompareMethod.Text) > 0)) Then
                                    If (InStr(strLine, "Option", CompareMethod.Text) = 0) Then
                                        strStore = Regex.Split(strLine, "\bAs ", RegexOptions.IgnoreCase)
                                        j = strStore.GetUpperBound(0)
                                        If j > 0 Then
                                            strRemainder = CStr(strStore(0))
                                            strDeclaration = CStr(strStore(1))
                                        Else
                                            strRemainder = strLine
                                        End If
                                        While Regex.IsMatch(strRemainder, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                            strRemainder = strRemainder.TrimStart.Remove(0, 4)
                                        End While
                                        Dim cmfDimAs1 As New CodeDom.CodeMemberField("Object'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead.", strRemainder)
                                        cmfDimAs1.Attributes = CodeDom.MemberAttributes.Private
                                        codeProject.Members.Add(cmfDimAs1)
                                    End If
                                Else
                                    strStore = Regex.Split(strLine, "\bAs ", RegexOptions.IgnoreCase)
                                    j = strStore.GetUpperBound(0)
                                    If j > 0 Then
                                        strRemainder = CStr(strStore(0))
                                        strDeclaration = CStr(strStore(1))
                                        While Regex.IsMatch(strRemainder, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                            strRemainder = strRemainder.TrimStart.Remove(0, 4)
                                        End While
                                        strDeclaration = ParseLine(strDeclaration)
                                        Dim cmfDimAs2 As New CodeDom.CodeMemberField(strDeclaration, strRemainder)
                                        cmfDimAs2.Attributes = CodeDom.MemberAttributes.Private
                                        codeProject.Members.Add(cmfDimAs2)
                                    End If
                                End If
                            Next

                        End If
                    Else
                        ' Non-Dim lines are kept only when they are whole-line comments; other
                        ' declarations add nothing to the class in this loop.
                        If strLine.Trim().StartsWith("'") Then
                            ' TrimStart drops every leading apostrophe, so "'' note" becomes "
                            ' note". The generator supplies its own comment marker.
                            codeProject.Comments.Add(New CodeDom.CodeCommentStatement(strLine.Trim().TrimStart("'"c)))
                        End If
                    End If
                Next
            End If

            ' Procedures are parsed after all declarations, so fields and comments are already on
            ' the class. The returned declaration replaces codeProject and is what this function
            ' returns.
            codeProject = CodeFormProcParser(codeProject, myAccessApp)

            ' The output file is path & fname & ".tmp". For example, path "out\" and fname "Order
            ' Entry" give "out\Order Entry.tmp", keeping the space that the class name lost.
            Dim sw As New IO.StreamWriter(path & fname & ".tmp")
            Try
                Dim codeProvider As CodeDom.Compiler.CodeDomProvider
                ' "VB" selects the Visual Basic provider, so the whole compile unit is written as
                ' Visual Basic, including its imports and namespace.
                codeProvider = CodeDom.Compiler.CodeDomProvider.CreateProvider("VB")
                codeProvider.GenerateCodeFromCompileUnit(codeCU, sw, Nothing)
            Catch errX As Exception
                ' A generation error is reported but not rethrown. The stream is still closed,
                ' CodeCleanup still runs, and the class is still returned.
                MsgBox("Error Creating Compile Unit - " & errX.Message)
            Finally
                sw.Close()
            End Try
            ' CodeCleanup receives the base name without the ".tmp" extension.
            Call CodeCleanup(path & fname)
            CodeFormDeclarationParser = codeProject
        Catch errX As Exception
            ' Failures in reading from Access, in procedure parsing or in cleanup end up here, and
            ' the caller then receives Nothing.
            MsgBox("CodeFormDeclarationParser Error - " & errX.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Evolution Error")
        End Try

    End Function

#End Region

End Module
End Namespace
