Option Compare Text

Imports Microsoft.Office.Interop
Imports System.IO
Imports System.CodeDom
Imports System.CodeDom.Compiler

Namespace Evolution

''' <summary>
''' Main window. It opens an Access database, lists its forms and modules, and writes VB.NET files
''' for the selected ones to txtPath.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Local variables "
    Dim ColorArray As ArrayList
    Dim MyEventList As New ArrayList
    Dim tabArray As New ArrayList
    ''' <summary>
    ''' Shared by the translate routines and the parsers. It holds the instance for the item
    ''' currently being converted.
    ''' </summary>
    Dim myAccessApp As Access.Application
    ''' <summary>
    ''' Mirrors mnConvertTB.Checked.
    ''' </summary>
    Dim ftbConvert As Boolean = True
    ''' <summary>
    ''' Set only by bOutPath_Click. Conversion writes to txtPath.Text.
    ''' </summary>
    Dim outpath As String
    Dim uses As String
    'Set up global variable to hold Command
    Private OpenArgs As Object
#End Region

#Region " Code "

#Region " Check_Unlock --> Checks whether the app has been unlocked "

    ''' <summary>
    ''' The app is unlocked only when FName, LName, KeyCode and Email are all present in the
    ''' registry. Their values are not checked here. The title bar shows which mode is active.
    ''' </summary>
    Private Sub Check_Unlock()
        Dim keycode As String = String.Empty
        Dim fname As String = String.Empty
        Dim lname As String = String.Empty
        Dim email As String = String.Empty
        Dim LastUsed As String = String.Empty

        Try
            keycode = GetSetting("WelbezoInteractive", "Authentication", "KeyCode", "")
            fname = GetSetting("WelbezoInteractive", "Authentication", "FName", "")
            lname = GetSetting("WelbezoInteractive", "Authentication", "LName", "")
            email = GetSetting("WelbezoInteractive", "Authentication", "Email", "")

            ' Any one empty value, checked in this order, means trial mode.
            If (fname <> String.Empty) Then
                If (lname = String.Empty) Then
                    Main.AppUnlocked = False
                    Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
                    Exit Sub
                ElseIf (keycode = String.Empty) Then
                    Main.AppUnlocked = False
                    Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
                    Exit Sub
                ElseIf (email = String.Empty) Then
                    Main.AppUnlocked = False
                    Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
                    Exit Sub
                End If
            Else
                Main.AppUnlocked = False
                Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Evolution User Authentication Error. Contact support@converter.example if problem persists", _
                    MsgBoxStyle.Critical, _
                    "Evolution Error")
            Main.AppUnlocked = False
            Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
            Exit Sub
        End Try

        ' This point is reached only when all four values are non-empty.
        Try
            Main.AppUnlocked = True
            Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2"

        Catch ex As Exception
            MsgBox("A Problem Occurred while Authenticating your details. Please make sure you have a working internet connection.", _
                    MsgBoxStyle.Critical, _
                    "Evolution Authentication Error")
            Main.AppUnlocked = False
            Me.Text = "WelbezoInteractive MS Access 2000 Converter V1.2 - Trial Version"
        End Try
    End Sub


#End Region

#Region " Form_Load --> Here the form initializes"

    ''' <summary>
    ''' Conversion stays disabled until a database is listed. The DAO, generic DAL, flat text box
    ''' and string options all start checked.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim appUser As String
        Try
#Region " Inital Settings "
            ' Set form properties for translation
            btrans.Enabled = False
            MenuItem2.Enabled = False
            mnDAO.Checked = True
            mnConvertTB.Checked = True
            MnInitStrings.Checked = True
            modConversionEngine.InitStrings = True
            MnDAL.Checked = Not modConversionEngine.ADOMode
            bOutPath.Enabled = False
#End Region

#Region " WSDL Service --> For user Access "

            ' A key code known to the service allows multi-selection. Otherwise only one item per
            ' list can be picked. If the call throws, the designer's MultiExtended mode stays.
            Dim eService As New com.fenvolia.www.Service
            appUser = GetSetting("WelbezoInteractive", "Authentication", "KeyCode", "")

            If eService.usercodeexists(appUser) Then
                lbForms.SelectionMode = SelectionMode.MultiSimple
                lbModules.SelectionMode = SelectionMode.MultiSimple
            Else
                lbForms.SelectionMode = SelectionMode.One
                lbModules.SelectionMode = SelectionMode.One
                Exit Sub
            End If
#End Region
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Form_Load Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try
    End Sub

#End Region

#Region " bFind_Click --> Selects a file to convert and enumerates forms and objects "

    '============================================================================================================================
    'Purpose:           Opens database, populates lists
    'Arguments:         None
    'Returns:           None
    '
    Private Sub bFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFind.Click

        Try

#Region " Variable Decs "
            Dim dbFileName As String
            Dim intNoOfForms As Integer
            Dim AccessApp As Access.Application
            Dim db As DAO.Database
            Dim rst As DAO.Recordset
#End Region

            'Initialize Variables
            dbFileName = String.Empty
            lbForms.Items.Clear()
            lbModules.Items.Clear()
            prgMain.Value = 0

            'Instantiate a new Access App
            AccessApp = New Access.Application
            ' Only .mdb files are offered.
            dlgFind.Filter = "Access Database Files|*.mdb"
            dlgFind.ShowDialog(Me)
            Me.Cursor = Cursors.WaitCursor
            txtName.Text = dlgFind.FileName

            'Open the database
            AccessApp.Visible = False
            ' If the open fails, the lists stay cleared and the Convert button keeps its previous
            ' state.
            Try
                AccessApp.OpenCurrentDatabase(Me.dlgFind.FileName)
            Catch ex As Exception
                AccessApp.Quit()
                Me.Cursor = Cursors.Default
                MsgBox("This Database cannot be opened. Check that it is the correct version type (Access 2000)",
                       MsgBoxStyle.Exclamation, "Error Opening Database")
                Exit Sub
            End Try


            dbFileName = dlgFind.FileName()
            ' Output goes to a "Converted Files" folder beside the database. For example,
            ' C:\Data\Shop.mdb gives C:\Data\Converted Files\. The trailing backslash is kept
            ' because file names are appended directly to txtPath.Text.
            If Not Directory.Exists(System.IO.Path.GetDirectoryName(dbFileName) + "\Converted Files\") Then
                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(dbFileName) + "\Converted Files\")
            End If

            txtPath.Text = System.IO.Path.GetDirectoryName(dbFileName) + "\Converted Files\"
            bOutPath.Enabled = True
            db = AccessApp.CurrentDb()
            ' Rows of this msysobjects type fill the forms list, and the query below uses another
            ' type for modules. Ordering by name keeps both lists sorted.
            rst = db.OpenRecordset("select * from msysobjects where type = -32768 " _
                                         & "order by name")

            'Populate the lists
            While rst.EOF = False

                'Populate the list of forms
                lbForms.Items.Add(rst.Fields.Item("name").Value)

                'Count the known forms
                Select Case rst.Fields.Item("name").Value
                    Case "CustDetails" : intNoOfForms += 1
                    Case "CustList" : intNoOfForms += 1
                    Case "frmNewItem" : intNoOfForms += 1
                    Case "Goods List" : intNoOfForms += 1
                    Case "NewCustomer" : intNoOfForms += 1
                    Case "Sales" : intNoOfForms += 1
                    Case "Switchboard" : intNoOfForms += 1
                End Select

                ' Walking to EOF also makes RecordCount the full total, since a DAO recordset
                ' counts only the rows it has visited.
                rst.MoveNext()
            End While

            'Update info on the form
            txtcount.Text = rst.RecordCount

            'Repeat for modules
            rst = db.OpenRecordset("select * from msysobjects where type = -32761 " _
                                        & "order by name")
            While rst.EOF = False

                'Populate the list of modules
                lbModules.Items.Add(rst.Fields.Item("name").Value)

                rst.MoveNext()
            End While

            'Update info on the form
            mCount.Text = rst.RecordCount

            'close the db if open
            Try
                ' The database is closed and Access quit before the reference is dropped.
                ' GC.Collect lets the runtime release the Access COM object.
                AccessApp.CloseCurrentDatabase()
                AccessApp.Quit()
                AccessApp.CurrentDb.Close()
                AccessApp = Nothing
                GC.Collect()
            Catch ex As Exception
                AccessApp = Nothing
            End Try


            'Enable Translation buttons
            btrans.Enabled = True
            ' Conversion is enabled only after both lists have been filled.
            MenuItem2.Enabled = True

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
            MsgBox("Error Opening Database", MsgBoxStyle.Exclamation, "Evolution Error")
        End Try


    End Sub

#End Region

#Region " btrans_Click --> Initiates the conversion process "

    Private Sub btrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btrans.Click

        Try


            ' The licence is checked on every conversion, before the file name is checked. A False
            ' result stops the run.
            Dim updateService As New com.fenvolia.www.Service

            'Get the stored registration details
            Dim keyCode As String = GetSetting("WelbezoInteractive", "Authentication", "KeyCode", "")
            Dim f_name As String = GetSetting("WelbezoInteractive", "Authentication", "FName", "")
            Dim l_name As String = GetSetting("WelbezoInteractive", "Authentication", "LName", "")
            Dim email As String = GetSetting("WelbezoInteractive", "Authentication", "Email", "")


            '*******************************************************************************************************
            ' limits user license
            '*******************************************************************************************************
            Dim licOK As Object = updateService.aunthenticateuser(keyCode, My.User.Name + " " + My.Computer.Name, l_name, f_name)
            If licOK = False Then
                MsgBox("Your trial has expired. Please contact Welbezo Interactive for purchasing information",
MsgBoxStyle.Critical, "Welbezo MS Access Converter")
                Exit Sub
            End If
            '*******************************************************************************************************
            '   end here
            '*******************************************************************************************************

            ' if no file name don't do anything
            If txtName.Text = String.Empty Then Exit Sub

            ' selForms and selModules go only to GenerateProjectFiles. The translate routines read
            ' the list selections themselves.
            Dim selForms As New ArrayList
            Dim selModules As New ArrayList
            Dim i As Integer
            Dim projectName As String

            projectName = dlgFind.FileName
            ' The project name is the file name without its folder and ".mdb". For example,
            ' C:\Data\Shop.mdb and /data/Shop.mdb both give "Shop".
            projectName = projectName.Substring(projectName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1).Replace(".mdb", "")
            ' add selected forms to array for translation

            For i = 0 To lbForms.SelectedItems.Count - 1
                selForms.Add(lbForms.SelectedItems(i))
            Next

            ' add selected modules to array for translation
            For i = 0 To lbModules.SelectedItems.Count - 1
                selModules.Add(lbModules.SelectedItems(i))
            Next

            prgMain.ForeColor = Color.Aqua
            prgForm.ForeColor = Color.Aquamarine
            ' One step per selected form or module, so the overall bar fills once every item is
            ' done.
            prgMain.Maximum = lbForms.SelectedItems.Count + lbModules.SelectedItems.Count
            prgMain.Step = 1

            ' Translate forms and modules
            Me.TopMost = True
            ' Forms are converted before modules. The window stays on top while they are
            ' converted.
            Translate_Forms()
            Translate_Modules()
            Me.TopMost = False

            ' set progress gauge to zero
            prgForm.Value = 0
            prgMain.Value = 0

            Try
                sBar.Text = "Copying Support Files"
                ' set Source File Path
                Dim srcPath As String = Application.StartupPath

                ' Support files are copied from the install folder, overwriting existing copies. A
                ' failed copy only shows a message, and the run is still reported complete.
                System.IO.File.Copy(srcPath & "\modCompatibility.vb", _
                                    txtPath.Text & "modCompatibility.vb", True)
                System.IO.File.Copy(srcPath & "\App.config", _
                            txtPath.Text & "App.config", True)

            Catch ex As Exception
                MsgBox("Evolution Encountered an Error while attempting to copy the support files from the installation directory" & vbNewLine & _
"Please locate the support files - modCompatibility.vb and App.config, and add them to your project.", _
MsgBoxStyle.Information, "Evolution File Copy Error")
            End Try

            ' Project files are written after all items and the support files, so they can list
            ' every selected form and module, and modCompatibility.vb.
            Main.GenerateProjectFiles(selForms, selModules, txtPath.Text, projectName)


            Me.Cursor = Cursors.Default
            MsgBox("Conversion of selected forms and modules complete" & vbNewLine & _
                   "You can find the generated vb modules in your output folder", _
                   MsgBoxStyle.OkOnly, "Evolution Access Converter")
            sBar.Text = "Ready"

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Error in btrans_Click - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
            sBar.Text = "Ready"
        End Try
    End Sub

#End Region

#Region " Translate mMudules - > Translates the VBA module to the vb.net equivalents "

    ''' <summary>
    ''' Converts each selected module to a VB.NET file in txtPath. Does nothing when no module is
    ''' selected.
    ''' </summary>
    Private Sub Translate_Modules()
        Dim i As Integer
        Dim modName As String
        Dim j As Integer

        Try

#Region " Get Selected Items Cout "
            ' count selected items
            If lbModules.SelectedItems.Count = 0 Then
                Exit Sub
            Else
                j = lbModules.SelectedItems.Count
            End If
#End Region
            Me.Cursor = Cursors.WaitCursor

            ' Gaugr
            prgMain.Step = 1

            ' loop selected modules in listbox
            For i = 0 To j - 1
                ' DoEvents lets the progress bars and status text repaint between modules.
                Application.DoEvents()

                ' set to zero
                prgForm.Value = 0

                ' Module name
                modName = lbModules.SelectedItems(i)
                sBar.Text = "Converting " & modName

                ' a newly instantiated Access app
                myAccessApp = New Access.Application
                ' A new Access instance opens the database for each module. The parsers read
                ' through myAccessApp, so it must stay set until they return.
                myAccessApp.OpenCurrentDatabase(dlgFind.FileName)

                ' invisible
                myAccessApp.Visible = False

                ' open module
                ' make sure it loaded correctly
                If Not modName = "" And Not modName Is Nothing Then

                    ' if it doesn't load correctly the try/catch will
                    ' pick it up
                    myAccessApp.DoCmd.OpenModule(modName)

                    ' sometimes it doesn't open correctly, so try again
                    Try
                        ' If the first open module is not the requested one, the open is retried
                        ' once. Errors here are ignored.
                        If Not myAccessApp.Modules(0).Name = modName Then
                            myAccessApp.DoCmd.OpenModule(modName)
                        End If
                    Catch myErr As Exception
                    End Try

                    ' Clear the arraylist
                    ColorArray = New ArrayList
                    ' Per-item state is reset so that controls and colours from the previous item
                    ' do not carry over.
                    modConversionEngine.CtrlList.Clear()

                    ' make the compile units and namspace
                    Dim myCodeCompileUnit As New System.CodeDom.CodeCompileUnit
                    ' Each module gets its own namespace. For example, modUtils becomes
                    ' "MyProject.modUtils".
                    Dim myCodeNamespace As New System.CodeDom.CodeNamespace("MyProject." & modName)

                    ' create a common namespace
                    myCodeNamespace.Imports.Add(New CodeNamespaceImport("system"))
                    myCodeNamespace.Imports.Add(New CodeNamespaceImport("system.Data"))
                    myCodeNamespace.Imports.Add(New CodeNamespaceImport("system.Data.SQlClient"))
                    myCodeNamespace.Imports.Add(New CodeNamespaceImport("System.Configuration"))

                    myCodeCompileUnit.Namespaces.Add(myCodeNamespace)

                    ' create a thing that will store the name of the module
                    Dim myCodeTypeDeclaration As _
                    New System.CodeDom.CodeTypeDeclaration(modName)

                    ' The type is attached to the namespace before the parsers fill it.
                    ' Declarations are parsed first, so fields come before methods.
                    myCodeTypeDeclaration.IsClass = False
                    myCodeTypeDeclaration.TypeAttributes = _
                     System.Reflection.TypeAttributes.Public

                    ' now use the namespace to hold that thing
                    myCodeNamespace.Types.Add(myCodeTypeDeclaration)

                    ' Send the object to the parsing module
                    myCodeTypeDeclaration = CodeModuleDeclarationParser( _
                                         myCodeTypeDeclaration, modName)

                    ' Send the object to the parsing module
                    myCodeTypeDeclaration = CodeModuleProcParser( _
                                         myCodeTypeDeclaration, modName)

                    ' Write the dummy file to disk
                    Dim mystream As New StreamWriter(txtPath.Text & modName & ".tmp")

                    ' Code is written to "<module>.tmp". CodeCleanup then gets the path without an
                    ' extension. Errors during generation are reported, and the stream is still
                    ' closed and cleanup still runs.
                    Try

                        Dim myCodeProvider As New VBCodeProvider()
                        Dim myCodeGenerator As ICodeGenerator = _
                        myCodeProvider.CreateGenerator()

                        myCodeGenerator.GenerateCodeFromCompileUnit( _
                                     myCodeCompileUnit, mystream, _
                                     Nothing)
                    Catch ex As Exception
                        MsgBox("Error Creating Compile Unit - " & ex.Message)
                    Finally
                        mystream.Close()

                    End Try

                    ' The module is then closed without saving, so the source database is not
                    ' modified by the run.
                    CodeCleanup(txtPath.Text & modName)

                End If

                ' close module
                myAccessApp.DoCmd.Close(Access.AcObjectType.acModule, modName, _
                                        Access.AcCloseSave.acSaveNo)
                ' close application
                myAccessApp.Quit()
                myAccessApp = Nothing
                ' One step on the overall bar per selected module.
                prgMain.Increment(1)
            Next

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("CodeModuleDeclarationParser Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try

    End Sub

#End Region

#Region " CodeModuleDeclarationParser -- > for converting VBA Module Declarations and Class into VB.NET "

    ''' <summary>
    ''' Reads the declaration section one line at a time and adds a field per variable. Only lines
    ''' containing "Dim" or "Global", and comment lines, are handled; others are skipped. Returns
    ''' Nothing if any step throws.
    ''' </summary>
    Private Function CodeModuleDeclarationParser(ByVal mytype As System.CodeDom.CodeTypeDeclaration, _
                    ByVal ModName As String) As System.CodeDom.CodeTypeDeclaration

        Try

#Region " Declaration of variables "
            Dim decLines As Integer
            Dim declaration As String
            Dim idx As Integer
            Dim lineCtr As Integer
            Dim linemax As Integer
            Dim strStore As System.Array
            Dim ubound As Integer
            Dim elementCtr As Integer
            Dim strVar As String
            Dim strType As String

            ' globals and consts
            Dim varGlobal As CodeMemberField
            Dim varPriv As CodeMemberField
            Dim varGlobConstant As CodeMemberField
            Dim varPrivConstant As CodeMemberField

#End Region

            ' get total lines of code in the module
            ' if the get doesn't work then it pulls an
            ' arbitrary number as a back up
            Try
                linemax = myAccessApp.Modules(ModName).CountOfLines
            Catch ex As Exception
                linemax = 1000
            End Try

            ' Do the declarations firstr
            Try
                ' If the count cannot be read, 200 becomes the loop bound for the declaration
                ' lines.
                decLines = myAccessApp.Modules(ModName).CountOfDeclarationLines
            Catch ex As Exception
                decLines = 200
            End Try

            ' only need to do declarations if there is something
            If decLines > 0 Then

                ' loop through the Declaration lines in the module
                ' split them so each variable can be sorted accordingly
                For lineCtr = 1 To decLines

                    Application.DoEvents()
                    ' One progress step per declaration line. ProgressBar.Increment stops at
                    ' Maximum.
                    prgForm.Increment(1)

                    ' Lines are 1-based and read one at a time from the module opened in
                    ' Translate_Modules.
                    declaration = myAccessApp.Modules(ModName).Lines(lineCtr, 1)

                    ' Check on whether there's anything there
                    ISRecordset(declaration)

                    ' if we are dimming a variable
                    ' check if we need to deal with Option Base statement
                    ' or a Variant data type
                    If Regex.IsMatch(declaration, "^\s*Dim\s", RegexOptions.IgnoreCase) Then

                        ' look for multi-declarations and deal with them somewhere else
                        If InStr(declaration, ",", CompareMethod.Text) = 0 Then

                            ' single variable per line
                            ' check if we need to deal with Option Base statement
                            ' or a Variant data type
                            If Not Regex.IsMatch(declaration, "\bAs\b", RegexOptions.IgnoreCase) Or _
                                        InStr(declaration, "Variant", CompareMethod.Text) > 0 Then

                                ' Lines containing "Option" are skipped so that Option statements
                                ' are not turned into fields.
                                If InStr(declaration, "Option", CompareMethod.Text) = 0 Then

                                    ' split the declarations into variable name and type
                                    strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                    ubound = strStore.GetUpperBound(0)
                                    If ubound > 0 Then
                                        strVar = strStore(0)
                                        strType = strStore(1)
                                    Else
                                        strVar = declaration
                                    End If

                                    ' take the keyword out by removing the front elements
                                    Do While Regex.IsMatch(strVar, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                        ' The leading word Dim and its space are dropped. For
                                        ' example, "Dim x " becomes "x ".
                                        strVar = strVar.TrimStart.Remove(0, 4)
                                    Loop

                                    ' write to the class vars we're generating
                                    varGlobal = New CodeMemberField("Variant'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead.", strVar)
                                    ' The error text rides in the type name so that it appears in
                                    ' the generated file next to the field.
                                    varGlobal.Attributes = MemberAttributes.Private
                                    mytype.Members.Add(varGlobal)

                                End If

                            Else

                                ' split the declarations into variable name and type
                                strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                ubound = strStore.GetUpperBound(0)
                                If ubound > 0 Then
                                    strVar = strStore(0)
                                    strType = strStore(1)
                                    ' take the keyword out by removing the front elements
                                    Do While Regex.IsMatch(strVar, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                        strVar = strVar.TrimStart.Remove(0, 4)
                                    Loop

                                    ' now convert the variable type to the .NET equivalent
                                    strType = ParseLine(strType)
                                Else
                                    strVar = declaration
                                End If

                                ' Dim fields are always Private. Global fields below are Assembly,
                                ' which is Friend in VB.
                                varPriv = New CodeMemberField(strType, strVar)
                                varPriv.Attributes = MemberAttributes.Private
                                mytype.Members.Add(varPriv)

                            End If

                        Else

                            ' We've multiple variables dealt with on the one line
                            ' lets get 'em!
                            Dim arrParts() As String = declaration.Split(",")

                            ' how many did we get??
                            idx = arrParts.GetUpperBound(0)
                            ' The split runs over the whole line, so only the first part keeps its
                            ' keyword. For example, "Dim a As Integer, b As String" gives "Dim a
                            ' As Integer" and " b As String".
                            For elementCtr = 0 To idx

                                declaration = arrParts(elementCtr)

                                ' which kind of dec are we doing?

                                If Not Regex.IsMatch(declaration, "\bAs\b", RegexOptions.IgnoreCase) Or _
                                                InStr(declaration, "Variant", CompareMethod.Text) > 0 Then

                                    ' are we doing an option base reference
                                    If InStr(declaration, "Option", CompareMethod.Text) = 0 Then

                                        ' typing option base variable so set it up
                                        strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                        ubound = strStore.GetUpperBound(0)
                                        If ubound > 0 Then
                                            strVar = strStore(0)
                                            strType = strStore(1)
                                        Else
                                            strVar = declaration
                                        End If

                                        ' take the keyword out by removing the front elements
                                        Do While Regex.IsMatch(strVar, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                            strVar = strVar.TrimStart.Remove(0, 4)
                                        Loop

                                        ' Untyped or Variant parts of a multi-variable Dim line
                                        ' become Private fields, the same as single ones.
                                        varGlobConstant = New CodeMemberField("Variant'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead.", strVar)
                                        varGlobConstant.Attributes = MemberAttributes.Private
                                        mytype.Members.Add(varGlobConstant)

                                    End If
                                Else

                                    ' At last a customer!
                                    strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                    ubound = strStore.GetUpperBound(0)
                                    If ubound > 0 Then
                                        strVar = strStore(0)
                                        strType = strStore(1)
                                        ' take the keyword out by removing the front elements
                                        Do While Regex.IsMatch(strVar, "^\s*Dim\s", RegexOptions.IgnoreCase)
                                            strVar = strVar.TrimStart.Remove(0, 4)
                                        Loop

                                        ' this should be expanded to cover all the types
                                        strType = ParseLine(strType)
                                    Else
                                        strVar = declaration
                                    End If

                                    varPriv = New CodeMemberField(strType, strVar)
                                    varPriv.Attributes = MemberAttributes.Private
                                    mytype.Members.Add(varPriv)
                                End If
                            Next


                        End If

                    Else
                        ' is it a public ?
                        If InStr(declaration, "Global ", _
                                         CompareMethod.Text) > 0 And _
                                         Not (declaration.StartsWith("'")) Then


                            ' do we have a constant?
                            ' yes - deal with that
                            ' no - is it an option base?
                            If Not Regex.IsMatch(declaration, "\bAs\b", RegexOptions.IgnoreCase) Or _
                                InStr(declaration, "Variant", CompareMethod.Text) > 0 Then

                                If InStr(declaration, "Option", CompareMethod.Text) = 0 Then

                                    ' An untyped Global Const gets an empty type name. Only its
                                    ' scope comes from the declaration.
                                    If InStr(declaration, "Const", CompareMethod.Text) > 0 Then
                                        ' This is a constant declaration
                                        ' Split off the next bit
                                        strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                        ubound = strStore.GetUpperBound(0)
                                        If ubound > 0 Then
                                            strVar = strStore(0)
                                            strType = strStore(1)
                                        Else
                                            strVar = declaration
                                        End If

                                        ' take the keyword out by removing the front elements
                                        Do While (InStr(strVar, "Global", CompareMethod.Text) > 0)
                                            ' Remove(0, 6) drops the first six characters. For
                                            ' example, "Global Const MAX = 10" becomes " Const MAX
                                            ' = 10", and since there is no As, the value stays in
                                            ' the field name.
                                            strVar = strVar.Remove(0, 6)
                                        Loop

                                        ' write to the class vars we're generating
                                        varGlobConstant = New CodeMemberField("", strVar)
                                        varGlobConstant.Attributes = MemberAttributes.Assembly
                                        mytype.Members.Add(varGlobConstant)
                                    Else


                                        strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                        ubound = strStore.GetUpperBound(0)
                                        If ubound > 0 Then
                                            strVar = strStore(0)
                                            strType = strStore(1)
                                        Else
                                            strVar = declaration
                                        End If

                                        ' take the keyword out by removing the front elements
                                        Do While (InStr(strVar, "Global", CompareMethod.Text) > 0)
                                            strVar = strVar.Remove(0, 6)
                                        Loop

                                        ' write to the class vars we're generating
                                        varGlobal = New CodeMemberField("Variant'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead.", strVar)
                                        varGlobal.Attributes = MemberAttributes.Assembly
                                        mytype.Members.Add(varGlobal)
                                    End If

                                End If
                            Else
                                ' Split off the next bit
                                strStore = Regex.Split(declaration, "\bAs\b", RegexOptions.IgnoreCase)
                                ubound = strStore.GetUpperBound(0)
                                If ubound > 0 Then
                                    strVar = strStore(0)
                                    strType = strStore(1)
                                    ' take the keyword out by removing the front elements
                                    Do While (InStr(strVar, "Global", CompareMethod.Text) > 0)
                                        strVar = strVar.Remove(0, 6)
                                    Loop
                                    ' now convert the variable type to the .NET equivalent
                                    strType = ParseLine(strType)
                                Else
                                    strVar = declaration
                                End If

                                ' write to the class vars we're generating
                                varPrivConstant = New CodeMemberField(strType, strVar)
                                varPrivConstant.Attributes = MemberAttributes.Assembly
                                mytype.Members.Add(varPrivConstant)
                            End If

                        ElseIf declaration.Trim.StartsWith("'") Then
                            ' Comment lines become comments on the generated type, with their
                            ' leading apostrophes removed.
                            mytype.Comments.Add( _
                            New CodeCommentStatement(declaration.Trim.TrimStart("'")))

                        End If
                    End If

                Next lineCtr
            End If

            ' The same instance that was passed in is returned, now filled.
            Return mytype

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("CodeModuleDeclarationParser Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try


    End Function

#End Region

#Region " CodeModuleProcParser -- > for converting VBA Modules into VB.NET "

    ''' <summary>
    ''' Builds one CodeMemberMethod per procedure in the module. It reads the name, the return type
    ''' and the parameters from the header line, then converts each body line. Returns Nothing when
    ''' the module has no procedures or a step throws.
    ''' </summary>
    Private Function CodeModuleProcParser(ByVal mytype As System.CodeDom.CodeTypeDeclaration, _
                ByVal ModName As String) As CodeDom.CodeTypeDeclaration

        Try


#Region " Variables "
            Dim strProcList As String
            Dim blnHeader As Boolean = False
            Dim blnChild As Boolean = False
            Dim intScope As Integer
            Dim intLineCount As Integer
            Dim lineidx As Integer
            Dim FunctionName As String
            Dim strType As String
            Dim myPropDec As System.CodeDom.CodeMemberMethod
            Dim parameter As String
            Dim intcount As Integer
            Dim arrParams As System.Array
            Dim strVarArray As String
            Dim strTypeArray As String
            Dim aryVarArray As System.Array
            Dim countArray As Integer
#End Region

            ' get total lines of code in the module
            ' if the get doesn't work then it pulls an
            ' arbitrary number as a back up
            Try
                intLineCount = myAccessApp.Modules(ModName).CountOfLines
            Catch ex As Exception
                intLineCount = 1000
            End Try

            Try
                intScope = myAccessApp.Modules(ModName).CountOfDeclarationLines
            Catch ex As Exception
                intScope = 200
            End Try

            ' cycle through each line of the module
            ' and collect the procedure names
            For lineidx = 1 To myAccessApp.Modules(ModName).CountOfLines
                ' This pass only collects procedure names. Once a name is recorded, lineidx moves
                ' to the procedure's last line, so Next lands on the first line of the next one.
                ' The loop bound is read once, when the loop starts.
                If Not myAccessApp.Modules(ModName). _
                                        ProcOfLine(lineidx, Nothing) Is Nothing Then
                    FunctionName = myAccessApp.Modules(ModName). _
                                        ProcOfLine(lineidx, Nothing)

                    ' Names already seen are found by a text search for the whole name in the
                    ' comma list, so the check ignores case.
                    If InStr("," & strProcList, "," & FunctionName & ",", CompareMethod.Text) = 0 Then
                        strProcList = strProcList & FunctionName & ","
                        ' This uses the number of lines in the last procedure
                        ' coz the FindNextFunction doesn't
                        lineidx += myAccessApp.Modules(ModName). _
                                        ProcCountLines(FunctionName, Nothing) - 1
                    End If

                End If
            Next lineidx

            ' A module with only declarations stops here, leaving the type as the declarations
            ' parser left it.
            If strProcList = "" Then Exit Function

            ' Take the hanging , off the end
            ' Put the list into an array so it can be handled more easily
            strProcList = strProcList.TrimEnd(",")
            ' The trailing comma is trimmed first so that Split yields no empty last name.
            Dim strArrProcs() As String = strProcList.Split(",")

            ' Pass each array element to the parser to deal with header
            ' and store to memory
            For arrayctr As Integer = 0 To strArrProcs.GetUpperBound(0)

                ' Get the sub/function header if we're starting at the top
                ' give it time to run
                Application.DoEvents()
                blnHeader = False
                FunctionName = strArrProcs(arrayctr)
                ' ProcBodyLine points at the Sub/Function line itself, so comment lines above the
                ' procedure are not read as the header.
                intcount = myAccessApp.Modules(ModName). _
                    ProcBodyLine(FunctionName, Nothing)

                myPropDec = New CodeDom.CodeMemberMethod
                myPropDec.Name = FunctionName

                ' Use the line count from the ProcBodyLine to get the
                ' sub or function header line
                ' set the line to a variable
                parameter = myAccessApp.Modules(ModName).Lines(intcount, 1)

                ' The return type is whatever text follows ") As" on the header. For example,
                ' "Function Total(a As Long) As Double" gives " Double".
                If InStr(parameter, ") As ", CompareMethod.Text) > 0 Then
                    strType = Mid(parameter, InStr(parameter, ") As ", CompareMethod.Text) + 4, Len(parameter))
                    If Not strType = "" Then
                        myPropDec.ReturnType = New CodeDom.CodeTypeReference(strType)
                    End If

                ElseIf InStr(parameter, "Function", CompareMethod.Text) > 0 Then
                    ' A Function with no As clause returns Object. A Sub keeps the default void
                    ' return type.
                    myPropDec.ReturnType = New CodeDom.CodeTypeReference(GetType(Object))
                End If

                Dim varName As String = String.Empty

                If parameter.TrimEnd.EndsWith("_") Then
                    ' Continued header lines are joined with their underscores removed until a
                    ' line does not end in "_". For example, "Sub A(x As Long, _" plus "y As Long)" gives
                    ' "Sub A(x As Long,y As Long)".
                    varName = varName & parameter.TrimEnd("_")
                    varName = varName.Trim
                    Do
                        intcount = intcount + 1
                        parameter = myAccessApp.Modules(ModName).Lines(intcount, 1)
                        varName = varName & parameter.Replace("_", "").Trim
                    Loop While myAccessApp.Modules(ModName).Lines(intcount, 1).TrimEnd.EndsWith("_")
                    parameter = varName
                End If

                ' The parameter list is the text between the first "(" and the first ")". For
                ' example, "Sub A(x As Long,y As Long)" gives "x As Long,y As Long", and "Sub A()"
                ' gives "".
                varName = Mid(parameter, InStr(parameter, "(", CompareMethod.Text) + 1, _
                              InStr(parameter, ")", CompareMethod.Text) - InStr(parameter, "(", CompareMethod.Text) - 1)

                ' now deal with the parameter list. Split it up into its
                ' individual elements

                ' Parameter list - split up each of the parameters into its
                ' elements so that it can be added to the MCodeMemberField with
                ' the AddParam as the Replace only works on one at a time.
                ' They are split up into their various elements and added in a
                ' loop until there are none left.
                If InStr(varName, " As ", CompareMethod.Text) > 0 Then

                    ' Parts without " As " are skipped once any part has a type.
                    arrParams = varName.Split(",")
                    countArray = arrParams.GetUpperBound(0)


                    For lineidx = 0 To countArray

                        strVarArray = arrParams(lineidx)

                        If InStr(strVarArray, " As ", CompareMethod.Text) > 0 Then

                            ' InStr is 1-based and Substring is 0-based. For "x As Long", InStr is
                            ' 2, so the type is Substring(5, 4) = "Long" and the name below is
                            ' Substring(0, 1) = "x".
                            strTypeArray = strVarArray.Substring(InStr(strVarArray, " As ", _
                                           CompareMethod.Text) + 3, _
                                           Len(strVarArray) - InStr(strVarArray, " As ", CompareMethod.Text) - 3)

                            strVarArray = strVarArray.Substring(0, InStr(strVarArray, " As ", CompareMethod.Text) - 1)
                            strVarArray = Regex.Replace(strVarArray, "^\s*((ByVal|ByRef|Optional)\s+)*", "", RegexOptions.IgnoreCase)

                            ' Common VBA type names map to framework types. Any other text is
                            ' passed through as a type name.
                            Select Case strTypeArray
                                Case "String"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(String)), strVarArray))
                                Case "Integer"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(Integer)), strVarArray))
                                Case "Long"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(Long)), strVarArray))
                                Case "Boolean"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(Boolean)), strVarArray))
                                Case "Double"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(Double)), strVarArray))
                                Case "Object"
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(GetType(Object)), strVarArray))
                                Case Else
                                    myPropDec.Parameters.Add( _
                                        New CodeParameterDeclarationExpression( _
                                             New CodeDom.CodeTypeReference(strTypeArray), strVarArray))
                            End Select

                        End If

                    Next
                ElseIf varName.Trim <> "" Then
                    ' A list with no types makes every parameter Object.
                    aryVarArray = varName.Split(",")
                    countArray = aryVarArray.GetUpperBound(0)
                    For lineidx = 0 To countArray
                        strVarArray = aryVarArray(lineidx)
                        strVarArray = Regex.Replace(strVarArray, "^\s*((ByVal|ByRef|Optional)\s+)*", "", RegexOptions.IgnoreCase)
                        myPropDec.Parameters.Add( _
                                    New CodeParameterDeclarationExpression( _
                                         New CodeDom.CodeTypeReference(GetType(Object)), strVarArray))
                    Next
                End If

                'Did we get the scope of the procedure here?
                If InStr(parameter, "Private ", CompareMethod.Text) > 0 Then
                    ' "Private " anywhere in the header makes the method Private. Every other
                    ' procedure becomes Friend.
                    myPropDec.Attributes = MemberAttributes.Private
                Else
                    myPropDec.Attributes = MemberAttributes.Assembly
                End If

                ' Go through it and write the declarations to the class file
                ' first get the linecount so the loop can work through each
                ' line of the sub/function

                ' get the next line and start the bodyparse
                For lineidx = intcount + 1 To myAccessApp.Modules(ModName). _
                    ProcCountLines(FunctionName, Nothing) + myAccessApp.Modules(ModName).ProcStartLine(FunctionName, Nothing) - 2

                    parameter = myAccessApp.Modules(ModName). _
                        Lines(lineidx, 1).ToString
                    parameter = ParseLine(parameter)
                    parameter = ParseDecLines(parameter)

                    ' put DAO converter in here as an option
                    If chkDAO = True Then
                        ' The start line and line count are passed so that DAOConvert can look
                        ' beyond the current line.
                        parameter = DAOConvert(parameter, lineidx, FunctionName, _
                                    myAccessApp.Modules(ModName). _
                                    ProcCountLines(FunctionName, Nothing) - 2, _
                                    myAccessApp.Modules(ModName). _
                                    ProcStartLine(FunctionName, Nothing), _
                                    myAccessApp, ModName)
                    End If

                    Dim newline As CodeDom.CodeSnippetStatement
                    ' Each converted line is emitted verbatim as a snippet. CodeDOM does not check
                    ' it.
                    newline = New CodeDom.CodeSnippetStatement(parameter)

                    myPropDec.Statements.Add(newline)
                    prgForm.Increment(1)

                Next lineidx

                ' Methods are added in the order their names were collected, after any fields from
                ' the declarations parser.
                mytype.Members.Add(myPropDec)
            Next

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("CodeModuleProcParser Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try

    End Function

#End Region

#Region " Translate_Forms -> Translates Forms "

    ''' <summary>
    ''' Converts each selected form by opening it in design view in a fresh Access instance. The
    ''' database is closed after every form.
    ''' </summary>
    Private Sub Translate_Forms()
        Dim i As Integer
        Dim j As Integer

        Try

            Me.Cursor = Cursors.WaitCursor

            ' no forms selected so return
            If lbForms.SelectedItems.Count = 0 Then Exit Sub
            ' loop selected forms in listbox
            j = lbForms.SelectedItems.Count

            For i = 0 To j - 1

                Application.DoEvents()

                myAccessApp = New Access.Application
                myAccessApp.OpenCurrentDatabase(dlgFind.FileName)
                myAccessApp.Visible = False

                ' form name
                frmName = lbForms.SelectedItems(i)
                ' A Nothing name below ends the whole loop rather than skipping the one item.
                sBar.Text = "Converting " & frmName

                ' open form
                If frmName Is Nothing Then myAccessApp.Quit() : Exit Sub
                ' make sure it loaded correctly
                If Not frmName = "" And Not frmName Is Nothing Then

                    ' if it doesn't load correctly the try/catch will
                    ' pick it up
                    myAccessApp.DoCmd.OpenForm(frmName, Access.AcFormView.acDesign)
                    myAccessApp.Visible = False

                    Me.Refresh()

                    ' ftbConvert carries the flat text box option into form generation.
                    Main.GenerateForm(frmName, myAccessApp, ftbConvert, txtPath.Text)

                    prgMain.Increment(1)

                End If        ' End If frmName is Nothing

                ' close database
                myAccessApp.Application.CloseCurrentDatabase()
                ' close application
                myAccessApp.Quit()
                myAccessApp = Nothing

            Next i


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Translate_Forms Error - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
        End Try


    End Sub

#End Region

#Region " frmMain_Closing -- > exit the program "

    ''' <summary>
    ''' Fades the window out in steps of 0.1 from 1.0 until the value drops below zero. It runs on
    ''' the UI thread before closing.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim sngOpacity As Double
        sngOpacity = 1.0
        Do
            ' do the form fade sequence
            Me.Refresh()
            Me.Opacity = sngOpacity
            sngOpacity = (sngOpacity - 0.1)
        Loop Until sngOpacity < 0
    End Sub

#End Region

#Region " MenuItems --> Menu Options and Clicks "
    ' calls the btrans_Click event as though it were a menu action
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        btrans_Click(sender, e)
    End Sub

    ' generate files as though the menu had been clicked
    Private Sub lbForms_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbForms.DoubleClick
        btrans_Click(sender, e)
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' End stops the process right after Close, including any remaining form events.
        Me.Close()
        End

    End Sub

    ' convert textboxes to flat style
    Private Sub mnConvertTB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnConvertTB.Click
        mnConvertTB.Checked = Not (mnConvertTB.Checked)
        ftbConvert = mnConvertTB.Checked
    End Sub

    ' convert DAO code or leave it.
    Private Sub mnDAO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnDAO.Click
        ' The DAL option is only available while DAO conversion is on, and turning DAO off
        ' unchecks it. ADOMode follows the DAL tick.
        mnDAO.Checked = Not (mnDAO.Checked)
        modConversionEngine.chkDAO = mnDAO.Checked

        MnDAL.Enabled = mnDAO.Checked
        If mnDAO.Checked = False Then MnDAL.Checked = False
        modConversionEngine.ADOMode = Not (MnDAL.Checked)

    End Sub

    ' set output path
    Private Sub bOutPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOutPath.Click
        Try
            dlgFindFolder.SelectedPath = txtPath.Text
            dlgFindFolder.ShowDialog()
            txtPath.Text = dlgFindFolder.SelectedPath

            ' Output file names are appended directly, so the path must end in "\".
            If Microsoft.VisualBasic.Right(txtPath.Text, 1) <> "\" Then txtPath.Text &= "\"
            outpath = dlgFindFolder.SelectedPath
        Catch ex As Exception
            MsgBox("bOutPath_Click error - " & ex.Message)
        End Try
    End Sub

    Private Sub lbModules_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbModules.SelectedIndexChanged

    End Sub

    ' generate modules as though menu had been clicked
    Private Sub lbModules_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbModules.DoubleClick
        btrans_Click(sender, e)
    End Sub

#End Region

    ' clear selected forms/modules
    Private Sub bClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bClear.Click
        lbForms.ClearSelected()
        lbModules.ClearSelected()
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim objfrmAbout As New frmAbout
        'Displays the About form modally so the user cannot continue until it is closed
        objfrmAbout.ShowDialog()
        ' The unlock state is read again once the About dialog closes, so the title reflects any
        ' registry change made meanwhile.
        Check_Unlock()
    End Sub

    Private Sub bAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAll.Click
        Dim i As Long
        ' In SelectionMode.One, each SetSelected replaces the previous one, so only the last item
        ' stays selected.
        For i = 0 To lbForms.Items.Count - 1
            lbForms.SetSelected(i, True)
        Next i

        For i = 0 To lbModules.Items.Count - 1
            lbModules.SetSelected(i, True)
        Next
    End Sub

#Region " lbForms_SelectedIndexChanged --> Check that the Application has been Unlocked "
    Private Sub lbForms_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbForms.SelectedIndexChanged
        If Main.AppUnlocked = True Then
        End If
    End Sub

#End Region

    Private Sub lbForms_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbForms.Click
        If Main.AppUnlocked Then

        End If
    End Sub

    ''' <summary>
    ''' Stores a value set by the caller. This form does not read it.
    ''' </summary>
    Public Overridable Property propOpenArgs() As Object
        Get
            Return Me.OpenArgs
        End Get
        Set(ByVal Value As Object)
            Me.OpenArgs = Value
        End Set
    End Property

    Private Sub MnDAL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnDAL.Click
        ' A checked DAL option means ADOMode is False.
        MnDAL.Checked = Not (MnDAL.Checked)

        ' this option can be set so that the True value will convert
        ' DAO to the generic DAL module ... false will convert
        ' to normal ADO.NET code.
        modConversionEngine.ADOMode = Not (MnDAL.Checked)
    End Sub

    Private Sub MnInitStrings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnInitStrings.Click
        MnInitStrings.Checked = Not (MnInitStrings.Checked)
        modConversionEngine.InitStrings = MnInitStrings.Checked

    End Sub

#End Region

End Class


End Namespace
