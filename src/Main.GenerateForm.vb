Option Compare Text

Imports Evolution.modConversionEngine
Imports System.IO
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports Microsoft.Office.Interop

Namespace Evolution
Partial Module Main

    ''' <summary>
    ''' Builds a partial Form class for the Access form fname and writes it to txtpath &amp; fname
    ''' &amp; ".Designer.tmp", then hands it to CodeFormDeclarationParser and CodeCleanup. Every
    ''' property is read through myAccessApp.Forms(fname), so the form must be open there. The steps
    ''' run in a fixed order: tab controls and pages first, then option groups, then all other
    ''' controls. This order fills tabPageControls and ctrlgroupList before any control looks itself up in
    ''' them. A failing step shows a message box and the run goes on.
    ''' </summary>
    Public Sub GenerateForm(ByVal fname As String, ByVal myAccessApp As Access.Application, ByVal ftbConvert As Boolean, ByVal txtpath As String)
        'Use the CodeDom compileunit object to create the file, this object
        'can contain multiple namespaces, a namespace can contain multiple classes 
        Dim tabPageControls As New ArrayList
        ' Both lists are locals, so each call starts with no containers. tabPageControls gets one
        ' "Page,Child" entry per tab page child, and ctrlgroupList gets one "Group,Child,Left,Top"
        ' entry per option group child. Every later search splits an entry on commas and compares
        ' element 1 with the raw Access name of the control being placed. Element 0 of the
        ' matching entry names the container field the control is added to.
        Dim ctrlgroupList As New ArrayList
        ' This outer Try catches whatever the inner handlers do not, such as a failure while
        ' opening the output file or while reading the footer controls. Reaching its handler ends
        ' the run with a critical message box. None of the steps after the failing line run for
        ' this form, including the parse and cleanup calls at the end.
        Try
            ' ColorArray, CtrlList and the binding lists start empty for each form.
            ColorArray = New ArrayList
            ' These four lists are cleared in place rather than replaced with new objects, so
            ' anything else that already holds a reference to them sees them emptied. ColorArray,
            ' by contrast, gets a fresh ArrayList, so a reference taken to the previous one keeps
            ' its old entries.
            CtrlList.Clear()
            TBoxControlSource.Clear()
            CtrlBinding.Clear()
            ComboRowsource.Clear()
            ' The compile unit is the root of the CodeDOM tree. The namespace, the class and its
            ' members are attached below it step by step. Nothing becomes text until the VB
            ' provider writes the whole tree to the .tmp file at the end of this method.
            Dim uCompileUnit As New CodeCompileUnit
            ' cmbCount goes up once for every tab page child, and grpCtrlCount goes up once for
            ' every option group child. As locals, both start at 0 on each call, so after the
            ' first two passes they hold those two totals for this form.
            Dim cmbCount As Integer
            Dim grpCtrlCount As Integer
            ' During the list searches, explodedString holds one container entry at a time and
            ' arrSplit holds its comma-split parts. arrSplit is not cleared between searches, so
            ' after a search it still holds the last entry it split. The group placement code
            ' relies on this when it reads the offsets of the matching entry.
            Dim explodedString As String
            Dim tabName As String
            Dim arrSplit As Array
            ' These offsets are Integers, so the Double results assigned to them are rounded when
            ' stored. For example, a page at 1510 twips gives 100.67, which is stored as 101.
            ' Every page-relative position later subtracts these rounded values.
            Dim lngTheight As Integer
            Dim lngTleft As Integer
            ' tabcreated marks a control placed on a tab page, tabgrptrue one placed in an option
            ' group, and footerCtrl one found in the footer section. tabcreated and footerCtrl are
            ' reset at the top of each main-loop pass. tabgrptrue is instead cleared inside each
            ' block that searches the option groups, and blocks that never search the groups never
            ' read it.
            Dim tabcreated As Boolean
            Dim tabgrptrue As Boolean
            Dim footerCtrl As Boolean
            ' containedCtrls is an array copy of whichever container list is being searched. It is
            ' taken with ToArray just before each search, so the search works on a snapshot of the
            ' list at that moment.
            Dim containedCtrls As Array
            ' subCtrl walks the children of a tab page or option group. sectCtrl walks a section's
            ' controls during the membership tests, and DetailCtrl walks section controls when the
            ' detail and footer lists are built. ctrl is the current control of the main pass.
            Dim subCtrl As Access.Control
            Dim sectCtrl As Access.Control
            Dim DetailCtrl As Access.Control
            Dim ctrl As Access.Control

            'Namespace
            Dim namespace1 As New CodeNamespace("MyProject")
            ' All generated code goes into the namespace MyProject, whatever the Access form or
            ' database is called. The class inside it takes the form name with spaces turned into
            ' underscores.
            uCompileUnit.Namespaces.Add(namespace1)

            'Define the class/Type Declaration
            Dim class1 As New CodeTypeDeclaration(fname.Replace(" ", "_"))
            ' The constructor and Dispose built here are plain CodeDOM objects. They only join the
            ' class when Members.Add is called on them inside the Try below.
            Dim DisposeMethod1 As New CodeMemberMethod
            ' A CodeConstructor has no name of its own; the VB generator emits it as Sub New of
            ' the class.
            Dim InitializeMethod1 As New CodeConstructor()
            ' ifStatement1 tests disposing and holds ifStatement2 as its only true statement. In
            ' the generated Dispose, the components check therefore runs only when disposing is
            ' True.
            Dim ifStatement1 As New CodeConditionStatement
            Dim ifStatement2 As New CodeConditionStatement

            ' Members already added when an exception occurs stay on the class. For example, if
            ' adding Dispose failed, the class would still carry its base type, constructor and
            ' components field, and the message box would be the only sign of the missing method.
            Try
                ' IsClass makes the declaration a class rather than a structure, interface or
                ' enum.
                class1.IsClass = True
                ' IsPartial emits a Partial Class, which can be joined with another file that
                ' declares the same class.
                class1.IsPartial = True

                'Add a Base Class
                class1.BaseTypes.Add("System.Windows.Forms.Form")
                ' The class is attached to the namespace before its members are added. CodeDOM
                ' collections keep references to the objects, so members added to class1 later in
                ' this method still appear in the output.
                namespace1.Types.Add(class1)

                'Add a Constructor
                InitializeMethod1.Attributes = MemberAttributes.Public

                ' The constructor body is a single call, Me.InitializeComponent(). That method is
                ' built in method1 throughout this routine and only joined to the class in the
                ' caption step near the end.
                InitializeMethod1.Statements.Add(New CodeMethodInvokeExpression( _
                    New CodeThisReferenceExpression(), _
                    "InitializeComponent"))

                class1.Members.Add(InitializeMethod1)

                ' Add Components To Class
                class1.Members.Add( _
                    New CodeMemberField( _
                        "System.ComponentModel.IContainer", _
                        "components"))

                'Add Dispose 
                DisposeMethod1.Name = "Dispose"
                ' This emits Protected Overloads Overrides Sub Dispose(disposing As Boolean).
                DisposeMethod1.Attributes = MemberAttributes.Family Or MemberAttributes.Overloaded Or MemberAttributes.Override
                DisposeMethod1.Parameters.Add( _
                    New CodeParameterDeclarationExpression( _
                        GetType(Boolean), _
                        "disposing"))

                'Set statements
                ifStatement1.Condition = New CodeArgumentReferenceExpression("disposing")
                ' "components" is emitted as a bare name, which inside the class resolves to the
                ' field declared above.
                ifStatement2.Condition = _
                        New CodeBinaryOperatorExpression( _
                            New CodeArgumentReferenceExpression("components"), _
                            CodeBinaryOperatorType.IdentityInequality, _
                            New CodePrimitiveExpression(Nothing))

                ' A CodeFieldReferenceExpression with no target emits the bare name, so the
                ' generated line is components.Dispose(). It runs only when disposing is True and
                ' components is not Nothing.
                ifStatement2.TrueStatements.Add( _
                    New CodeMethodInvokeExpression( _
                        New CodeFieldReferenceExpression(Nothing, "components"), _
                        "Dispose"))

                ifStatement1.TrueStatements.Add(ifStatement2)

                ' Dispose gets two statements in this order: the nested disposing and components
                ' check, then the call to the base class Dispose added just below.
                DisposeMethod1.Statements.Add(ifStatement1)
                ' base.Dispose(disposing) runs after the components check, whatever the value of
                ' disposing.
                DisposeMethod1.Statements.Add(New CodeMethodInvokeExpression( _
                    New CodeBaseReferenceExpression(), "Dispose", _
                    New CodeArgumentReferenceExpression("disposing")))

                class1.Members.Add(DisposeMethod1)
            Catch ex As Exception
                ' The class, constructor, components field and Dispose share this one Try. This
                ' message therefore names the Dispose step even when an earlier part failed.
                MsgBox("Error setting dispose method - Generate form " & ex.Message)
            End Try

            'Define a new method,
            Dim method1 As New CodeMemberMethod
            ' InitializeComponent is built in method1 across the whole routine. The tab, group and
            ' main passes, the data grid, the navigation step and the size step all append
            ' statements to it in that order. The order of those statements is the order in which
            ' the generated form runs them.
            Try
                ' DebuggerStepThrough makes the debugger step over the generated
                ' InitializeComponent.
                method1.Name = "InitializeComponent"
                method1.Attributes = MemberAttributes.Private
                method1.CustomAttributes.Add( _
                    New CodeAttributeDeclaration( _
                        "System.Diagnostics.DebuggerStepThrough"))

                ' Add Statements To Method InitializeComponent
                method1.Statements.Add( _
                    New CodeAssignStatement( _
                        New CodeFieldReferenceExpression( _
                            New CodeThisReferenceExpression(), _
                            "components"), _
                        New CodeObjectCreateExpression( _
                            New CodeTypeReference( _
                                GetType(System.ComponentModel.Container)))))
            Catch ex As Exception
                ' If this block fails, method1 still exists and every later step keeps appending
                ' to it. Only the name, attribute or components statement that was not reached is
                ' missing.
                MsgBox("Error setting InitializeMethod method - Generate form " & ex.Message)
            End Try

            'Get form properties etc
            formtype = myAccessApp.Forms(fname).DefaultView
            ' section1, section0 and section2 hold the names of the header, detail and footer
            ' sections. Each stays empty when its section cannot be read. The later height lookups
            ' and footer tests react to that empty value.
            Dim section1, section0, section2 As String
            Dim CountOfPageHeaders, CountofControls As Integer
            Dim CountOfDeclarationLines, CountOfCodeLines As Integer
            ' All three heights are in pixels after the twips conversion. They feed the offsets
            ' added to section controls and the footer formula, and for formtype 1 they also set
            ' the form height itself.
            Dim HeaderHeight, DetailHeight, footerHeight As Double
            ' myCtrl is the loop variable of the tab pass and the option-group pass; the main pass
            ' uses ctrl instead.
            Dim myCtrl As Access.Control

            ' Starting each name at String.Empty lets the footer tests further down detect a form
            ' without a footer by comparing section2 with String.Empty.
            section1 = String.Empty
            section0 = String.Empty
            section2 = String.Empty
            'Get form property count
            'Don't check for 0 as it is included in the counts
            Try
                ' If the count cannot be read, a fixed fallback is used instead of 0.
                CountofControls = myAccessApp.Forms(fname).Controls.Count
            Catch ex As Exception
                CountofControls = 10
            End Try

            Try
                ' If the module cannot be read, a fixed fallback is used instead of 0.
                CountOfCodeLines = myAccessApp.Forms(fname).Module.CountOfLines
            Catch ex As Exception
                CountOfCodeLines = 1000
            End Try

            Try
                ' Like the two counts above, this read falls back to a fixed number, here 100,
                ' when the form's module cannot be read.
                CountOfDeclarationLines = myAccessApp.Forms(fname).Module.CountOfDeclarationLines
            Catch ex As Exception
                CountOfDeclarationLines = 100
            End Try

            'Get section property count
            'Don't check for 0 as it is included in the counts
            Try  'Try and get the count of page headers check if more than 1
                ' CountOfPageHeaders counts how many of header, detail and footer exist, from 0 to
                ' 3. A missing section throws here and leaves both the count and its name
                ' unchanged. Later code treats a count above 1 as the condition for section
                ' offsets.
                section1 = myAccessApp.Forms(fname).Section(Access.AcSection.acHeader).Name
                CountOfPageHeaders = CountOfPageHeaders + 1 'Default = 1
            Catch ex As Exception
            End Try

            Try
                ' section0 is the name used later to decide which controls count as detail
                ' controls and to list the detail controls into DetailctrlList.
                section0 = myAccessApp.Forms(fname).Section(Access.AcSection.acDetail).Name
                CountOfPageHeaders = CountOfPageHeaders + 1 'Default = 1
            Catch ex2 As Exception
            End Try

            Try
                ' A form with no footer section leaves section2 empty. That switches off both the
                ' footer list and every footer test in the main pass.
                section2 = myAccessApp.Forms(fname).Section(Access.AcSection.acFooter).Name
                CountOfPageHeaders = CountOfPageHeaders + 1 'Default = 1
            Catch ex3 As Exception
            End Try

            'Get section property distance
            DetailHeight = 50
            ' These defaults stay in place when a section is absent or hidden. They still feed the
            ' later offsets and, for formtype 1, the form height.
            HeaderHeight = 150
            footerHeight = 50
            ' frmHeight is reset for each form. Only visible sections whose height could be read
            ' are added to it, so it stays 0 when none is visible.
            frmHeight = 0

            ' Each lookup uses the section name read above. If that section was missing, its name
            ' is empty, the lookup throws, and the default height stays in place but is not added
            ' to frmHeight.
            Try
                If myAccessApp.Forms(fname).Section(section1).Visible = True Then
                    ' Section(section1) is the acHeader section, yet its height is stored in
                    ' DetailHeight. From here on, DetailHeight is the space taken by the header
                    ' and is what later offsets add above detail controls. Access measures in
                    ' twips, 15 to a pixel, so a 600-twip header gives 40.
                    DetailHeight = myAccessApp.Forms(fname).Section(section1).Height / 15
                    frmHeight = frmHeight + DetailHeight
                End If
            Catch ex As Exception
            End Try

            Try
                ' The detail height goes into HeaderHeight, which later becomes part of the offset
                ' for footer controls and, for formtype 1, part of the form height.
                If myAccessApp.Forms(fname).Section(section0).Visible = True Then
                    If formtype = 1 Then
                        ' Section(section0) is the acDetail section, and its height is stored in
                        ' HeaderHeight. For formtype 1 the height is multiplied by 5, e.g. 1440
                        ' twips gives 96 * 5 = 480.
                        HeaderHeight = myAccessApp.Forms(fname).Section(section0).Height / 15 * 5
                    Else
                        ' For other form types the plain pixel height is kept, e.g. 1440 twips
                        ' gives 96.
                        HeaderHeight = myAccessApp.Forms(fname).Section(section0).Height / 15
                    End If

                    frmHeight = frmHeight + HeaderHeight
                End If
            Catch ex3 As Exception
            End Try

            Try
                ' footerHeight is only read again for the formtype 1 form height. Footer controls
                ' are placed from DetailHeight and HeaderHeight instead, so this value does not
                ' move them.
                If myAccessApp.Forms(fname).Section(section2).Visible = True Then
                    footerHeight = myAccessApp.Forms(fname).Section(section2).Height / 15
                    frmHeight = frmHeight + footerHeight
                End If
            Catch ex2 As Exception
            End Try

            'Add Tab Controls 
            For Each myCtrl In myAccessApp.Forms(fname).Controls
                ' DoEvents keeps the window responsive while each control is read over COM.
                Application.DoEvents()
                'Add tab control 
                Try
                    ' Option Compare Text makes every string equality in this file ignore case,
                    ' including these type and name comparisons.
                    If myCtrl.controltype = "123" Then
                        ' The field name carries the WithEvents keyword, so the generated VB
                        ' declares the member WithEvents, and the VB generator writes
                        ' FamilyAndAssembly as Friend. Spaces become underscores because the name
                        ' must be an identifier.
                        Dim AddChangetabevent As New CodeMemberField("system.Windows.Forms.TabControl", "WithEvents " & (myCtrl.Name.Replace(" ", "_")))
                        AddChangetabevent.Attributes = MemberAttributes.FamilyAndAssembly
                        ' Each tab control becomes a class field, so the snippet statements that
                        ' follow and the pages added later can refer to it by name.
                        class1.Members.Add(AddChangetabevent)

                        ' tabName keeps the name of the most recent tab control, and the page code
                        ' below attaches each page to it. A page is therefore only placed under
                        ' the right tab control when that control comes earlier in the form's
                        ' Controls collection.
                        tabName = myCtrl.Name.Replace(" ", "_")
                        ' myTab holds a live TabControl object, separate from the generated text,
                        ' whose size and position mirror the Access control. Each tab control met
                        ' replaces the previous object, so afterwards myTab describes only the
                        ' last tab control of the form.
                        myTab = New Windows.Forms.TabControl
                        myTab.Enabled = myCtrl.enabled
                        ' Access sizes are in twips, and dividing by 15 gives pixels at 96 DPI,
                        ' e.g. 1440 twips becomes 96. Every size and position below uses the same
                        ' divisor.
                        myTab.Height = myCtrl.height / 15
                        myTab.Width = myCtrl.width / 15
                        ' The TabControl instance gets its top scaled by YFactor, while the top
                        ' written into the designer code below is not scaled.
                        myTab.Top = myCtrl.top / 15 * YFactor
                        myTab.Left = myCtrl.left / 15
                        myTab.Name = myCtrl.Name.Replace(" ", "_")

                        ' In the generated InitializeComponent the TabControl is created first,
                        ' then added to the form's Controls, then sized and positioned. The
                        ' creation must come before the Controls.Add snippet, because that snippet
                        ' refers to the field.
                        method1.Statements.Add(New CodeAssignStatement( _
                                                       New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression(), myCtrl.Name.Replace(" ", "_")), _
                                                            New CodeObjectCreateExpression( _
                                                                New CodeTypeReference(GetType(System.Windows.Forms.TabControl)))))

                        ' Snippet statements go into InitializeComponent exactly as written, so
                        ' their text must be valid VB.
                        method1.Statements.Add(New CodeSnippetStatement( _
                                                       "me.controls.add(" & myCtrl.Name.Replace(" ", "_") & ")"))

                        ' A field name with a dotted suffix, such as name & ".height", is emitted
                        ' as Me.name.height. These assignments therefore set properties of the
                        ' field's object, even though CodeDOM treats the whole text as one field
                        ' name.
                        method1.Statements.Add(New CodeAssignStatement( _
                                                   New CodeFieldReferenceExpression( _
                                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".height"), _
                                                        New CodePrimitiveExpression(myCtrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                                   New CodeFieldReferenceExpression( _
                                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".width"), _
                                                        New CodePrimitiveExpression(myCtrl.width / 15)))

                        ' With more than one section on a form whose formtype is not 1, the tab
                        ' control is pushed down by the header height held in DetailHeight.
                        ' Example: top 720 twips with DetailHeight 40 gives 48 + 40 = 88.
                        If CountOfPageHeaders > 1 And Not formtype = 1 Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                        New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".top"), _
                                                            New CodePrimitiveExpression((myCtrl.top / 15) + DetailHeight)))
                            ' myTab gets the same offset, so in this case the live TabControl and
                            ' the generated code agree on its top.
                            myTab.Top = (myCtrl.top / 15) + DetailHeight
                        Else
                            ' With one section, or on a formtype 1 form, the generated top is the
                            ' plain pixel value with no YFactor and no header offset, e.g. 720
                            ' twips gives 48.
                            method1.Statements.Add(New CodeAssignStatement( _
                               New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".top"), _
                                    New CodePrimitiveExpression(myCtrl.top / 15)))
                        End If

                        method1.Statements.Add(New CodeAssignStatement( _
                                                   New CodeFieldReferenceExpression( _
                                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".left"), _
                                                        New CodePrimitiveExpression(myCtrl.left / 15)))

                        ' Enabled and Visible are read from the Access control while this
                        ' statement is built. The generated form therefore starts with the values
                        ' the control had when the conversion ran.
                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".enabled"), _
                                        New CodePrimitiveExpression(myCtrl.enabled())))

                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".visible"), _
                                        New CodePrimitiveExpression(myCtrl.visible())))

                    End If

                Catch ex As Exception
                    ' An error stops the remaining statements for this tab control. Those already
                    ' appended to method1 stay, and the pass moves on to the next control.
                    MsgBox("Error generating tab control  - Generate form " & ex.Message)
                End Try

                ' Controls of type 112 get no code in this pass.
                If myCtrl.controltype = "112" Then
                End If

                Try
                    ' A tab page does two jobs here. It first lists its children for the later
                    ' passes, then emits its own TabPage field with creation, container and
                    ' property statements.
                    If myCtrl.controltype = "124" Then
                        ' The later lookups in tabPageControls are gated on tabPageCount > 0.
                        tabPageCount += 1
                        ' lngTheight and lngTleft hold the page offset in pixels and are
                        ' subtracted later to turn form coordinates into page-relative ones. Each
                        ' page overwrites them, so controls on any page use the offsets of the
                        ' last page read. Example: a page at top 1500 twips (100) and a child at
                        ' 2250 twips (150), with YFactor 1, puts the child at 50 inside the page.
                        lngTheight = (myCtrl.top) / 15
                        lngTleft = (myCtrl.left / 15)
                        ' Every child is listed, whatever its type. The group pass and the main
                        ' pass then find their own controls among these entries.
                        For Each subCtrl In myCtrl.Controls
                            ' Each entry is "TabPageName,ChildName". Later lookups compare element
                            ' 1 with the Access control name as it stands.
                            tabPageControls.Add(myCtrl.Name.Replace(" ", "_") & "," & subCtrl.Name)
                            cmbCount += 1
                        Next

                        ' pgname is the identifier used in the generated code. The raw Access name
                        ' is still used below when the caption is empty.
                        Dim pgname As String = myCtrl.Name
                        ' Slashes and spaces in page names become underscores, as in the entries above.
                        pgname = pgname.Replace("/", "_").Replace(" ", "_")
                        Dim Addpage As New CodeMemberField("system.Windows.Forms.TabPage", "WithEvents " & pgname)
                        Addpage.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(Addpage)

                        ' The page is created with New TabPage before the snippet that adds it to
                        ' the tab control, because that snippet refers to the field.
                        method1.Statements.Add(New CodeAssignStatement( _
                                                   New CodeFieldReferenceExpression( _
                                                        New CodeThisReferenceExpression(), pgname), _
                                                        New CodeObjectCreateExpression( _
                                                            New CodeTypeReference(GetType(System.Windows.Forms.TabPage)))))

                        ' Pages are added to the tab control in the order they appear in the
                        ' form's Controls collection. That order sets the order of the tabs in the
                        ' generated TabControl.
                        method1.Statements.Add(New CodeSnippetStatement( _
                                                    "me." & tabName & ".controls.add(" & pgname & ")"))

                        method1.Statements.Add(New CodeAssignStatement( _
                                                New CodeFieldReferenceExpression( _
                                                   New CodeThisReferenceExpression, pgname & ".height"), _
                                                   New CodePrimitiveExpression(myCtrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                                New CodeFieldReferenceExpression( _
                                                    New CodeThisReferenceExpression, pgname & ".width"), _
                                                    New CodePrimitiveExpression(myCtrl.width / 15)))

                        ' Page top and left are the page's own form coordinates in pixels, with no
                        ' YFactor and no section offset. They match the values stored in
                        ' lngTheight and lngTleft for its children.
                        method1.Statements.Add(New CodeAssignStatement( _
                                                    New CodeFieldReferenceExpression( _
                                                        New CodeThisReferenceExpression, pgname & ".top"), _
                                                        New CodePrimitiveExpression(myCtrl.top / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                                New CodeFieldReferenceExpression( _
                                                    New CodeThisReferenceExpression, pgname & ".left"), _
                                                    New CodePrimitiveExpression(myCtrl.left / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, pgname & ".enabled"), _
                                        New CodePrimitiveExpression(myCtrl.enabled())))

                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, pgname & ".visible"), _
                                        New CodePrimitiveExpression(myCtrl.visible())))

                        ' A page with an empty caption shows its control name instead, with spaces
                        ' turned into underscores.
                        If myCtrl.caption = "" Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                New CodeFieldReferenceExpression( _
                                                    New CodeThisReferenceExpression, pgname & ".text"), _
                                                    New CodePrimitiveExpression(myCtrl.Name.Replace(" ", "_"))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                            New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, pgname & ".text"), _
                                                New CodePrimitiveExpression(myCtrl.caption())))
                        End If

                    End If
                Catch ex As Exception
                    ' The children are listed before the page's statements are built. A failure in
                    ' the later part of this block still leaves them in tabPageControls, and the
                    ' main pass will place them as page children.
                    MsgBox("Error generating tab page control  - Generate form " & ex.Message)
                End Try
            Next myCtrl

            'Add Option Group Controls 

            For Each myCtrl In myAccessApp.Forms(fname).Controls
                ' Groups are listed here, before the main control loop, so every child finds its
                ' group entry when it is placed.
                Try
                    ' The group's children are listed before any code is emitted for the group
                    ' itself. Their entries therefore exist in ctrlgroupList even if building the
                    ' group's own statements fails later.
                    If myCtrl.controltype = "107" Then
                        For Each subCtrl In myCtrl.Controls
                            ' Each entry is "GroupName,ChildName,Left,Top", with left and top in
                            ' pixels relative to the group. Example: a child at left 2000 twips in
                            ' a group at left 1400 twips gives 133.33 - 93.33 = 40.
                            ctrlgroupList.Add(myCtrl.Name.Replace(" ", "_") & "," & subCtrl.Name & "," & ((subCtrl.left) / 15 - myCtrl.left / 15) & "," & ((subCtrl.top / 15) - myCtrl.top / 15))
                            grpCtrlCount += 1
                        Next

                        ' The group becomes a GroupBox field. Its children are later added to it
                        ' by snippets built from element 0 of their ctrlgroupList entries. Element
                        ' 0 holds the group name with spaces turned into underscores, the same
                        ' form as this field name.
                        Dim AddOptionGroup As New CodeMemberField("system.Windows.Forms.GroupBox", "WithEvents " & (myCtrl.Name.Replace(" ", "_")))
                        AddOptionGroup.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddOptionGroup)

                        ' A group on a tab page is added to that page and positioned relative to
                        ' it. Otherwise the group goes straight on the form.
                        If tabPageCount > 0 AndAlso InTabPage(myCtrl.Name, tabPageControls) = True Then
                            tabcreated = True
                            ' The search walks every entry and emits code for each one whose
                            ' element 1 equals the group's Access name. Since control names are
                            ' unique within an Access form, that is a single entry.
                            containedCtrls = tabPageControls.ToArray
                            For j = 0 To containedCtrls.GetUpperBound(0)
                                explodedString = containedCtrls(j)
                                arrSplit = explodedString.Split(","c)
                                If arrSplit(1) = myCtrl.Name Then
                                    method1.Statements.Add(New CodeAssignStatement( _
                                                                 New CodeFieldReferenceExpression( _
                                                                      New CodeThisReferenceExpression(), myCtrl.Name.Replace(" ", "_")), _
                                                                      New CodeObjectCreateExpression( _
                                                                          New CodeTypeReference(GetType(System.Windows.Forms.GroupBox)))))

                                    ' The page is named without "Me." and resolves to the page
                                    ' field declared on the class.
                                    method1.Statements.Add(New CodeSnippetStatement( _
                                                                    arrSplit(0) & ".controls.add(Me." & myCtrl.Name.Replace(" ", "_") & ")"))

                                    ' Example: a group at top 3000 twips (200 pixels) with YFactor
                                    ' 1 on a page at top 100 lands at 100 inside the page.
                                    method1.Statements.Add(New CodeAssignStatement( _
                                                               New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".top"), _
                                                                    New CodePrimitiveExpression((myCtrl.top / 15) * YFactor - lngTheight)))

                                    ' Left is made page-relative by subtracting lngTleft, but
                                    ' unlike top it is not scaled by YFactor.
                                    method1.Statements.Add(New CodeAssignStatement( _
                                                               New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".left"), _
                                                                    New CodePrimitiveExpression((myCtrl.left / 15) - lngTleft)))
                                End If
                            Next
                        Else
                            ' A group outside any tab page is created and added straight to the
                            ' form's Controls.
                            method1.Statements.Add(New CodeAssignStatement( _
                                      New CodeFieldReferenceExpression( _
                                           New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_")), _
                                           New CodeObjectCreateExpression( _
                                               New CodeTypeReference(GetType(System.Windows.Forms.GroupBox)))))

                            method1.Statements.Add(New CodeSnippetStatement( _
                                      "me.controls.add(" & myCtrl.Name.Replace(" ", "_") & ")"))

                            ' On the form the group top is only scaled by YFactor. No header
                            ' offset is added, whatever the section count or form type, e.g. 1500
                            ' twips with YFactor 1 gives 100.
                            method1.Statements.Add(New CodeAssignStatement( _
                                      New CodeFieldReferenceExpression( _
                                           New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".top"), _
                                           New CodePrimitiveExpression((myCtrl.top / 15) * YFactor)))

                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                           New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".left"), _
                                           New CodePrimitiveExpression((myCtrl.left / 15))))
                        End If

                        ' Height, width, enabled and visible are written for every group, whether
                        ' it was placed on a page or on the form.
                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".height"), _
                                         New CodePrimitiveExpression(myCtrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(myCtrl.width / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".enabled"), _
                                         New CodePrimitiveExpression(myCtrl.enabled())))

                        method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression, myCtrl.Name.Replace(" ", "_") & ".visible"), _
                                         New CodePrimitiveExpression(myCtrl.visible())))

                    End If

                Catch ex As Exception
                    MsgBox("Error generating option group control  - Generate form " & ex.Message)
                End Try
            Next myCtrl

            'Declare variable
            Dim arrDetailProp As Array
            Dim arrheaderCtrl As Array
            ' ch marks a control found in the detail section. It starts False and is recomputed
            ' for every control in the main pass.
            Dim ch As Boolean

            ch = False
            ' A new list is created for each form, so entries from an earlier form do not carry
            ' over.
            DetailctrlList = New ArrayList

            'Get details - detail properties must be stored first
            'Create  form data in an array CtrlName(0 Width to store )

            Try
                ' The detail list is only built when at least two sections were found, the same
                ' condition under which ch is computed.
                If CountOfPageHeaders > 1 Then
                    ' Forms.Item(fname) is the same form as Forms(fname). If the detail section
                    ' cannot be found, the lookup throws and the handler below shows a message.
                    ' DetailctrlList then keeps only the entries added before the failure.
                    For Each DetailCtrl In myAccessApp.Forms.Item(fname).Section(section0).Controls
                        If DetailCtrl.Controltype = "109" Then
                            ' Entries are "Name,Type,ControlSource,Visible,Width". Only type 109
                            ' records its control source, and the others store the word Nothing in
                            ' that slot. Width is in twips, not pixels.
                            DetailctrlList.Add(DetailCtrl.name & "," & DetailCtrl.controltype & "," & DetailCtrl.Controlsource & "," & DetailCtrl.visible & "," & DetailCtrl.width)
                        Else
                            Try
                                ' If a property read fails, a second try stores the width as 0. If
                                ' that also fails, only a message is shown and the control is left
                                ' out.
                                DetailctrlList.Add(DetailCtrl.name & "," & DetailCtrl.controltype & "," & "Nothing" & "," & DetailCtrl.visible & "," & DetailCtrl.width)
                            Catch
                                Try
                                    DetailctrlList.Add(DetailCtrl.name & "," & DetailCtrl.controltype & "," & "Nothing" & "," & DetailCtrl.visible & ",0")
                                Catch
                                    ' The message does not name the control. The control is left
                                    ' out of DetailctrlList, and the loop goes on with the next
                                    ' one.
                                    MsgBox("Unkown Error while storing Control properties", MsgBoxStyle.Exclamation, "Evolution Error")
                                End Try
                            End Try
                        End If
                    Next DetailCtrl
                    ' arrDetailProp is an array copy of DetailctrlList, taken after every detail
                    ' control has been listed.
                    arrDetailProp = DetailctrlList.ToArray
                End If

            Catch ex As Exception
                MsgBox("Error storing control properties  - Generate form " & ex.Message)
            End Try

            ' DetailctrlList1 is a local list for the footer controls, so it starts empty on each
            ' call.
            Dim DetailctrlList1 As New ArrayList

            ' Footer controls are listed as "Name,Type" only when a footer section exists.
            If CountOfPageHeaders > 1 And Not section2 = String.Empty Then
                ' This footer loop has no Try of its own. A failing section lookup or property
                ' read here goes to the outer handler and ends the whole run for this form.
                For Each DetailCtrl In myAccessApp.Forms.Item(fname).Section(section2).Controls
                    ' Entries are "Name,Type" with the raw Access name, spaces kept, unlike
                    ' CtrlList, which stores the underscored name.
                    DetailctrlList1.Add(DetailCtrl.name & "," & DetailCtrl.controltype)
                Next DetailCtrl
                arrheaderCtrl = DetailctrlList1.ToArray
            End If

            'Get the control names from each control in the detail section

            For Each ctrl In myAccessApp.Forms(fname).Controls
                ' DoEvents runs once per control in the main pass too, so the window keeps
                ' repainting while a large form is converted.
                Application.DoEvents()
                'get form parameters
                ch = False
                ' Resetting the placement flags here keeps one control's placement from carrying
                ' over to the next control.
                footerCtrl = False
                tabcreated = False
                ' If a section read fails, ch and footerCtrl keep whatever values they reached
                ' before the failure. The control is then placed according to those values.
                Try
                    ' Every control goes into CtrlList as "Name,Type" before any filter, including
                    ' ones skipped below.
                    CtrlList.Add(ctrl.Name.Replace(" ", "_") & "," & ctrl.controltype)
                    If CountOfPageHeaders > 1 Then
                        ' ch becomes True when the control belongs to the detail section. The
                        ' search runs only when at least two sections exist.
                        For Each sectCtrl In myAccessApp.Forms.Item(fname).Section(section0).Controls
                            If sectCtrl.Name = ctrl.Name Then
                                ch = True
                                ' GoTo leaves the search at the first match, since control names
                                ' are unique within an Access form.
                                GoTo Found1
                            End If
                        Next
                    End If
' Found1 is reached both after a match and when the search ends without one, so the footer test
' always runs next.
Found1:
                    ' The footer search needs both two or more sections and a footer name. On a
                    ' form without a footer, no control is ever treated as a footer control.
                    If CountOfPageHeaders > 1 And Not section2 = String.Empty Then
                        ' footerCtrl becomes True when the control belongs to the footer section
                        ' named in section2.
                        For Each sectCtrl In myAccessApp.Forms.Item(fname).Section(section2).Controls
                            If sectCtrl.Name = ctrl.Name Then
                                footerCtrl = True
                                GoTo Fondit
                            End If
                        Next
                    End If
' Like Found1, Fondit is reached with or without a match, and the type blocks below then read ch
' and footerCtrl.
Fondit:
                Catch ex As Exception
                    MsgBox("Error getting form parameters properties  - Generate form " & ex.Message)
                End Try

                'Check for a control in the DETAIL section created in the header but moved down to the details section
                'the appropriate steps are added to avoid a mismatch in the form.
                Try
                    ' Because And binds tighter than Or, this reads as (not in the detail section
                    ' and formtype 1) or in the footer or formtype is not 1. For a formtype 1
                    ' form, detail-section controls get no code in this loop, while every control
                    ' of a form with any other formtype passes. ch and footerCtrl are only set
                    ' when at least two sections were found, so on a single-section form both stay
                    ' False.
                    If ctrl.controltype = "100" And _
                    (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        ' The label field is declared before its placement is decided. The class
                        ' therefore keeps the field even if a later step in this block fails.
                        Dim AddLabel As New CodeMemberField("Windows.Forms.label", "Withevents " & (ctrl.Name).Replace(" ", "_"))
                        AddLabel.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddLabel)

                        'Whats the source and the destination.
                        containedCtrls = ctrlgroupList.ToArray
                        ' tabgrptrue is cleared before the group search, so a match found for an
                        ' earlier control cannot carry over to this one.
                        tabgrptrue = False
                        ' A control listed as an option-group child is created inside that group.
                        ' tabgrptrue then tells the position code below to use the stored
                        ' group-relative offsets instead of form coordinates.
                        For i = 0 To containedCtrls.GetUpperBound(0)
                            explodedString = containedCtrls(i)
                            arrSplit = explodedString.Split(","c)
                            ' Element 1 holds the raw Access name, so the comparison is against
                            ' ctrl.Name, not the underscored identifier used in the generated
                            ' code.
                            If arrSplit(1) = ctrl.Name Then
                                'Add  control
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                New CodeObjectCreateExpression( _
                                                                    New CodeTypeReference(GetType(System.Windows.Forms.Label)))))

                                ' Element 0 is the group's underscored name. For a group grpA and
                                ' a label lblB, the generated line is grpA.controls.add(Me.lblB).
                                method1.Statements.Add(New CodeSnippetStatement( _
                                                            arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                tabgrptrue = True
                                ' Exit For leaves arrSplit on the matching entry, and the
                                ' tabgrptrue branch below reads its offsets from there.
                                Exit For
                            End If
                        Next
                        If tabgrptrue = False Then ' is not in a tab control or group box so Add to form
                            'add control
                            If tabPageCount > 0 AndAlso InTabPage(ctrl.Name, tabPageControls) = True Then
                                ' tabcreated tells the top and left code below to subtract the
                                ' page offsets held in lngTheight and lngTleft.
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.Label)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                ' Outside any group or page, the label is created and added
                                ' straight to the form's Controls.
                                method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                         New CodeObjectCreateExpression( _
                                             New CodeTypeReference(GetType(System.Windows.Forms.Label)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                            "Me.Controls.Add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If
                        End If
                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                        New CodePrimitiveExpression(ctrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))

                        ' The top cases are tried in order, so a footer control takes the footer
                        ' formula even when it is also on a page or in a group. Such a control
                        ' then gets no left statement at all, because the left statements further
                        ' down only cover the other cases.
                        If footerCtrl = True Then
                            ' Footer controls sit below both other areas: 30 + DetailHeight +
                            ' HeaderHeight + 10 + top * YFactor. Example: DetailHeight 40,
                            ' HeaderHeight 200, top 300 twips and YFactor 1 give 30 + 40 + 200 +
                            ' 10 + 20 = 300.
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + ((ctrl.top) / 15) * YFactor)))
                        ElseIf tabcreated = True Then
                            ' Tab-page children are placed relative to their page by subtracting
                            ' the stored page offsets.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            ' Page children get their page-relative left here, which is why the
                            ' shared left statement below skips them.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        ElseIf tabgrptrue = True Then
                            ' Group children take the group-relative pixel offsets stored in
                            ' ctrlgroupList, and CInt rounds them, e.g. 39.6 becomes 40.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(3)))))
                            ' Group children take both top and left from the stored entry,
                            ' measured from the group's own corner.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(2)))))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            ' On a formtype 0 form with several sections, detail controls are
                            ' pushed below the header: DetailHeight + 10 + top * YFactor, e.g. 40
                            ' + 10 + 30 = 80 for a top of 450 twips.
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            ' Otherwise the control keeps its own top, scaled by YFactor.
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If
                        ' This left statement covers every label outside both groups and pages,
                        ' using the plain form left without YFactor.
                        If tabgrptrue = False And tabcreated = False Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If
                        ' The Access caption is written as a string literal into the label's Text.
                        method1.Statements.Add(New CodeAssignStatement( _
                                 New CodeFieldReferenceExpression( _
                                     New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".text"), _
                                     New CodePrimitiveExpression(ctrl.caption())))

                        'VB6 Code =rgb(r,g,b) value = r + g*256 + b*256^2..collect color information
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",F," & ctrl.forecolor))
                        ' Each label adds two entries: "Name,F,value" for the fore color and
                        ' "Name,B,value" for the back color, with the numbers as Access reports
                        ' them.
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",B," & ctrl.backcolor))

                    End If

                Catch ex As Exception
                    MsgBox("Error Generating Windows.Forms.label  - Generate form " & ex.Message)
                End Try

                ' Types 101, 102 and 103 get no code in this pass.
                If ctrl.controltype = "101" Then
                End If

                If ctrl.controltype = "102" Then
                End If

                If ctrl.controltype = "103" Then
                End If

                Try
                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "104" And _
                        (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then

                        ' The field is declared as a Button wherever the control is later placed.
                        Dim AddBtn As New CodeMemberField("System.Windows.Forms.Button", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                        AddBtn.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddBtn)

                        'Whats the source and the destination.
                        containedCtrls = ctrlgroupList.ToArray
                        tabgrptrue = False
                        For i = 0 To containedCtrls.GetUpperBound(0)
                            explodedString = containedCtrls(i)
                            arrSplit = explodedString.Split(","c)
                            If arrSplit(1) = ctrl.Name Then
                                'Add  control
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                New CodeObjectCreateExpression( _
                                                                    New CodeTypeReference(GetType(System.Windows.Forms.RadioButton)))))

                                method1.Statements.Add(New CodeSnippetStatement( _
                                                            arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                tabgrptrue = True
                                Exit For
                            End If
                        Next
                        If tabgrptrue = False Then ' is not in a tab control or group box so Add to form
                            'add control
                            If tabPageCount > 0 AndAlso InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.Button)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                         New CodeObjectCreateExpression( _
                                             New CodeTypeReference(GetType(System.Windows.Forms.Button)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                              "Me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If

                            ' For this control type, height, width and top are written only when
                            ' the control is outside an option group.
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                            New CodePrimitiveExpression(ctrl.height / 15)))

                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                            New CodePrimitiveExpression(ctrl.width / 15)))

                            ' Footer buttons get the same footer offset as labels, with the terms
                            ' summed in a different order, e.g. 40 + 200 + 10 + 20 + 30 = 300.
                            If footerCtrl = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor + 30)))
                            ElseIf tabcreated = True Then
                                ' Page children get a page-relative top here; their page-relative
                                ' left is written after this block.
                                method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                            New CodeFieldReferenceExpression( _
                                                 New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                 New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                                     New CodeFieldReferenceExpression( _
                                                          New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                          New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                            End If
                        End If
                        ' Left is page-relative for tab-page children and the plain form left
                        ' otherwise.
                        If tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                       New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                            New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If

                        ' Buttons take their caption as Text. They add only a fore color entry to
                        ' ColorArray, with no back color entry.
                        method1.Statements.Add(New CodeAssignStatement( _
                                 New CodeFieldReferenceExpression( _
                                     New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".text"), _
                                     New CodePrimitiveExpression(ctrl.caption())))

                        'VB6 Code =rgb(r,g,b) value = r + g*256 + b*256^2
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",F," & ctrl.forecolor))
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.Button  - Generate form " & ex.Message)
                End Try
                ' Type 105 controls become RadioButton fields and follow the same group, page and
                ' form placement as labels.
                Try
                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "105" And _
                        (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        Dim AddRadio As New CodeMemberField("System.Windows.Forms.RadioButton", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                        AddRadio.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddRadio)

                        'Whats the source and the destination.
                        containedCtrls = ctrlgroupList.ToArray
                        tabgrptrue = False
                        For i = 0 To containedCtrls.GetUpperBound(0)
                            explodedString = containedCtrls(i)
                            arrSplit = explodedString.Split(","c)
                            If arrSplit(1) = ctrl.Name Then
                                'Add  control
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                New CodeObjectCreateExpression( _
                                                                    New CodeTypeReference(GetType(System.Windows.Forms.RadioButton)))))

                                method1.Statements.Add(New CodeSnippetStatement( _
                                                            arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                tabgrptrue = True
                                Exit For
                            End If
                        Next
                        If tabgrptrue = False Then ' is not in a tab control or group box so Add to form
                            'add control
                            If tabPageCount > 0 AndAlso InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.RadioButton)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                         New CodeObjectCreateExpression( _
                                             New CodeTypeReference(GetType(System.Windows.Forms.RadioButton)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                              "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If
                        End If
                        ' Radio buttons get height and width wherever they are placed: in a group,
                        ' on a page or on the form.
                        method1.Statements.Add(New CodeAssignStatement( _
                                New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                    New CodePrimitiveExpression(ctrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))
                        If footerCtrl = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                           New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        ElseIf tabgrptrue = True Then
                            ' CInt rounds halves to the even integer, e.g. a stored offset of 40.5
                            ' becomes 40 and 41.5 becomes 42.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(3)))))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(2)))))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If
                        If tabgrptrue = False And tabcreated = False Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.RadioButton  - Generate form " & ex.Message)
                End Try

                ' Type 106 controls become CheckBox fields with the same placement rules as radio
                ' buttons, but no Text is written for them.
                Try
                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "106" And _
                        (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        Dim AddCheck As New CodeMemberField("System.Windows.Forms.CheckBox", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                        AddCheck.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddCheck)

                        'Whats the source and the destination.
                        containedCtrls = ctrlgroupList.ToArray
                        tabgrptrue = False
                        For i = 0 To containedCtrls.GetUpperBound(0)
                            explodedString = containedCtrls(i)
                            arrSplit = explodedString.Split(","c)
                            If arrSplit(1) = ctrl.Name Then
                                'Add  control
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                New CodeObjectCreateExpression( _
                                                                    New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))

                                method1.Statements.Add(New CodeSnippetStatement( _
                                                            arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                tabgrptrue = True
                                Exit For
                            End If
                        Next
                        If tabgrptrue = False Then ' is not in a tab control or group box so Add to form
                            'add control
                            If tabPageCount > 0 AndAlso InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                         New CodeObjectCreateExpression( _
                                             New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                      "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If

                        End If
                        method1.Statements.Add(New CodeAssignStatement( _
                              New CodeFieldReferenceExpression( _
                                   New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                   New CodePrimitiveExpression(ctrl.height / 15)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))
                        If footerCtrl = True Then
                            ' This footer formula gives the same value as for labels, with the
                            ' terms added in another order.
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(30 + (ctrl.top) / 15 * YFactor + DetailHeight + HeaderHeight + 10)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        ElseIf tabgrptrue = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(3)))))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(2)))))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If
                        If tabgrptrue = False And tabcreated = False Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.CheckBox  - Generate form " & ex.Message)
                End Try

                ' Option groups were already generated in the option-group pass, so nothing more
                ' is emitted for type 107 here.
                If ctrl.controltype = "107" Then
                End If

                ' Type 108 controls get no code in this pass.
                If ctrl.Controltype = "108" Then
                End If

                'TextBox Control + special conversteps - checked for under those conditions code is 
                'generated dependant on the form type.
                Try
                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "109" And _
                       (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        ' If ftbConvert and the control TextBox has a control source with an = then split as label/Text control pair
                        'A textBox can have a controlsource of =userid
                        'A label control source is <Forms> <!formname> <Controls> <!controlname>
                        If InStr(ctrl.controlsource, "=") > 0 Then
                            Dim tempStr As String
                            ' The raw control source is copied, so the rewrite below works on a
                            ' local string.
                            tempStr = ctrl.controlsource
                            If InStr(tempStr.ToLower, "select") = 0 Then
                                ' IndexOf is zero-based and Mid is one-based, so IndexOf + 2
                                ' starts just after the first "=". The length overshoots and Mid
                                ' stops at the end of the string. Example:
                                ' "=[Forms]![Main]![City]" gives "[Forms]![Main]![City]". A source
                                ' containing "select" skips this cut and keeps its leading "=".
                                tempStr = Mid(tempStr, tempStr.IndexOf("=") + 2, Len(tempStr) - tempStr.IndexOf("=") + 1)
                            End If
                            ' Every closing bracket is first turned into ".text]", then all
                            ' brackets and semicolons are dropped, so the example above becomes
                            ' "Forms.text!Main.text!City.text".
                            tempStr = tempStr.Replace("]", ".text]")
                            tempStr = tempStr.Replace("]", "")
                            tempStr = tempStr.Replace("[", "")
                            tempStr = tempStr.Replace(";", "")
                            ' The text before the first "~" is the control name, and the rest is
                            ' the rewritten expression.
                            TBoxControlSource.Add(ctrl.Name.Replace(" ", "_") & "~" & tempStr)
                        End If

                        ' With ftbConvert on, a flat (specialeffect "0") disabled text box becomes
                        ' a Label, and every other text box becomes a TextBox.
                        If ctrl.specialeffect = "0" And ctrl.enabled = False And ftbConvert = True Then
                            ' In this case the field is a Label, and the TextBox-only statements
                            ' for AcceptsReturn and TextAlign are not emitted. Since specialeffect
                            ' is "0", neither Enabled nor ReadOnly is written further down. Size,
                            ' position, colors and Visible still are.
                            Dim AddLabel As New CodeMemberField("System.Windows.Forms.Label", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                            AddLabel.Attributes = MemberAttributes.FamilyAndAssembly
                            class1.Members.Add(AddLabel)

                            ' This uses And rather than AndAlso, so InTabPage runs even when no
                            ' tab page exists.
                            If tabPageCount > 0 And InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        'Add  control
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                   New CodeFieldReferenceExpression( _
                                                                        New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                        New CodeObjectCreateExpression( _
                                                                            New CodeTypeReference(GetType(System.Windows.Forms.Label)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                    arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                ' Off any page, the Label is created and added straight to the
                                ' form's Controls.
                                method1.Statements.Add(New CodeAssignStatement( _
                                      New CodeFieldReferenceExpression( _
                                          New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                          New CodeObjectCreateExpression( _
                                              New CodeTypeReference(GetType(System.Windows.Forms.Label)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                      "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If
                        Else
                            ' Text boxes are never looked up in ctrlgroupList, so they are placed
                            ' only on a tab page or on the form.
                            Dim AddTextb As New CodeMemberField("System.Windows.Forms.TextBox", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                            AddTextb.Attributes = MemberAttributes.FamilyAndAssembly
                            class1.Members.Add(AddTextb)

                            'Whats the source and the destination.
                            If tabPageCount > 0 And InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        'Add  control
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                    New CodeFieldReferenceExpression( _
                                                                        New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                        New CodeObjectCreateExpression( _
                                                                            New CodeTypeReference(GetType(System.Windows.Forms.TextBox)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                    arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))

                                    End If
                                Next
                            Else
                                ' Off any page, the TextBox is created and added straight to the
                                ' form's Controls. The AcceptsReturn and TextAlign statements
                                ' below then refer to this field.
                                method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                            New CodeObjectCreateExpression( _
                                                New CodeTypeReference(GetType(System.Windows.Forms.TextBox)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                                "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If
                            'Enable Multiple lines etc
                            If ctrl.EnterKeyBehavior = "False" Then
                                ' A False EnterKeyBehavior writes AcceptsReturn False and leaves
                                ' Multiline at the TextBox default.
                                method1.Statements.Add(New CodeAssignStatement( _
                                        New CodePropertyReferenceExpression( _
                                             New CodeFieldReferenceExpression( _
                                                 New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "AcceptsReturn"), _
                                                 New CodePrimitiveExpression(False)))
                            Else
                                ' Any other value turns on both AcceptsReturn and Multiline, so in
                                ' the generated box Enter starts a new line.
                                method1.Statements.Add(New CodeAssignStatement( _
                                         New CodePropertyReferenceExpression( _
                                             New CodeFieldReferenceExpression( _
                                                 New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "AcceptsReturn"), _
                                                 New CodePrimitiveExpression(True)))
                                method1.Statements.Add(New CodeAssignStatement( _
                                       New CodePropertyReferenceExpression( _
                                              New CodeFieldReferenceExpression( _
                                                  New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "Multiline"), _
                                                  New CodePrimitiveExpression(True)))
                            End If

                            'Text Allign Property 
                            Select Case ctrl.textalign
                                ' The values are written as plain integers for
                                ' HorizontalAlignment, where 0 is Left, 1 is Right and 2 is
                                ' Center, so Access 2 maps to 2 and Access 3 maps to 1. Any other
                                ' Access value writes nothing, and the TextBox default stays.
                                Case 1
                                    method1.Statements.Add(New CodeAssignStatement( _
                                         New CodePropertyReferenceExpression( _
                                             New CodeFieldReferenceExpression( _
                                                 New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "TextAlign"), _
                                                 New CodePrimitiveExpression(0)))
                                Case 2
                                    method1.Statements.Add(New CodeAssignStatement( _
                                          New CodePropertyReferenceExpression( _
                                              New CodeFieldReferenceExpression( _
                                                  New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "TextAlign"), _
                                                  New CodePrimitiveExpression(2)))
                                Case 3
                                    method1.Statements.Add(New CodeAssignStatement( _
                                          New CodePropertyReferenceExpression( _
                                              New CodeFieldReferenceExpression( _
                                                  New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_")), "TextAlign"), _
                                                  New CodePrimitiveExpression(1)))
                            End Select
                        End If

                        ' hFactor scales the height only for text, list, combo and date controls.
                        ' Label, button, check and toggle heights use the plain value.
                        method1.Statements.Add(New CodeAssignStatement( _
                                  New CodeFieldReferenceExpression( _
                                       New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                       New CodePrimitiveExpression(ctrl.height / 15 * hFactor)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))

                        ' Text boxes never get the group branch that labels have, since they are
                        ' never placed in a group.
                        If footerCtrl = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If

                        If tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                       New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                            New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        Else
                            ' Off a page, the left is the plain form left with no YFactor.
                            method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If

                        'VB6 Code =rgb(r,g,b) value = r + g*256 + b*256^2..collect color information
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",F," & ctrl.forecolor))
                        ' Text boxes record both fore and back colors, as labels do.
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",B," & ctrl.backcolor))

                        'Disable 3d text field,
                        If ctrl.specialeffect <> "0" Then
                            ' Enabled is only written when specialeffect is not "0". A flat text
                            ' box keeps the TextBox default for Enabled.
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".enabled"), _
                                            New CodePrimitiveExpression(ctrl.enabled())))
                        End If
                        'Check if the control source is bound
                        'enable vs disabled if invalid
                        If ctrl.locked = True And ctrl.enabled = False And ftbConvert = True And ctrl.specialeffect <> "0" Then
                            ' ReadOnly is written only for a box that is locked and disabled, with
                            ' ftbConvert on and a specialeffect other than "0". A flat disabled
                            ' box under ftbConvert has already become a Label above.
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".readonly"), _
                                             New CodePrimitiveExpression(True)))

                        End If

                        method1.Statements.Add(New CodeAssignStatement( _
                               New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".visible"), _
                                    New CodePrimitiveExpression(ctrl.visible())))

                        'Form Binding
                        If formtype = 0 Then
                            ' Only formtype 0 forms record bindings. A non-empty source without
                            ' "=" is stored as "Name~Source", e.g. a box named txtQty bound to Qty
                            ' gives "txtQty~Qty". Sources holding "=" went to TBoxControlSource
                            ' instead.
                            If ctrl.Controlsource <> "" Then
                                If InStr(ctrl.Controlsource, "=") = 0 Then
                                    CtrlBinding.Add(ctrl.Name.Replace(" ", "_") & "~" & ctrl.controlsource)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.TextBox  - Generate form " & ex.Message)
                End Try
                'LIST BOX
                Try

                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "110" And _
                       (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        ' List boxes become ListBox fields placed on a page or on the form. Like
                        ' text boxes, they are never looked up in the option groups.
                        Dim AddListBox As New CodeMemberField("System.Windows.Forms.ListBox", "WithEvents " & (ctrl.Name.Replace(" ", "_")))
                        AddListBox.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddListBox)
                        'Whats the source and the destination.
                        If tabPageCount > 0 And InTabPage(ctrl.Name, tabPageControls) = True Then
                            tabcreated = True
                            containedCtrls = tabPageControls.ToArray
                            For i = 0 To containedCtrls.GetUpperBound(0)
                                explodedString = containedCtrls(i)
                                arrSplit = explodedString.Split(","c)
                                If arrSplit(1) = ctrl.Name Then
                                    'Add  control
                                    method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.ListBox)))))

                                    method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                End If
                            Next
                        Else
                            ' Off any page, the list box is created and added straight to the
                            ' form's Controls.
                            method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                        New CodeObjectCreateExpression( _
                                            New CodeTypeReference(GetType(System.Windows.Forms.ListBox)))))
                            method1.Statements.Add(New CodeSnippetStatement( _
                                            "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                        End If
                        method1.Statements.Add(New CodeAssignStatement( _
                             New CodeFieldReferenceExpression( _
                                  New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                  New CodePrimitiveExpression(ctrl.height / 15 * hFactor)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))
                        If footerCtrl = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If

                        If tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                       New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                            New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If

                        'VB6 Code =rgb(r,g,b) value = r + g*256 + b*256^2..collect color information
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",F," & ctrl.forecolor))
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",B," & ctrl.backcolor))

                        'Enable vs disabled if invalid
                        method1.Statements.Add(New CodeAssignStatement( _
                            New CodeFieldReferenceExpression( _
                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".enabled"), _
                                New CodePrimitiveExpression(ctrl.enabled())))
                        ' Enabled and Visible are always written for list boxes, unlike text
                        ' boxes, where Enabled depends on specialeffect.
                        method1.Statements.Add(New CodeAssignStatement( _
                               New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".visible"), _
                                    New CodePrimitiveExpression(ctrl.visible())))
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.ListBox  - Generate form " & ex.Message)

                End Try
                'COMBO BOX
                Try

                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "111" And _
                       (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        ' Blank or whitespace-only row sources are skipped.
                        If Trim(ctrl.rowsource) <> "" Then
                            Dim tempRowSource As String
                            tempRowSource = ctrl.rowsource
                            ' A row source without "select" goes through the same cut as text box
                            ' sources. With no "=", IndexOf returns -1, so Mid starts at 1 and
                            ' keeps the whole string.
                            If InStr(tempRowSource.ToLower, "select") <= 0 Then
                                tempRowSource = Mid(tempRowSource, tempRowSource.IndexOf("=") + 2, Len(tempRowSource) - tempRowSource.IndexOf("=") + 1)
                            End If
                            ' The bracket rewrite matches the text box one. "[Cities]" becomes
                            ' "Cities.text", and "SELECT [City] FROM [Towns];" becomes "SELECT
                            ' City.text FROM Towns.text".
                            tempRowSource = tempRowSource.Replace("]", ".text]")
                            tempRowSource = tempRowSource.Replace("]", "")
                            tempRowSource = tempRowSource.Replace("[", "")
                            tempRowSource = tempRowSource.Replace(";", "")
                            ' Each entry is "Name~RowSource". The combo field itself is declared
                            ' just below, whether or not a row source was recorded.
                            ComboRowsource.Add(ctrl.Name.Replace(" ", "_") & "~" & tempRowSource)
                        End If
                        Dim AddCmbBox As New CodeMemberField("System.Windows.Forms.ComboBox", "WithEvents " & (ctrl.Name.Replace(" ", "_")))
                        AddCmbBox.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddCmbBox)
                        'Whats the source and the destination.
                        If tabPageCount > 0 And InTabPage(ctrl.Name, tabPageControls) = True Then
                            tabcreated = True
                            containedCtrls = tabPageControls.ToArray
                            For i = 0 To containedCtrls.GetUpperBound(0)
                                explodedString = containedCtrls(i)
                                arrSplit = explodedString.Split(","c)
                                If arrSplit(1) = ctrl.Name Then
                                    'Add  control
                                    method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.ComboBox)))))

                                    method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                End If
                            Next
                        Else
                            ' Off any page, the combo box goes straight onto the form. A row
                            ' source recorded above does not change where it is placed.
                            method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                        New CodeObjectCreateExpression( _
                                            New CodeTypeReference(GetType(System.Windows.Forms.ComboBox)))))
                            method1.Statements.Add(New CodeSnippetStatement( _
                                            "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                        End If
                        method1.Statements.Add(New CodeAssignStatement( _
                             New CodeFieldReferenceExpression( _
                                  New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                  New CodePrimitiveExpression(ctrl.height / 15 * hFactor)))

                        method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                        New CodePrimitiveExpression(ctrl.width / 15)))
                        If footerCtrl = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If

                        If tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                                       New CodeFieldReferenceExpression( _
                                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                            New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If

                        'VB6 Code =rgb(r,g,b) value = r + g*256 + b*256^2..collect color information
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",F," & ctrl.forecolor))
                        ColorArray.Add((ctrl.Name.Replace(" ", "_") & ",B," & ctrl.backcolor))

                        'Enable vs disabled if invalid
                        method1.Statements.Add(New CodeAssignStatement( _
                            New CodeFieldReferenceExpression( _
                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".enabled"), _
                                New CodePrimitiveExpression(ctrl.enabled())))
                        method1.Statements.Add(New CodeAssignStatement( _
                               New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".visible"), _
                                    New CodePrimitiveExpression(ctrl.visible())))
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.ComboBox  - Generate form " & ex.Message)

                End Try
                'DateTime PickBox
                Try

                    ' Type 119 controls pass the same section filter as labels before the oleclass
                    ' test.
                    If ctrl.controltype = "119" And _
                        (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then
                        ' Only a control whose oleclass is "DTPicker" becomes a DateTimePicker,
                        ' and any other control of type 119 produces nothing. The picker is always
                        ' added to the form itself, never to a tab page or group.
                        If ctrl.oleclass() = "DTPicker" Then
                            Dim AddDTPicker As New CodeMemberField("System.Windows.Forms.DateTimePicker", "WithEvents " & (ctrl.Name.Replace(" ", "_")))
                            AddDTPicker.Attributes = MemberAttributes.FamilyAndAssembly
                            class1.Members.Add(AddDTPicker)
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                            New CodeObjectCreateExpression( _
                                                New CodeTypeReference(GetType(System.Windows.Forms.DateTimePicker)))))

                            method1.Statements.Add(New CodeSnippetStatement( _
                                    "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))

                            method1.Statements.Add(New CodeAssignStatement( _
                                         New CodeFieldReferenceExpression( _
                                              New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                              New CodePrimitiveExpression(ctrl.height / 15 * hFactor)))

                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                            New CodePrimitiveExpression(ctrl.width / 15)))

                            ' tabcreated is still False from the reset at the start of the pass,
                            ' since this branch never sets it. The page-relative cases below
                            ' therefore never apply to pickers.
                            If footerCtrl = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                New CodePrimitiveExpression(30 + DetailHeight + HeaderHeight + 10 + (ctrl.top) / 15 * YFactor)))
                            ElseIf tabcreated = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                            New CodeFieldReferenceExpression( _
                                                 New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                 New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                                     New CodeFieldReferenceExpression( _
                                                          New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                          New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                            End If

                            If tabcreated = True Then
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                                New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                            Else
                                method1.Statements.Add(New CodeAssignStatement( _
                                               New CodeFieldReferenceExpression( _
                                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                    New CodePrimitiveExpression(((ctrl.left) / 15))))
                            End If

                            'Enable vs disabled if invalid
                            method1.Statements.Add(New CodeAssignStatement( _
                                New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".enabled"), _
                                    New CodePrimitiveExpression(ctrl.enabled())))
                            ' Enabled and Visible are written for every picker, as for list and
                            ' combo boxes.
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".visible"), _
                                        New CodePrimitiveExpression(ctrl.visible())))

                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error Generating System.Windows.Forms.DateTimePicker  - Generate form " & ex.Message)
                End Try

                ' Type 122 controls become CheckBox fields and follow the same group, page and
                ' form placement as radio buttons.
                Try
                    ' This uses the same section filter as for labels.
                    If ctrl.controltype = "122" _
                        And (ch = False And formtype = 1 Or footerCtrl = True Or Not formtype = 1) Then

                        'Add CheckBox to Control
                        Dim AddToggle As New CodeMemberField("System.Windows.Forms.CheckBox", "Withevents " & (ctrl.Name.Replace(" ", "_")))
                        AddToggle.Attributes = MemberAttributes.FamilyAndAssembly
                        class1.Members.Add(AddToggle)

                        'Whats the source and the destination.
                        containedCtrls = ctrlgroupList.ToArray
                        tabgrptrue = False
                        For i = 0 To containedCtrls.GetUpperBound(0)
                            explodedString = containedCtrls(i)
                            arrSplit = explodedString.Split(","c)
                            If arrSplit(1) = ctrl.Name Then
                                'Add  control
                                method1.Statements.Add(New CodeAssignStatement( _
                                                           New CodeFieldReferenceExpression( _
                                                                New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                New CodeObjectCreateExpression( _
                                                                    New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))

                                method1.Statements.Add(New CodeSnippetStatement( _
                                                            arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                tabgrptrue = True
                                Exit For
                            End If
                        Next
                        If tabgrptrue = False Then ' is not in a tab control or group box so Add to form
                            'add control
                            If tabPageCount > 0 AndAlso InTabPage(ctrl.Name, tabPageControls) = True Then
                                tabcreated = True
                                containedCtrls = tabPageControls.ToArray
                                For i = 0 To containedCtrls.GetUpperBound(0)
                                    explodedString = containedCtrls(i)
                                    arrSplit = explodedString.Split(","c)
                                    If arrSplit(1) = ctrl.Name Then
                                        method1.Statements.Add(New CodeAssignStatement( _
                                                                New CodeFieldReferenceExpression( _
                                                                    New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                                                    New CodeObjectCreateExpression( _
                                                                        New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))

                                        method1.Statements.Add(New CodeSnippetStatement( _
                                                                arrSplit(0) & ".controls.add(Me." & ctrl.Name.Replace(" ", "_") & ")"))
                                    End If
                                Next
                            Else
                                ' Outside any group or page, the toggle is created and added
                                ' straight to the form's Controls.
                                method1.Statements.Add(New CodeAssignStatement( _
                                     New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression(), ctrl.Name.Replace(" ", "_")), _
                                         New CodeObjectCreateExpression( _
                                             New CodeTypeReference(GetType(System.Windows.Forms.CheckBox)))))
                                method1.Statements.Add(New CodeSnippetStatement( _
                                      "me.controls.add(" & ctrl.Name.Replace(" ", "_") & ")"))
                            End If

                        End If
                        ' A toggle becomes a CheckBox drawn as a button. The field is named
                        ' without "Me.", which resolves to the same member inside the class.
                        method1.Statements.Add(New CodeSnippetStatement( _
                                      ctrl.Name.Replace(" ", "_") & ".Appearance = System.Windows.Forms.Appearance.Button"))
                        method1.Statements.Add(New CodeAssignStatement( _
                                    New CodeFieldReferenceExpression( _
                                         New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".height"), _
                                         New CodePrimitiveExpression(ctrl.height / 15)))
                        method1.Statements.Add(New CodeAssignStatement( _
                               New CodeFieldReferenceExpression( _
                                    New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".width"), _
                                    New CodePrimitiveExpression(ctrl.width / 15)))
                        ' The toggle then takes the same footer, page, group, detail and plain top
                        ' cases as radio buttons.
                        If footerCtrl = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                       New CodeFieldReferenceExpression( _
                                            New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                            New CodePrimitiveExpression(30 + (ctrl.top) / 15 * YFactor + DetailHeight + HeaderHeight + 10)))
                        ElseIf tabcreated = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(ctrl.top / 15 * YFactor - lngTheight)))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(ctrl.left() / 15 - lngTleft)))
                        ElseIf tabgrptrue = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(3)))))
                            method1.Statements.Add(New CodeAssignStatement( _
                                   New CodeFieldReferenceExpression( _
                                        New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                        New CodePrimitiveExpression(CInt(arrSplit(2)))))
                        ElseIf formtype = 0 And CountOfPageHeaders > 1 And ch = True Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                        New CodeFieldReferenceExpression( _
                                             New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                             New CodePrimitiveExpression((DetailHeight + 10 + ((ctrl.top) / 15) * YFactor))))
                        Else
                            method1.Statements.Add(New CodeAssignStatement( _
                                                 New CodeFieldReferenceExpression( _
                                                      New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".top"), _
                                                      New CodePrimitiveExpression(((ctrl.top) / 15) * YFactor)))
                        End If

                        If tabgrptrue = False And tabcreated = False Then
                            method1.Statements.Add(New CodeAssignStatement( _
                                           New CodeFieldReferenceExpression( _
                                                New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".left"), _
                                                New CodePrimitiveExpression(((ctrl.left) / 15))))
                        End If

                        ' Toggles get their caption as Text, unlike the check boxes made from type
                        ' 106.
                        method1.Statements.Add(New CodeAssignStatement( _
                                 New CodeFieldReferenceExpression( _
                                     New CodeThisReferenceExpression, ctrl.Name.Replace(" ", "_") & ".text"), _
                                     New CodePrimitiveExpression(ctrl.caption())))
                    End If
                Catch ex As Exception
                    ' The message names CheckBox, the type that both type 106 and type 122
                    ' controls become, so it does not tell the two apart.
                    MsgBox("Error Generating System.Windows.Forms.CheckBox  - Generate form " & ex.Message)
                End Try

            Next ctrl

            ' Every generated form gets a private Object field named OpenArgs.
            Dim AddOpenargs As New CodeMemberField("Object", "OpenArgs")
            AddOpenargs.Attributes = MemberAttributes.Private
            class1.Members.Add(AddOpenargs)

            Try
                If formtype = 1 Then
                    ' For formtype 1 only AddDataGrid runs here, because the main loop gave no
                    ' code to that form's detail controls.
                    AddDataGrid(fname, myAccessApp, ctrl, DetailHeight, HeaderHeight, class1, method1)
                End If

            Catch ex As Exception
                MsgBox("Error calling AddDataGrid()  - Generate form " & ex.Message)
            End Try

            Try
                ' AddNavButtons takes the form's NavigationButtons setting. It decides whether the
                ' data fields are declared and whether navigation controls and extra height are
                ' added.
                AddNavButtons = myAccessApp.Forms(fname).NavigationButtons
                ' The binding-manager, data set, adapter and connection fields are declared for a
                ' formtype 0 form with a record source, or whenever navigation buttons are on.
                ' Their type names are written unqualified, so the generated file needs matching
                ' imports.
                If (formtype = 0 And Not myAccessApp.Forms(fname).RecordSource = String.Empty) Or (AddNavButtons) Then
                    ' MyBMB is declared WithEvents, so generated code can handle its events with
                    ' Handles clauses. The data set, adapter and connection fields below are plain
                    ' Friend fields.
                    Dim AddMybmb As New CodeMemberField("BindingManagerBase", "WithEvents MyBMB")
                    AddMybmb.Attributes = MemberAttributes.FamilyAndAssembly
                    class1.Members.Add(AddMybmb)
                    Dim AddMybmbDS As New CodeMemberField("Dataset", "MyBmbDS")
                    AddMybmbDS.Attributes = MemberAttributes.FamilyAndAssembly
                    class1.Members.Add(AddMybmbDS)
                    Dim AddMybmbAdapt As New CodeMemberField("SqlDataAdapter", "MyBmbAdapt")
                    AddMybmbAdapt.Attributes = MemberAttributes.FamilyAndAssembly
                    class1.Members.Add(AddMybmbAdapt)
                    Dim addMybmbConn As New CodeMemberField("SQLConnection", "MyBmbConn")
                    addMybmbConn.Attributes = MemberAttributes.FamilyAndAssembly
                    class1.Members.Add(addMybmbConn)
                End If

                If AddNavButtons = True Then
                    ' Navigation buttons add 40 pixels to frmHeight before it sets the form height
                    ' below.
                    frmHeight = frmHeight + 40
                    ' AddNavigationControls is given the class and the InitializeComponent being
                    ' built, after the extra 40 pixels have been added to frmHeight.
                    AddNavigationControls(class1, method1)
                End If

            Catch ex As Exception
                MsgBox("Error adding Binding Manager Base  - Generate form " & ex.Message)
            End Try

            Try
                ' The form width is the Access width in pixels plus 10, e.g. 7200 twips gives 480
                ' + 10 = 490.
                method1.Statements.Add(New CodeAssignStatement( _
                       New CodePropertyReferenceExpression( _
                            New CodeThisReferenceExpression, "Width"), _
                            New CodePrimitiveExpression(myAccessApp.Forms(fname).Width / 15 + 10)))
                If formtype = 1 Then
                    ' For formtype 1 the height ignores frmHeight and is DetailHeight +
                    ' HeaderHeight + 75 + footerHeight, e.g. 40 + 480 + 75 + 50 = 645.
                    method1.Statements.Add(New CodeAssignStatement( _
                       New CodePropertyReferenceExpression( _
                            New CodeThisReferenceExpression, "Height"), _
                            New CodePrimitiveExpression(DetailHeight + (HeaderHeight + 75) + footerHeight)))
                    ' The generated form refers to Me.MyGrid, so it compiles only when the class
                    ' has a MyGrid member.
                    method1.Statements.Add(New CodeSnippetExpression( _
                                "Me.Controls.Add(Me.MyGrid)"))
                Else
                    ' Other forms get the visible section heights plus 20%, e.g. a frmHeight of
                    ' 300 gives 360.
                    method1.Statements.Add(New CodeAssignStatement( _
                        New CodePropertyReferenceExpression( _
                             New CodeThisReferenceExpression, "Height"), _
                             New CodePrimitiveExpression(frmHeight + 0.2 * frmHeight)))
                End If
            Catch ex As Exception
                MsgBox("Error Setting the Height and width of the form  - Generate form " & ex.Message)
            End Try

            ' Caption and Name are read from the open Access form. If the caption read fails, the
            ' message below shows and method1 is never added to the class, so the generated class
            ' has no InitializeComponent.
            Try
                'Set the Forms Text property and name
                method1.Statements.Add(New CodeAssignStatement( _
                    New CodePropertyReferenceExpression( _
                            New CodeThisReferenceExpression, "Text"), _
                            New CodePrimitiveExpression(myAccessApp.Forms(fname).Caption)))

                ' Name keeps the Access form name as it stands, spaces included, while the class
                ' name has spaces turned into underscores.
                method1.Statements.Add(New CodeAssignStatement( _
                    New CodePropertyReferenceExpression( _
                            New CodeThisReferenceExpression, "Name"), _
                            New CodePrimitiveExpression(fname)))

                ' Add Private Textbox As String (Testing)
                Dim variableDeclaration1 As New CodeVariableDeclarationStatement(GetType(System.Windows.Forms.TextBox), "TestBox", New CodePrimitiveExpression("Testing"))
                ' method1 is added by reference, so statements appended after this line, such as
                ' ResumeLayout, still appear in the output.
                class1.Members.Add(method1)
                ' Add Comments
                class1.Comments.Add( _
                    New CodeCommentStatement("Translated by Evolution Access Converter V1.2"))

            Catch ex As Exception
                MsgBox("Error Setting Form Caption  - Generate form " & ex.Message)
            End Try
            If formtype = 1 Then
                ' ResumeLayout is only emitted for formtype 1.
                method1.Statements.Add(New CodeSnippetExpression("Me.ResumeLayout(False)"))
            End If

            ' txtpath is joined directly, so it must end with a path separator, and an existing
            ' .tmp file is overwritten. The writer is opened outside the inner Try, so a failure
            ' here goes to the outer handler and skips the steps after it.
            Dim writer As New System.IO.StreamWriter(txtpath & fname & ".Designer.tmp")
            Try
                ' If generation fails, Finally still closes the file, and the parse and cleanup
                ' below still run on whatever was written.
                Dim csProvider As CodeDomProvider = CodeDomProvider.CreateProvider("VB")
                ' A Nothing options argument makes the generator use its default options for
                ' indentation and bracing.
                csProvider.GenerateCodeFromCompileUnit(uCompileUnit, writer, Nothing)
            Catch ex As Exception
                MsgBox("Error Creating Compile Unit - " & ex.Message)
            Finally
                writer.Close()
            End Try

            ' These steps read the .tmp file, so they must run after the writer is closed.
            CodeFormDeclarationParser(txtpath, fname, myAccessApp)
            ' CodeCleanup is given the path without the .tmp extension, txtpath & fname &
            ' ".Designer".
            CodeCleanup(txtpath & fname & ".Designer")

        Catch ex As Exception
            ' Any error that escaped the inner handlers ends the run here with a critical message.
            ' If it came before the writer step, no .tmp file is written for this form, and the
            ' parse and cleanup do not run.
            MsgBox("GenerateForm Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try

    End Sub

End Module
End Namespace
