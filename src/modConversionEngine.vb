' Converts Access VBA source text into VB.NET text one line at a time, using string searches and
' replacements rather than a parser. Declaration lines feed ISRecordset, which records recordset
' and database variable names in the shared RSList and DBList, so those lists must be filled
' before UpdateRecordsetRefs and UpdateDataBaseRefs can match later lines; nothing in this module
' clears them. ParseLine applies control default-property, field, Execute, color and keyword
' rewrites, while ParseDecLines reshapes declarations. DAOConvert turns DAO recordset code into
' DataSet and DataRow code, keeping per-procedure state in Static locals and reading ahead through
' the Access module, so it expects a procedure's lines in ascending order. CodeCleanup then
' post-processes a written ".tmp" file into a ".vb" file.
Option Compare Text
Imports System.IO
Namespace Evolution
Module modConversionEngine
#Region "Global Variables"

    ''' <summary>
    ''' Only the value 1 is tested, in ParseLine, where it enables turning Me.RecordSource
    ''' assignments into code that loads a DataSet and binds it to MyGrid.
    ''' </summary>
    Public formtype As Integer
    ' Holds the Form Name - used to Find the Evolution Entries in Access Module vars VB Entires 
    Public frmName As String


    ''' <summary>
    ''' Holds recordset variable names as ISRecordset leaves them, with Dim, Const, Public and
    ''' Private removed; UpdateRecordsetRefs walks it to rewrite name!field references. Each
    ''' declaration line seen adds an entry, so a line passed through both ParseDecLines and
    ''' ParseLine is added twice.
    ''' </summary>
    Public RSList As New ArrayList
    ''' <summary>
    ''' Holds database variable names from "As Database" declarations; UpdateDataBaseRefs turns
    ''' "&lt;name&gt;.Execute " calls into ExecuteNonQuery, and returns lines untouched while this
    ''' list is empty.
    ''' </summary>
    Public DBList As New ArrayList
    ''' <summary>
    ''' Entries are "name,code" strings; SetControlProperties splits each on a comma and picks a
    ''' rewrite from the code, which it compares with 100, 105, 109 and 111. This module only reads
    ''' the list.
    ''' </summary>
    Public CtrlList As New ArrayList

    ''' <summary>
    ''' When False, ParseLine rewrites recordset field references through UpdateRecordsetRefs, which
    ''' then appends .Value, and qualifies Database, Recordset, Workspace, TableDef and Connection
    ''' types with "DAO.".
    ''' </summary>
    Public chkDAO As Boolean = True
    ''' <summary>
    ''' Chooses the code DAOConvert emits: True gives SqlConnection, SqlDataAdapter and
    ''' SqlCommandBuilder code per recordset; False gives calls to GetDataSet and UpdateTable.
    ''' </summary>
    Public ADOMode As Boolean = False
    ''' <summary>
    ''' When True, CodeCleanup gives every uninitialized "As String" declaration outside Sub and
    ''' Function lines an "= String.Empty" initializer.
    ''' </summary>
    Public InitStrings As Boolean = False
    Public Const EVersion As String = "1.2"
    Public Const AVersion As String = "2000"
#End Region


    ''' <summary>
    ''' The name is everything before " As Recordset" or " As Database" (case ignored), trimmed,
    ''' with leading Dim keywords and any Dim, Const, Public or Private text removed; those Replace
    ''' calls match case exactly. Example: "  Private rsCust As Recordset" gives "Private rsCust",
    ''' then "rsCust". Both tests run, so one line can add to both lists, and a multi-name line such
    ''' as "Dim a, b As Recordset" stores "a, b" as one entry.
    ''' </summary>
    Sub ISRecordset(ByVal linestr As String)
        ' Adds Recordset and Database Variable names to storage variables
        Dim s As String
        If InStr(linestr, " As Recordset", CompareMethod.Text) > 0 Then
            ' create sub string for " As Recordset"
            s = Mid(linestr, 1, InStr(linestr, " As Recordset", CompareMethod.Text) - 1)
            s = s.Trim
            s = RemoveTypeDec(s, "Dim")
            s = s.Replace("Dim ", "")
            s = s.Replace("Const ", "")
            s = s.Replace("Public ", "")
            s = s.Replace("Private ", "")
            RSList.Add(s)
        End If
        If InStr(linestr, " As Database", CompareMethod.Text) > 0 Then
            ' create sub string for " As Database"
            s = Mid(linestr, 1, InStr(linestr, " As Database", CompareMethod.Text) - 1)
            s = s.Trim
            s = RemoveTypeDec(s, "Dim")
            s = s.Replace("Dim ", "")
            s = s.Replace("Const ", "")
            s = s.Replace("Public ", "")
            s = s.Replace("Private ", "")
            DBList.Add(s)
        End If


    End Sub
    ''' <summary>
    ''' The type text goes into the regular expression unescaped, so it must hold no pattern
    ''' characters. The fixed count of four removed characters equals "Dim" plus one space, the only
    ''' type passed here; TrimStart comes first because the pattern allows leading blanks. Looping
    ''' removes repeated keywords, so "Dim Dim x" ends as "x".
    ''' </summary>
    Private Function RemoveTypeDec(ByVal line As String, ByVal type As String) As String
        ' Drops type and the one space after it while the text starts with them, as in "Dim ".
        Do While Regex.IsMatch(line, "^\s*" & type & "\s", RegexOptions.IgnoreCase)
            line = line.TrimStart.Remove(0, 4)
        Loop
        Return line

    End Function


    Public Function ADOConvert(ByVal theline As String, ByVal lineno As Integer, ByVal procname As String, _
                                ByVal LineCount As Integer, ByVal procstartline As Integer, _
                                ByVal MyAccessApp As Microsoft.Office.Interop.Access.Application, _
                                ByVal frmName As String) As String
    End Function

    ''' <summary>
    ''' Returns the text to put in place of one line of a procedure, which may be empty or span
    ''' several lines. An OpenRecordset line registers its variable and, by reading the following
    ''' module lines, picks a mode (edit, addnew, reader or readonly) and becomes DataSet setup
    ''' code. Every line is then checked against all registered variables to rewrite field access,
    ''' RecordCount, AddNew and While Not EOF loops, drop MoveNext, MoveFirst, Edit and Close, and
    ''' emit closing code at Update, Close or "= Nothing". The frmName parameter hides the module
    ''' field of that name. On any exception a message box appears and the function returns Nothing.
    ''' </summary>
    Public Function DAOConvert(ByVal theline As String, ByVal lineno As Integer, ByVal procname As String, _
                                ByVal LineCount As Integer, ByVal procstartline As Integer, _
                                ByVal MyAccessApp As Microsoft.Office.Interop.Access.Application, _
                                ByVal frmName As String) As String

        ' These Static locals keep their values from call to call, so state built while converting
        ' one line is seen by the lines after it. They are reset when a procedure's conversion
        ' starts, that is when procname or frmName changes or lineno does not move forward.
        ' WhileFlag is not reset even then.
        Static WhileFlag As Boolean
        ' Parallel to TObjectList: ModeArray(i) is False while the variable at position i has an
        ' open mode and is set True once its closing code has been emitted, so a later Update on
        ' it goes to the ElseIf branch instead.
        Static ModeArray(100) As Boolean
        ' Entries are "name," when first registered and "name,mode" once the look-ahead has chosen
        ' a mode; the text after the comma is what the closing Select Case reads.
        Static TObjectList As New ArrayList
        Static TActionList As New ArrayList
        Dim Counter As Integer
        Dim Switch As Boolean
        Dim traceline As String = String.Empty
        Static TActionVar As String = String.Empty
        Dim EventLine As String = String.Empty
        Dim ObjectArray As Array
        Dim objectstr As String = String.Empty
        Dim ObjectVariable As String = String.Empty
        Dim thename As String = String.Empty
        Static ProcNameVar As String = String.Empty
        Static FrmNameVar As String = String.Empty
        ' Stores the previous call's lineno; a lineno that does not move past it tells the reset
        ' test that a procedure is being converted again from its start.
        Static LineNoVar As Integer
        Dim incount As Integer
        Dim i As Integer
        Dim Startchr As Integer
        Dim Endchr As Integer
        Dim strafter As String
        ' Being a plain local, it starts False on every call; set True as soon as the look-ahead
        ' chooses a mode, it ends the scan loop and keeps the later branches from choosing a
        ' second mode for the same line.
        Dim readonlyflag As Boolean
        ' Set when any scanned line mentions dbOpenForwardOnly; it turns the final read branch
        ' into "reader" mode instead of "readonly".
        Dim addreadflag As Boolean
        Dim altvalue As String
        Try

            ' This overall procedure is the main loop in the conversion .
            ' theline = the line of code to be converted, lineno = the current line number,
            ' procname = the procedure name , linecount = the total number of lines of code
            ' in the procedure, the procedure start line number, the MyAccessApp which is
            ' the Access App that allows the parsecode to access and manipulate Access 
            ' functions and objects, and the form name of the Access Form to be converted.

            If ProcNameVar <> procname Or FrmNameVar <> frmName Or lineno <= LineNoVar Then
                TActionVar = ""
                readonlyflag = False
                ProcNameVar = procname
                FrmNameVar = frmName
                TObjectList.Clear()
                Array.Clear(ModeArray, 0, 100)
            End If
            LineNoVar = lineno
            ' traceline is the working copy that every rewrite below reads and replaces; its final
            ' value is the function result.
            traceline = theline

            ' Any line containing "openrecordset", case ignored, counts as an opening line,
            ' including one where the word sits in a comment or string.
            If InStr(traceline.ToLower, "openrecordset", CompareMethod.Text) > 0 Then
                TActionVar = ""
                ' May have multiple Recordsets Declared for each table if Dynaset, 
                ' Snapshot or Table dims used. These multiple recordsets actually access 
                ' the same datasets (tables). The table name can be found by searching for
                ' "Set" and then the name referenced to ObjectVariable

                If InStr(traceline.ToLower, "set", CompareMethod.Text) > 0 And _
                        InStr(traceline.ToLower, "set", CompareMethod.Text) < _
                        InStr(traceline, "=", CompareMethod.Text) Then

                    ' Takes the text between the first "set" and the first "=" as the variable
                    ' name. Example: "    Set rsCust = db.OpenRecordset(...)" has "set" at 5 and
                    ' "=" at 16, so Mid starts at 9 with length 16 - 1 - 9 = 6, giving "rsCust".
                    ObjectVariable = Trim(Mid(traceline, _
                    InStr(traceline.ToLower, _
                    "set", CompareMethod.Text) + 4, _
                    InStr(traceline, "=", CompareMethod.Text) - 1 - _
                    (InStr(traceline.ToLower, _
                    "set", CompareMethod.Text) + 4)))

                Else

                    ' With no "set" before "=", the name is all text before the first "="; a line
                    ' with no "=" gives Mid a length of -1, which throws and ends in the Catch at
                    ' the bottom.
                    ObjectVariable = Trim(Mid(traceline, 1, InStr(traceline, "=", CompareMethod.Text) - 1))

                End If

                ' Switch stays True only when no entry already contains "name,"; True makes the
                ' generated code declare its variables with Dim, False makes it assign the ones
                ' declared by an earlier OpenRecordset of the same variable in this procedure.
                ObjectArray = TObjectList.ToArray
                Switch = True
                For Counter = 0 To ObjectArray.GetUpperBound(0)
                    If InStr(ObjectArray(Counter), _
                                ObjectVariable & ",", CompareMethod.Text) > 0 Then
                        Switch = False
                    End If
                Next

                If Switch = True Then
                    TObjectList.Add(ObjectVariable & ",")
                End If
                incount = lineno + 1
                Do Until readonlyflag = True Or incount > lineno + LineCount
                    ' Search code lines for object declarations and DB object references ie oDB etc.
                    Try
                        ' Reads one line from the Modules entry of that name and, when that
                        ' throws, from the form's own module.
                        EventLine = MyAccessApp.Modules(frmName).Lines(incount, 1).ToString
                    Catch
                        EventLine = MyAccessApp.Forms(frmName).Module.Lines(incount, 1).ToString
                    End Try

                    If InStr(EventLine.ToLower, "dbopenforwardonly", CompareMethod.Text) > 0 Then
                        addreadflag = True
                    End If
                    ' Runs only when more than one character separates the last quote from the
                    ' last ")", that is when options follow a quoted source. dbOptimisticValue and
                    ' dbOptimisticBatch go before dbOptimistic so they are removed whole. Example:
                    ' Set rs = db.OpenRecordset("T", dbOpenSnapshot) loses the constant, keeps the
                    ' text before the closing quote and, from the quote on, drops commas, giving
                    ' Set rs = db.OpenRecordset("T" ). Later passes of the loop leave that result
                    ' as it is.
                    If traceline.LastIndexOf(")") - traceline.LastIndexOf(Chr(34)) > 1 Then
                        traceline = traceline.Replace("dbOpenTable", "")
                        traceline = traceline.Replace("dbOpenDynamic", "")
                        traceline = traceline.Replace("dbOpenDynaset", "")
                        traceline = traceline.Replace("dbOpenSnapshot", "")
                        traceline = traceline.Replace("dbAppendOnly", "")
                        traceline = traceline.Replace("dbSQLPassThrough", "")
                        traceline = traceline.Replace("dbSeeChanges", "")
                        traceline = traceline.Replace("dbDenyWrite", "")
                        traceline = traceline.Replace("dbForwardOnly", "")
                        traceline = traceline.Replace("dbReadOnly", "")
                        traceline = traceline.Replace("dbRunAsync", "")
                        traceline = traceline.Replace("dbExecDirect", "")
                        traceline = traceline.Replace("dbInconsistent", "")
                        traceline = traceline.Replace("dbConsistent", "")
                        traceline = traceline.Replace("dbReadOnly", "")
                        traceline = traceline.Replace("dbPessimistic", "")
                        traceline = traceline.Replace("dbOptimisticValue", "")
                        traceline = traceline.Replace("dbOptimisticBatch", "")
                        traceline = traceline.Replace("dbOptimistic", "")
                        Endchr = traceline.LastIndexOf(Chr(34))
                        ' Endchr is 0-based from LastIndexOf while Mid is 1-based, so
                        ' Mid(traceline, 1, Endchr) stops just before the closing quote and the
                        ' next Mid starts on it. With no quote at all every comma goes, so
                        ' OpenRecordset(strSQL, dbOpenDynaset) becomes OpenRecordset(strSQL ).
                        If Endchr > 0 Then
                            Startchr = traceline.LastIndexOf(")")
                            thename = Microsoft.VisualBasic.Mid(traceline, 1, Endchr)
                            strafter = Microsoft.VisualBasic.Mid(traceline, Endchr + 1, Startchr)
                            strafter = strafter.Replace(
                                        ",", "")
                            traceline = thename & strafter
                        Else
                            traceline = traceline.Replace(
                                        ",", "")
                        End If
                    End If
                    ' A scanned line containing "name.edit", case ignored, puts the variable in
                    ' edit mode. The exact "name," entry is updated when present; otherwise the
                    ' loop rewrites any entry containing "name,", which covers an entry already
                    ' holding another mode.
                    If InStr(EventLine.ToLower, ObjectVariable.ToLower & ".edit", _
                                        CompareMethod.Text) > 0 Then
                        If TObjectList.IndexOf(ObjectVariable & ",") >= 0 Then
                            TObjectList.Item(TObjectList.IndexOf(ObjectVariable & ",")) = _
                                ObjectVariable & ",edit"
                        Else
                            ObjectArray = TObjectList.ToArray
                            For Counter = 0 To ObjectArray.GetUpperBound(0)
                                If InStr(ObjectArray(Counter), _
                                            ObjectVariable & ",", CompareMethod.Text) > 0 Then
                                    TObjectList.Item(Counter) = ObjectVariable & ",edit"
                                End If
                            Next
                        End If
                        TActionVar = "edit"
                        ' The position of the "name,edit" entry indexes ModeArray, marking the
                        ' mode open until an Update, Close or "= Nothing" line concludes it.
                        ModeArray(TObjectList.IndexOf(ObjectVariable & ",edit")) = False
                        readonlyflag = True

                        ' thename becomes the argument text from the first "(" through the last
                        ' ")", brackets included, because IndexOf is 0-based and Mid 1-based; the
                        ' templates splice it directly after SqlDataAdapter or GetDataSet.
                        If (InStr(traceline, ")", CompareMethod.Text) > 0) Then
                            thename = Mid(traceline, traceline.IndexOf("(") + 1, traceline.LastIndexOf(")") + 1 - _
                                    (traceline.IndexOf("(") + 1))
                        End If
                        ' Every generated variable name is a fixed prefix joined to the recordset
                        ' name, so rsCust yields myConnrsCust, myAdapterrsCust, myDSrsCust and
                        ' myDRrsCust; the closing code and field rewrites further down build the
                        ' same names and must keep the same prefixes. The ADO edit templates also
                        ' load the first row into myDR. The connection string is read from the
                        ' "SqlConnectionString" application setting.
                        If Switch = True Then

                            If ADOMode = True Then
                                traceline = "		Dim myConn" & ObjectVariable & " as SqlConnection" & vbCrLf
                                traceline &= "		myConn" & ObjectVariable & _
                                    " = New SqlConnection(ConfigurationSettings.Appsettings(""SqlConnectionString""))" & vbCrLf
                                traceline &= "		Dim myAdapter" & ObjectVariable & " As New SqlDataAdapter" & thename & ",myConn" & _
                                    ObjectVariable & ")" & vbCrLf
                                traceline &= "		Dim myCom" & ObjectVariable & " As New SqlCommandBuilder(MyAdapter" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & _
                                              ".UpdateCommand = MyCom" & ObjectVariable & ".GetUpdateCommand()" & vbCrLf
                                traceline &= "		myConn" & ObjectVariable & _
                                               ".Open" & vbCrLf
                                traceline &= "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & ".Fill(myDS" & ObjectVariable & ", ""myDS" & ObjectVariable & """)" & vbCrLf
                                traceline &= "		myDR" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0).Rows(0)" & vbCrLf
                            Else
                                traceline = "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")"
                            End If
                        Else ' If Switch = True

                            ' Without Switch the variables already exist from an earlier opening
                            ' of the same recordset in this procedure, so they are assigned rather
                            ' than declared.
                            If ADOMode = True Then

                                traceline = " myAdapter" & ObjectVariable & " = New SqlDataAdapter" & thename & ",myConn" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		 myCom" & ObjectVariable & " = New SqlCommandBuilder(MyAdapter" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & _
                                                              ".UpdateCommand = MyCom" & ObjectVariable & ".GetUpdateCommand()" & vbCrLf
                                traceline &= "		myConn" & ObjectVariable & _
                                                               ".Open" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & ".Fill(myDS" & ObjectVariable & ", ""myds" & _
                                                          ObjectVariable & """)" & vbCrLf
                                traceline &= "		myDR" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0).Rows(0)" & vbCrLf
                            Else

                                traceline = "		myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")"
                            End If

                        End If
                    End If

                    ' AddNew is checked only if no edit was found. Its templates create myDT from
                    ' the first table and build an insert command instead of an update command,
                    ' and take no current row, because the later AddNew line is rewritten to
                    ' create one with NewRow.
                    If Not readonlyflag AndAlso InStr(EventLine.ToLower, ObjectVariable.ToLower & ".addnew", _
                        CompareMethod.Text) > 0 Then

                        If TObjectList.IndexOf(ObjectVariable & ",") >= 0 Then
                            TObjectList.Item(TObjectList.IndexOf(ObjectVariable & ",")) = _
                                ObjectVariable & ",addnew"
                        Else
                            ObjectArray = TObjectList.ToArray
                            For Counter = 0 To ObjectArray.GetUpperBound(0)
                                If InStr(ObjectArray(Counter), _
                                            ObjectVariable & ",", CompareMethod.Text) > 0 Then
                                    TObjectList.Item(Counter) = ObjectVariable & ",addnew"
                                End If
                            Next
                        End If

                        ModeArray(TObjectList.IndexOf(ObjectVariable & ",addnew")) = False

                        TActionVar = "addnew"
                        readonlyflag = True
                        thename = Mid(traceline, traceline.IndexOf("(") + 1, traceline.LastIndexOf(")") + 1 - _
                                (traceline.IndexOf("(") + 1))

                        If Switch = True Then
                            If ADOMode = True Then

                                traceline = "Dim myConn" & ObjectVariable & " as SqlConnection" & vbCrLf
                                traceline &= "		myConn" & ObjectVariable & _
                                   " = New SqlConnection(ConfigurationSettings.Appsettings(""SqlConnectionString""))" & vbCrLf
                                traceline &= "		Dim myAdapter" & ObjectVariable & " As New SqlDataAdapter" & thename & ",myConn" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		Dim myCom" & ObjectVariable & " As New SqlCommandBuilder(MyAdapter" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		myConn" & ObjectVariable & ".Open" & vbCrLf
                                traceline &= "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                traceline &= "		Dim myDT" & ObjectVariable & " as Datatable" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & _
                                               ".InsertCommand = MyCom" & ObjectVariable & _
                                               ".GetInsertCommand()" & vbCrLf
                                traceline &= "		MyAdapter" & ObjectVariable & ".Fill(myDS" & _
                                             ObjectVariable & ",""tab" & ObjectVariable & """)" & vbCrLf
                                traceline &= "		myDT" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0)" & vbCrLf
                            Else ' Standard VB
                                traceline = "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")" & vbCrLf
                                traceline &= "		Dim myDT" & ObjectVariable & " as Datatable" & vbCrLf
                                traceline &= "		myDT" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0)" & vbCrLf

                            End If
                        Else
                            If ADOMode = True Then
                                traceline = "myAdapter" & ObjectVariable & " = New SqlDataAdapter" & thename & ",myConn" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                traceline &= "		Dim myDT" & ObjectVariable & " as Datatable" & vbCrLf
                                traceline &= "		myCom" & ObjectVariable & " = New sqlCommandBuilder(MyAdapter" & ObjectVariable & ")" & vbCrLf
                                traceline &= "		myAdapter" & ObjectVariable & _
                                               ".InsertCommand = MyCom" & ObjectVariable & _
                                               ".GetInsertCommand()" & vbCrLf
                                traceline &= "		myAdapter" & ObjectVariable & ".Fill(myDS" & _
                                             ObjectVariable & ",""tab" & ObjectVariable & """)" & vbCrLf
                                traceline &= "		myDT" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0)" & vbCrLf

                            Else
                                traceline = "		myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")" & vbCrLf
                                traceline &= "		myDT" & ObjectVariable & " = myDS" & ObjectVariable & ".Tables(0)" & vbCrLf

                            End If
                        End If
                    End If

                    ' Unless an edit or addnew was found, this branch runs on field use or on the
                    ' last line of the scan range. A recordset with no edit, addnew or field use in
                    ' range still gets read-only code.
                    If Not readonlyflag AndAlso (InStr(EventLine.ToLower, (ObjectVariable & "!").ToLower, _
                      CompareMethod.Text) > 0 Or incount >= lineno + LineCount) Then
                        ' A forward-only recordset gets "reader" mode: only the list entry,
                        ' ModeArray and thename change here, so the opening line keeps its
                        ' stripped OpenRecordset text, and no Case in the closing Select handles
                        ' "reader".
                        If addreadflag = True Then
                            If TObjectList.IndexOf(ObjectVariable & ",") >= 0 Then
                                TObjectList.Item(TObjectList.IndexOf(ObjectVariable & ",")) = _
                                    ObjectVariable & ",reader"
                            Else
                                ObjectArray = TObjectList.ToArray
                                For Counter = 0 To ObjectArray.GetUpperBound(0)
                                    If InStr(ObjectArray(Counter), _
                                                ObjectVariable & ",", CompareMethod.Text) > 0 Then
                                        TObjectList.Item(Counter) = ObjectVariable & ",reader"
                                    End If
                                Next
                            End If
                            ModeArray(TObjectList.IndexOf(ObjectVariable & ",reader")) = False
                            TActionVar = "reader"
                            readonlyflag = True
                            thename = Mid(traceline, traceline.IndexOf("(") + 1, traceline.LastIndexOf(")") + 1 - _
                                (traceline.IndexOf("(") + 1))
                        Else
                            ' Read-only recordsets get a dataset fill with no command builder,
                            ' since nothing is written back; the first-time ADO template opens the
                            ' connection that the "readonly" closing code later closes.
                            If TObjectList.IndexOf(ObjectVariable & ",") >= 0 Then
                                TObjectList.Item(TObjectList.IndexOf(ObjectVariable & ",")) = _
                                            ObjectVariable & ",readonly"
                            Else
                                ObjectArray = TObjectList.ToArray
                                For Counter = 0 To ObjectArray.GetUpperBound(0)
                                    If InStr(ObjectArray(Counter), _
                                                ObjectVariable & ",", CompareMethod.Text) > 0 Then
                                        TObjectList.Item(Counter) = ObjectVariable & ",readonly"
                                    End If
                                Next
                            End If
                            ModeArray(TObjectList.IndexOf(ObjectVariable & ",readonly")) = False

                            TActionVar = "readonly"
                            readonlyflag = True

                            If (InStr(traceline, ")", CompareMethod.Text) > 0) Then
                                thename = Mid(traceline, traceline.IndexOf("(") + 1, traceline.LastIndexOf(")") + 1 - _
                                    (traceline.IndexOf("(") + 1))
                            Else
                                ' With no ")" the name runs from "(" to the end of the line; Mid
                                ' accepts a length past the end, so Len(traceline) - 1 simply
                                ' means the rest.
                                thename = Mid(traceline, traceline.IndexOf("(") + 1, Len(traceline) - 1)
                            End If

                            If Switch = True Then
                                If ADOMode = True Then
                                    traceline = "Dim myConn" & ObjectVariable & " as SqlConnection" & vbCrLf
                                    traceline &= "		myConn" & ObjectVariable & _
                                   " = New SqlConnection(ConfigurationSettings.Appsettings(""SqlConnectionString""))" & vbCrLf
                                    traceline &= "		Dim myAdapter" & ObjectVariable & " As New SqlDataAdapter" & thename & ",myConn" & ObjectVariable & ")" & vbCrLf
                                    traceline &= "		myConn" & ObjectVariable & _
                                                   ".Open" & vbCrLf
                                    traceline &= "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                    traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                    traceline &= "		MyAdapter" & ObjectVariable & ".Fill(myDS" & ObjectVariable & ", ""myDS" & ObjectVariable & """)" & vbCrLf
                                Else

                                    traceline = "		Dim myDS" & ObjectVariable & " as new Dataset()" & vbCrLf
                                    traceline &= "		Dim myDR" & ObjectVariable & " As DataRow" & vbCrLf
                                    traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")"
                                End If
                            Else
                                If ADOMode = True Then
                                    traceline = "myAdapter" & ObjectVariable & " = New SqlDataAdapter" & thename & ",myConn" & ObjectVariable & ")" & vbCrLf
                                    traceline &= "		 myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                    traceline &= "		MyAdapter" & ObjectVariable & ".Fill(myDS" & ObjectVariable & ", ""myDS" & ObjectVariable & """)" & vbCrLf
                                Else

                                    traceline = "		myDS" & ObjectVariable & " = new Dataset()" & vbCrLf
                                    traceline &= "		myDS" & ObjectVariable & " = GetDataSet" & thename & ",""myTable"")"
                                End If
                            End If

                        End If

                    End If
                    incount += 1
                Loop
            End If

            ' This runs after the OpenRecordset block, so declarations of recordsets and
            ' databases, and CurrentDb or DBEngine(0)(0) assignments, come back as empty lines.
            If InStr(traceline.ToLower, "= currentdb", _
                                        CompareMethod.Text) > 0 Or _
                        InStr(traceline.ToLower, "as recordset", CompareMethod.Text) > 0 Or _
                        InStr(traceline.ToLower, "as database", CompareMethod.Text) > 0 Or _
                        InStr(traceline.ToLower, "= dbengine(0)(0)", CompareMethod.Text) > 0 Then
                ' Remove Database and Recordset Dims (they will be created in another procedure)
                traceline = ""

            End If

            ' Check For update

            ObjectArray = TObjectList.ToArray
            ' Check Object List for Update or Close commands
            For Counter = 0 To ObjectArray.GetUpperBound(0)
                ' This loop runs on every line, not only opening lines, so field references, loops
                ' and closing statements are rewritten throughout the procedure for each
                ' registered variable. ObjectVariable is the text before the first comma and
                ' altvalue the text after it; for "rs,edit" the comma is at 3, giving "rs" and
                ' Mid(entry, 4, 5), which stops at the end as "edit". A freshly registered "rs,"
                ' gives an empty altvalue, which the closing test below rejects.
                ObjectVariable = Mid(ObjectArray(Counter), 1, InStr(ObjectArray(Counter), ",", CompareMethod.Text) - 1)

                ' Extract the ObjectVariable from the TableObject list if the table has a corresponding update or close command
                ' Update or close command found
                altvalue = Mid(ObjectArray(Counter), InStr(ObjectArray(Counter), ",", CompareMethod.Text) + 1, _
                                    Len(ObjectArray(Counter)) - InStr(ObjectArray(Counter), ",", CompareMethod.Text) + 1)
                ' Only the first "name!" on the line is handled per pass. Startchr is its 1-based
                ' position and i the first character of the field name; the characters from i up
                ' to Endchr, the position Main.findNextNonAlpha returns, become the quoted key of
                ' myDR<name>(...), and the text before Startchr stays in front.
                If InStr(traceline, ObjectVariable & "!", CompareMethod.Text) > 0 Then ' Appends DB Object record value
                    Startchr = InStr(traceline, ObjectVariable & "!", CompareMethod.Text)
                    i = Startchr + Len(ObjectVariable & "!")
                    Endchr = Main.findNextNonAlpha(traceline, InStr(traceline, ObjectVariable & "!", CompareMethod.Text) + Len(ObjectVariable & "!"))
                    thename = Mid(traceline, 1, Startchr - 1) & "myDR" & _
                        ObjectVariable & "(""" & (Mid(traceline, i, Endchr - i)) & """)"
                    ' The tail begins at Endchr itself, keeping the character that ended the field
                    ' name.
                    If Len(traceline) - Endchr > 0 Then
                        thename &= Microsoft.VisualBasic.Mid(traceline, Endchr, Len(traceline) - Endchr + 1)

                    Else
                        thename &= Microsoft.VisualBasic.Mid(traceline, Endchr, 0)
                    End If
                    ' Bodge for changes
                    If Main.countChars(thename, ")") < Main.countChars(thename, "(") AndAlso InStr(thename, "DataAdapter") = 0 Then
                        thename &= ")"
                    End If
                    traceline = thename

                ElseIf InStr(traceline, " " & ObjectVariable & "(", CompareMethod.Text) > 0 Or _
                    InStr(traceline, "(" & ObjectVariable & "(", CompareMethod.Text) > 0 Then
                    traceline = traceline.Replace(ObjectVariable & "(", "myDR" & ObjectVariable & "(")
                End If

                'change .recordcounts
                If InStr(traceline.ToLower, (ObjectVariable & ".recordcount").ToLower, _
                                          CompareMethod.Text) > 0 Then
                    ' The Replace works on the lowercased line, so the whole returned line is
                    ' lowercase apart from the inserted myDS text.
                    traceline = traceline.ToLower.Replace((ObjectVariable & ".recordcount").ToLower, _
                                            "myDS" & ObjectVariable & ".Tables(0).Rows.Count")
                End If

                ' if Recordset movenext then strip out - dont do any thing
                If InStr(traceline.ToLower, (ObjectVariable & ".movenext").ToLower, _
                                         CompareMethod.Text) > 0 Then
                    ' Navigation lines are emptied; rows are reached instead through myDR, which
                    ' the For Each that replaces a While Not EOF loop steps through.
                    traceline = ""
                End If
                ' if Recordset movefirst then strip out - dont do any thing
                If InStr(traceline.ToLower, (ObjectVariable & ".movefirst").ToLower, _
                                         CompareMethod.Text) > 0 Then
                    traceline = ""
                End If

                If InStr(traceline.ToLower, ObjectVariable.ToLower & ".update", _
                                                  CompareMethod.Text) > 0 And altvalue <> "" And _
                                                  ModeArray(Counter) = False And _
                                                  InStr(traceline.ToLower, "myadapter" & ObjectVariable.ToLower & ".update", _
                                                  CompareMethod.Text) = 0 Or _
                                                  (lineno > (procstartline + LineCount) And altvalue <> "" And ModeArray(Counter) = False) Or _
                                                  (InStr(traceline.ToLower, ObjectVariable.ToLower & ".close", CompareMethod.Text) > 0 And altvalue <> "" And ModeArray(Counter) = False) Or _
                                                  (InStr(traceline.ToLower, ObjectVariable.ToLower & " = nothing", CompareMethod.Text) > 0 And altvalue <> "" And ModeArray(Counter) = False) Then

                    ' Find first mode that has not been concluded with an update or close command

                    If InStr(traceline.ToLower, ObjectVariable.ToLower & ".update", _
                                                                          CompareMethod.Text) > 0 And _
                                                                          InStr(traceline.ToLower, "myadapter" & ObjectVariable.ToLower & ".update", _
                                                                          CompareMethod.Text) = 0 Or _
                                                                          InStr(traceline.ToLower, ObjectVariable.ToLower & ".close", CompareMethod.Text) > 0 Or _
                                                                          InStr(traceline.ToLower, ObjectVariable.ToLower & " = nothing", CompareMethod.Text) > 0 Then
                        ' The DAO .Update, .Close or "= Nothing" line itself is dropped, and the
                        ' closing code takes its place.
                        traceline = ""
                    End If
                    ' Values with no Case, such as "reader", leave traceline as set above and
                    ' ModeArray unchanged.
                    Select Case altvalue

                        ' Closing an edit writes the row back: in ADO mode through the adapter
                        ' whose command builder made its UpdateCommand, otherwise by EndEdit and
                        ' UpdateTable(False, ...); then the dataset is disposed. Setting
                        ' ModeArray(Counter) True marks the mode concluded, so later Close or "=
                        ' Nothing" lines fall through to the checks below that empty them.
                        Case "edit"
                            If ADOMode = True Then
                                traceline &= vbCrLf & "		myAdapter" & ObjectVariable & ".Update(myDS" & _
                                    ObjectVariable & ")" & vbCrLf & _
                                    "		myDS" & ObjectVariable & ".Acceptchanges" & vbCrLf & _
                                "		myDS" & ObjectVariable & ".Dispose" & vbCrLf & "		myAdapter" & ObjectVariable & ".Dispose" & vbCrLf & _
                                       "		myConn" & ObjectVariable & ".Close" & vbCrLf & "		myCom" & ObjectVariable & ".Dispose" & vbCrLf
                            Else
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".EndEdit" & vbCrLf & _
                                    "		UpdateTable(False , myDS" & ObjectVariable & ")" & vbCrLf & _
                                       "		myDS" & ObjectVariable & ".Dispose" & vbCrLf
                            End If
                            ModeArray(Counter) = True

                        ' An AddNew closes by ending the edit on the new row, adding it to myDT
                        ' and writing it, through the adapter's InsertCommand in ADO mode or
                        ' UpdateTable(True, ...) otherwise.
                        Case "addnew"
                            If ADOMode = True Then
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".endedit" & vbCrLf & "		myDT" & _
                                            ObjectVariable & ".rows.add(myDR" & ObjectVariable & ")" & vbCrLf & "		myadapter" & ObjectVariable & _
                                            ".Update(mydt" & ObjectVariable & ")" & vbCrLf & "		myDT" & _
                                            ObjectVariable & ".Acceptchanges()" & vbCrLf & "		myDS" & ObjectVariable & _
                                               ".Dispose" & vbCrLf & "		myAdapter" & ObjectVariable & _
                                               ".Dispose" & vbCrLf & "		myConn" & ObjectVariable & ".Close" & vbCrLf & "		myCom" & ObjectVariable & ".Dispose" & vbCrLf
                            Else
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".EndEdit" & vbCrLf & "		myDT" & ObjectVariable & _
                                                                ".Rows.Add(myDR" & ObjectVariable & ")" & vbCrLf & "		UpdateTable(True , myDS" & _
                                                                 ObjectVariable & ")" & vbCrLf
                                traceline &= "myDS" & ObjectVariable & ".Dispose"
                            End If
                            ModeArray(Counter) = True

                        ' Read-only modes write nothing and only release their objects.
                        Case "readonly"
                            If ADOMode = True Then
                                traceline &= vbCrLf & "		myConn" & ObjectVariable & ".Close" & vbCrLf & "		myDS" & ObjectVariable & ".Dispose " & vbCrLf & "		myAdapter" & ObjectVariable & ".Dispose" & vbCrLf
                            Else
                                traceline &= vbCrLf & "		myDS" & ObjectVariable & ".Dispose "
                            End If
                            TActionVar = ""
                            ModeArray(Counter) = True

                    End Select

                ElseIf InStr(traceline.ToLower, ObjectVariable.ToLower & ".update", _
                            CompareMethod.Text) > 0 And altvalue <> "" And ModeArray(Counter) = True Then
                    ' A further Update after the mode was concluded is replaced by the same
                    ' closing code again without touching ModeArray; for "readonly" the line just
                    ' becomes empty.
                    traceline = ""
                    Select Case altvalue
                        Case "addnew"
                            If ADOMode = True Then
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".endedit" & vbCrLf & "		myDT" & _
                                            ObjectVariable & ".rows.add(myDR" & ObjectVariable & ")" & vbCrLf & "		myadapter" & ObjectVariable & _
                                            ".Update(mydt" & ObjectVariable & ")" & vbCrLf & "		myDT" & _
                                            ObjectVariable & ".Acceptchanges()" & vbCrLf & "		myDS" & ObjectVariable & _
                                               ".Dispose" & vbCrLf & "		myAdapter" & ObjectVariable & _
                                               ".Dispose" & vbCrLf & "		myConn" & ObjectVariable & ".Close" & vbCrLf & "		myCom" & ObjectVariable & ".Dispose" & vbCrLf
                            Else
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".EndEdit" & vbCrLf & "		myDT" & ObjectVariable & _
                                                                ".Rows.Add(myDR" & ObjectVariable & ")" & vbCrLf & "		UpdateTable(True , myDS" & _
                                                                 ObjectVariable & ")" & vbCrLf
                                traceline &= "myDS" & ObjectVariable & ".Dispose"
                            End If

                        Case "edit"
                            If ADOMode = True Then
                                traceline &= vbCrLf & "		myAdapter" & ObjectVariable & ".Update(myDS" & _
                                    ObjectVariable & ")" & vbCrLf & _
                                    "		myDS" & ObjectVariable & ".Acceptchanges" & vbCrLf & _
                                "		myDS" & ObjectVariable & ".Dispose" & vbCrLf & "		myAdapter" & ObjectVariable & ".Dispose" & vbCrLf & _
                                       "		myConn" & ObjectVariable & ".Close" & vbCrLf & "		myCom" & ObjectVariable & ".Dispose" & vbCrLf
                            Else
                                traceline &= vbCrLf & "		myDR" & ObjectVariable & ".EndEdit" & vbCrLf & _
                                    "		UpdateTable(False , myDS" & ObjectVariable & ")" & vbCrLf & _
                                       "		myDS" & ObjectVariable & ".Dispose" & vbCrLf
                            End If
                    End Select
                End If
                ' The leading space keeps generated names such as myConnrs.Close from matching, so
                ' only the DAO Close statement is removed here, covering variables whose mode was
                ' never open.
                If InStr(traceline.ToLower, " " & ObjectVariable.ToLower & ".close", CompareMethod.Text) > 0 Then
                    traceline = ""
                End If

                ' The AddNew line becomes NewRow plus BeginEdit on the myDT table the setup code
                ' created, unless an apostrophe directly precedes the name; the whole line is
                ' replaced, so anything else on it is dropped.
                If InStr(traceline.ToLower, ObjectVariable.ToLower & ".addnew", CompareMethod.Text) > 0 And InStr(traceline.ToLower, "'" & ObjectVariable.ToLower & ".addnew", CompareMethod.Text) = 0 Then
                    traceline = vbTab & vbTab & vbTab & "myDR" & _
                        ObjectVariable & " = myDT" & _
                        ObjectVariable & ".NewRow()" & _
                        vbCrLf & vbTab & vbTab & vbTab & "myDR" & _
                        ObjectVariable & ".BeginEdit()"
                End If

                ' Edit lines are emptied; in edit mode the closing code supplies EndEdit.
                If InStr(traceline.ToLower, " " & ObjectVariable.ToLower & ".edit", CompareMethod.Text) > 0 Then
                    traceline = ""
                End If

                If InStr(traceline.ToLower, " " & ObjectVariable.ToLower & ".movenext", CompareMethod.Text) > 0 Then
                    traceline = ""
                End If

                If InStr(traceline.ToLower, ObjectVariable.ToLower & " = nothing", CompareMethod.Text) > 0 Then
                    traceline = ""
                End If

                ' "Do While Not rs.EOF" also matches, and the whole line becomes the For Each
                ' header, so the Do keyword goes too; WhileFlag carries across calls until a
                ' closing line is seen.
                If InStr(traceline.ToLower, ("while not " & ObjectVariable & ".eof").ToLower, CompareMethod.Text) > 0 Then
                    traceline = "For each myDR" & ObjectVariable & " in myDS" & ObjectVariable & ".Tables(0).Rows"
                    WhileFlag = True
                End If

                ' After a converted loop header, the next line containing "wend", "loop" or "end
                ' while" anywhere, case ignored, becomes Next; the test runs per registered
                ' variable but clears the flag on its first match.
                If WhileFlag = True And (InStr(traceline.ToLower, "wend", CompareMethod.Text) > 0 Or _
                        InStr(traceline.ToLower, "loop", CompareMethod.Text) > 0 Or _
                        InStr(traceline.ToLower, "end while", CompareMethod.Text) > 0) Then
                    traceline = "Next"
                    WhileFlag = False
                End If
            Next

            DAOConvert = traceline
        Catch ex As Exception
            MsgBox("Error Converting DAO. Message was - " & ex.Message, MsgBoxStyle.Critical, "Evolution Conversion Error")
        End Try

    End Function

    ''' <summary>
    ''' Records recordset and database names via ISRecordset, then reshapes declarations: a lone
    ''' untyped or Variant variable gets "As Variant" and a translation note, and a comma list is
    ''' split so each piece becomes its own Dim line ending in vbCrLf. The ReDim exclusion is needed
    ''' because "ReDim" contains "Dim". Lines with neither Dim, Static nor Public come back
    ''' unchanged.
    ''' </summary>
    Public Function ParseDecLines(ByVal linestr As String) As String
        Dim splitstr As String
        Dim upindex As Integer
        Dim Dimcount As Integer
        Dim dimsplit As Array
        ISRecordset(linestr) ' Adds Recordset and Database Variable names to storage variables
        If (InStr(linestr, "Dim", CompareMethod.Text) > 0 And _
                    InStr(linestr, "ReDim", CompareMethod.Text) = 0) Or _
                     InStr(linestr, "Static", CompareMethod.Text) > 0 Or _
                     InStr(linestr, "Public", CompareMethod.Text) > 0 Then

            If InStr(linestr, ",", CompareMethod.Text) = 0 Then
                ' Split on "As" ignores case; an upper bound of 0 means no "As" anywhere, so "Dim
                ' v" becomes "Dim v" plus two tabs, " As Variant" and the note, while "Dim v As
                ' Variant" keeps its type and only gains the note.
                If InStr(linestr, " As ", CompareMethod.Text) = 0 Or InStr(linestr, "Variant", CompareMethod.Text) > 0 Then
                    ' Parses Dim statement into a declaration, one variable at a time - 
                    dimsplit = Split(linestr, "As", , CompareMethod.Text)
                    upindex = dimsplit.GetUpperBound(0)
                    If upindex = 0 Then ' Dataset is missing,
                        linestr = linestr & Chr(9) & Chr(9) & " As Variant 'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead."
                    Else
                        linestr &= "'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead."
                    End If
                    ' end of Correction
                End If
            Else
                ' Pieces are rebuilt and concatenated. Example: "Dim a As Integer, b" splits into
                ' "Dim a As Integer" and " b"; the first has a type and Dim, so it only gains
                ' vbCrLf, and the second, lacking "As", becomes "Dim  b As Variant" plus the note
                ' and vbCrLf.
                Dim MyArray As Array = linestr.Split(",")
                Dimcount = MyArray.GetUpperBound(0)
                linestr = ""
                Dim i As Integer
                For i = 0 To Dimcount
                    splitstr = CType(MyArray(i), String)
                    ' If no As the variable type then Variant
                    If InStr(splitstr, "As", CompareMethod.Text) = 0 Or InStr(splitstr, "Variant", CompareMethod.Text) > 0 Then
                        ' Pieces containing "Option" pass through unchanged.
                        If InStr(splitstr, "Option", CompareMethod.Text) = 0 Then
                            dimsplit = Split(splitstr, "As", , CompareMethod.Text)
                            upindex = dimsplit.GetUpperBound(0)
                            If upindex = 0 Then ' Dataset is missing,
                                If InStr(splitstr, "Dim", CompareMethod.Text) > 0 Then
                                    splitstr = splitstr & " As Variant 'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead." & vbCrLf
                                Else
                                    splitstr = "Dim " & splitstr & " As Variant 'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead." & vbCrLf
                                End If
                                ' end of Correction
                            Else
                                splitstr &= "'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead."
                            End If
                        End If
                    Else
                        ' These checks run in sequence on the same piece, each seeing the earlier
                        ' result: " c As Long" gains "Dim " at the third check, which then keeps
                        ' the fourth from adding a second Dim and As Variant.
                        If InStr(splitstr, "Dim", CompareMethod.Text) > 0 And _
                                    InStr(splitstr, " As ", CompareMethod.Text) = 0 Then
                            splitstr = splitstr & " As Variant 'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead." & vbCrLf
                        End If
                        If InStr(splitstr, "Dim", CompareMethod.Text) > 0 And _
                        InStr(splitstr, " As ", CompareMethod.Text) > 0 Then
                            splitstr &= vbCrLf
                        End If
                        If InStr(splitstr, "Dim", CompareMethod.Text) = 0 And _
                        InStr(splitstr, " As ", CompareMethod.Text) > 0 Then
                            splitstr = "Dim " & splitstr & vbCrLf
                        End If
                        If InStr(splitstr, "Dim", CompareMethod.Text) = 0 Then
                            splitstr = "Dim " & splitstr & " As Variant 'Translation Error-'Variant' is no longer a supported type; use the 'Object' type instead." & vbCrLf
                        End If
                    End If


                    linestr &= splitstr


                Next i
            End If
        End If
        Return linestr
    End Function
    ''' <summary>
    ''' For each recorded recordset name found with "!", the first occurrence decides the form: if
    ''' it lies after the first " =", or the line has no " =", every occurrence is rewritten by the
    ''' changestr/checkline loop; if it lies before, the assignment target is rewritten instead.
    ''' chkDAO chooses whether ".Value" follows the closing bracket.
    ''' </summary>
    Public Function UpdateRecordsetRefs(ByVal lineStr As String) As String
        ' Replaces all recordset!fieldname values with DR(fieldname)
        Dim i As Integer
        Dim replstr As String
        Dim Objectstr As String
        Dim positionpos As Integer
        Dim newDRstr As String
        Dim FieldStr As String
        Dim BeforeStr As String
        Dim AfterStr As String
        Dim x As Integer
        Dim ItemArray As Array
        Dim restr As String
        If RSList Is Nothing Then Return lineStr
        ItemArray = RSList.ToArray

        For i = 0 To ItemArray.GetUpperBound(0)
            If InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) > 0 Then
                For x = InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) + Len(ItemArray(i)) To Len(lineStr) - 1
                    If lineStr.Substring(x, 1) = ")" Or lineStr.Substring(x, 1) = " " Then
                        replstr = lineStr.Substring(x, 1)
                        Exit For
                    End If

                    restr &= lineStr.Substring(x, 1)
                Next
                ' GoTo checkline tests for an occurrence and jumps back to changestr until none is
                ' left, forming a loop; each rewrite removes a "!", so it ends. Example with
                ' chkDAO False: "x = rs!Qty * 2" becomes "x = rs("Qty").Value " followed by the
                ' text from the position Main.findNextNonAlpha gives.
                If InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) > InStr(lineStr, " =", CompareMethod.Text) Then
                    GoTo checkline
changestr:
                    positionpos = Main.findNextNonAlpha(lineStr, InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) + Len(ItemArray(i) & "!"))
                    FieldStr = Mid(lineStr, InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) + Len(ItemArray(i) & "!"), _
                                    positionpos - InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) - Len(ItemArray(i) & "!"))
                    ' A "." right after the field name moves the cut to the position
                    ' Main.findNextNonAlpha returns when started after the dot, so the text
                    ' between is left out of AfterStr.
                    If Mid(lineStr, positionpos, 1) = "." Then
                        positionpos = Main.findNextNonAlpha(lineStr, positionpos + 1)
                    End If
                    AfterStr = Mid(lineStr, positionpos, Len(lineStr) - positionpos + 1)
                    BeforeStr = Left(lineStr, InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) - 1)
                    If Not chkDAO Then
                        newDRstr = BeforeStr & ItemArray(i) & "(" & Chr(34) & FieldStr & Chr(34) & ").Value " & AfterStr ' for ado
                    Else
                        newDRstr = BeforeStr & ItemArray(i) & "(" & Chr(34) & FieldStr & Chr(34) & ") " & AfterStr ' for dao
                    End If
                    lineStr = newDRstr
checkline:
                    If InStr(lineStr, ItemArray(i) & "!", CompareMethod.Text) > 0 Then
                        GoTo changestr
                    End If
                Else
                    ' Assignment target case. With chkDAO True, "rs!Qty = 5" takes "rs!Qty " up to
                    ' the space before "=", trims it, turns "!" into an opening bracket and quote,
                    ' closes it to rs("Qty"), then re-attaches the text from " =", giving
                    ' rs("Qty")  = 5 with two spaces. Any ".Text" on the target is dropped first.
                    Objectstr = Mid(lineStr, 1, InStr(lineStr, " =", CompareMethod.Text))
                    Objectstr = Objectstr.Replace(".Text", "")
                    Objectstr = Objectstr.Trim
                    Objectstr = Objectstr.Replace("!", "(""")
                    If Not chkDAO Then
                        Objectstr &= """).Value" ' for ado
                    Else
                        Objectstr &= """)" ' for dao
                    End If
                    lineStr = Objectstr & " " & Mid(lineStr, InStr(lineStr, " =", CompareMethod.Text), Len(lineStr))
                End If
            End If
        Next
        Return lineStr


    End Function


    ''' <summary>
    ''' SetControlProperties runs first on the raw line, then ISRecordset records any declaration,
    ''' and field, database and color rewrites come before the generic keyword replacements. Later
    ''' blocks replace the whole line for Hourglass, OpenForm, DoCmd.Close and the formtype 1
    ''' RecordSource case, so anything else on such a line is discarded.
    ''' </summary>
    Public Function ParseLine(ByVal linestr As String) As String
        ' This is the main code line processing routine, the code string passed to it is checked for
        ' recordset, DB, and Text Field references, as well as default property settings and code structures
        ' such as warning popup notices.
        If linestr Is Nothing Then Return ""
        CtrlList.TrimToSize()
        linestr = SetControlProperties(linestr)
        ISRecordset(linestr)  ' Adds Recordset and Database Variable names to storage variables

        If Not chkDAO Then
            ' Must be executed before updating databasereferences to object referenes. 
            linestr = UpdateRecordsetRefs(linestr) ' Updates references to tables in DAO code only if ADO not used
        End If
        linestr = UpdateDataBaseRefs(linestr)
        linestr = UpdateColorRefs(linestr)

        Dim tempstr As String
        tempstr = linestr.Replace(".Caption", ".Text") ' Replace all references to caption changed

        If Not chkDAO Then  ' If Recordsets are not to be converted to DAO and is to be ADO type
            ' change dim statements to reflect correct dataset structures
            tempstr = tempstr.Replace(" Database", " DAO.Database")
            tempstr = tempstr.Replace(" Recordset", " DAO.Recordset")
            tempstr = tempstr.Replace(" Workspace", " DAO.Workspace")
            tempstr = tempstr.Replace(" TableDef", " DAO.TableDef")
            tempstr = tempstr.Replace(" Connection", " DAO.Connection")

        End If
        tempstr = tempstr.Replace("As Error", "As Exception")


        tempstr = tempstr.Replace("= Now", "= Now.ToShortDateString")
        tempstr = tempstr.Replace("= Time", "= Now.TimeOfDay.ToString")
        tempstr = tempstr.Replace("std_date(Now)", "std_date(Now.ToshortdateString)")
        ' DAOConvert's loop-end test accepts both "wend" and "end while", so either spelling still
        ' closes a converted loop.
        tempstr = tempstr.Replace("Wend", "End While")
        tempstr = tempstr.Replace("DoEvents", "Application.DoEvents")
        tempstr = tempstr.Replace(".SetFocus", ".Select")

        ' The On Error note takes precedence, so "On Error GoTo" lines get one note only; either
        ' note is appended as a trailing comment.
        If InStr(tempstr, "On Error", CompareMethod.Text) > 0 Then
            tempstr &= "'TODO - On Error must be replaced with Try, Catch, Finally"
        Else
            If InStr(tempstr, "GoTo", CompareMethod.Text) > 0 Then
                tempstr &= "'TODO - GoTo Statements are redundant in .NET"
            End If
        End If
        tempstr = tempstr.Replace("DoCmd.Quit", "End") ' Replace DoCmd.Quit to End
        ' The match needs the exact spacing "Hourglass (True)"; any other parenthesized argument
        ' becomes an If block on that value, so "DoCmd.Hourglass (bBusy)" tests bBusy, while a
        ' form without parentheses is left for the DoCmd note further down.
        If InStr(tempstr, "DoCmd.Hourglass (True)", CompareMethod.Text) > 0 Then
            tempstr = "Me.Cursor = Cursors.WaitCursor"
        ElseIf InStr(tempstr, "DoCmd.Hourglass (False)", CompareMethod.Text) > 0 Then
            tempstr = "Me.Cursor = Cursors.Default"
        ElseIf InStr(tempstr, "DoCmd.Hourglass (", CompareMethod.Text) > 0 Then
            Dim bvalue As String = Mid(tempstr, InStr(tempstr, "(") + 1, InStr(tempstr, ")") - InStr(tempstr, "(") - 1)
            tempstr = "if " & bvalue & " = True Then" & vbCrLf & "Me.Cursor = Cursors.WaitCursor" & vbCrLf & "Else" & vbCrLf & "Me.Cursor = Cursors.Default" & vbCrLf & "End IF"
        End If
        Dim FrmArray As Array
        Dim FormName As String
        Dim OpenArgs As String
        Dim MyArray As Array
        Try
            ' The line is split on commas, and the seventh piece (index 6) is taken as OpenArgs. A
            ' quoted first argument names the form through the text between the first pair of
            ' quotes: DoCmd.OpenForm "frmOrders", , , , , , "42" yields Dim MyFrmfrmOrders As New
            ' frmOrders, then MyFrmfrmOrders.propOpenArgs =  "42" with the piece untrimmed, then a
            ' ShowDialog call.
            If InStr(tempstr.ToLower(), "docmd.openform", CompareMethod.Text) > 0 Then
                MyArray = tempstr.Split(",") ' Replace DoCmd statements with appropriate .NET commands
                If InStr(MyArray(0), Chr(34), CompareMethod.Text) > 0 Then
                    FrmArray = tempstr.Split(Chr(34))
                    FormName = FrmArray(1)
                    If MyArray.GetUpperBound(0) > 5 Then
                        OpenArgs = MyArray(6)
                        tempstr = "Dim MyFrm" & FormName & " As New " & FormName
                        If Not OpenArgs = "" Then
                            tempstr &= vbCrLf & "MyFrm" & FormName & ".propOpenArgs = " & OpenArgs
                        End If
                    Else

                        tempstr = "Dim MyFrm" & FormName & " As New " & FormName
                    End If
                    tempstr &= vbCrLf & "MyFrm" & FormName & ".ShowDialog(Me)"
                Else
                    ' An unquoted name is read from nine characters past the first "." on the
                    ' line, which skips ".OpenForm" only when that dot is the one in DoCmd:
                    ' "DoCmd.OpenForm strName, acNormal" has the dot at index 5, so the name
                    ' starts at 14 and runs to the first comma, giving "strName" after Trim. The
                    ' form is then created by name, and any OpenArgs only becomes a note.
                    Dim frm As String = String.Empty
                    Dim openstr As String = String.Empty
                    If MyArray.GetUpperBound(0) > 5 Then
                        openstr = MyArray(6)
                    End If

                    If InStr(tempstr, ",", CompareMethod.Text) > 0 Then
                        frm = tempstr.Substring(tempstr.IndexOf(".") + 9, tempstr.IndexOf(",") - (tempstr.IndexOf(".") + 9)).Trim
                    Else
                        frm = tempstr.Substring(tempstr.IndexOf(".") + 9, tempstr.Length - (tempstr.IndexOf(".") + 9)).Trim
                    End If
                    tempstr = "CreateFormFromName(" & frm & ").ShowDialog(Me)" & vbCrLf
                    If openstr <> String.Empty Then
                        tempstr &= "' OpenArgs - " & openstr & vbCrLf
                        tempstr &= "' You must code the passing through of the OpenArgs Yourself"
                    End If

                End If
            End If
        Catch ex As Exception
            ' Every assignment to tempstr in this block comes after the parsing that can throw, so
            ' on failure tempstr keeps its earlier value and the generic DoCmd note below then
            ' marks it.
            MsgBox("Error generating equivalent for DoCmd.OpenForm", MsgBoxStyle.Exclamation, "Evolution Error")
        End Try

        ' Successful OpenForm and Hourglass rewrites no longer contain "DoCmd", so only unhandled
        ' DoCmd calls get the not-supported note; DoCmd.Close loses any arguments.
        If InStr(tempstr, "DoCmd.Close", CompareMethod.Text) > 0 Then
            tempstr = "Me.Close"
        ElseIf InStr(tempstr, "DoCmd", CompareMethod.Text) > 0 Then
            tempstr &= "'DoCmd - TODO - Not Supported"
        End If

        tempstr = tempstr.Replace("SendKeys", "SendKeys.Send")
        tempstr = tempstr.Replace("Bookmark", "'Bookmark  - Not supported ")
        tempstr = tempstr.Replace("AllowEdits", "'AllowEdits  - Not supported ")
        tempstr = tempstr.Replace("AllowFilters", "'AllowFilters  - Not supported ")
        ' Any line mentioning Filter or OrderBy anywhere is commented out whole, including lines
        ' already changed by the AllowFilters replacement above.
        If InStr(tempstr, "Filter", CompareMethod.Text) > 0 Then
            tempstr = "'" & tempstr
        End If
        tempstr = tempstr.Replace("NewRecord", "'NewRecord  - Not supported ")
        If InStr(tempstr, "OrderBy", CompareMethod.Text) > 0 Then
            tempstr = "'" & tempstr
        End If

        tempstr = tempstr.Replace("_exit Cancel", "_exit()")
        tempstr = tempstr.Replace("_Exit Cancel", "_exit()")
        tempstr = tempstr.Replace("KEY_TAB", "Keys.Tab")
        tempstr = tempstr.Replace("KEY_RETURN", "Keys.Return")


        ' Only with the trailing space, so "= yes" at the end of a line is left alone.
        tempstr = tempstr.Replace("= yes ", "= vbYes ")
        tempstr = tempstr.Replace("= no ", "= vbNo ")
        ' The leading space is required, so Left( or Right( at the start of a line or right after
        ' "(" is not qualified.
        tempstr = tempstr.Replace(" Left(", " Microsoft.VisualBasic.Left(")
        tempstr = tempstr.Replace(" Right(", " Microsoft.VisualBasic.Right(")
        tempstr = tempstr.Replace("End Sub", "")
        tempstr = tempstr.Replace("End Function", "")
        tempstr = tempstr.Replace("cr()", "VbCr")
        ' Only lowercase "me!" is removed here; CodeCleanup later removes "Me!" from the written
        ' file.
        tempstr = tempstr.Replace("me!", "")
        tempstr = tempstr.Replace("= keycode", "= e.KeyCode")
        ' Example: Me.RecordSource = "SELECT * FROM T" gets two Dim lines before it and becomes
        ' myfrmds = GetDataSet( "SELECT * FROM T","grid") followed by the grid binding; detection
        ' ignores case but the Replace needs "Me.RecordSource =" exactly.
        If formtype = 1 Then
            If InStr(tempstr.ToLower, "Me.RecordSource".ToLower, CompareMethod.Text) > 0 Then
                'Only For Access SubForm DataGrid Datasource Specification
                ' For Access forms that set recordsource for subform datgrid
                tempstr = "Dim myfrmDS as new dataset" & vbCrLf & "dim myfrmTab as new datatable " & vbCrLf & tempstr
                tempstr = tempstr.Replace("Me.RecordSource =", "myfrmds = GetDataSet(")
                tempstr &= ",""grid"")" & vbCrLf & "myfrmtab = myfrmds.tables(0)" & vbCrLf & "MyGrid.DataSource = myfrmTab"
            End If
        End If
        ' The search text is lowercased before Replace, so only the all-lowercase spelling is
        ' rewritten.
        tempstr = tempstr.Replace("Me.RecordsetClone.Recordcount".ToLower, "myfrmtab.rows.count")
        tempstr = tempstr.Replace("(keyascii)", "(Asc(e.KeyChar))")

        Return tempstr

    End Function

    ''' <summary>
    ''' Rewrites only when ForeColor or BackColor appears before the first "=": the text through "="
    ''' is kept and the rest wrapped, so "txt.BackColor = 255" becomes "txt.BackColor
    ''' =ColorTranslator.FromOle( 255)". Otherwise colorstr stays Nothing, which concatenates as
    ''' empty, and the line returns unchanged. The Mid lengths run two past the end, which Mid
    ''' tolerates.
    ''' </summary>
    Public Function UpdateColorRefs(ByVal linestr As String) As String

        Dim colorstr As String
        Dim newstr As String = linestr
        If InStr(linestr, "ForeColor", CompareMethod.Text) > 0 AndAlso InStr(linestr, "ForeColor", CompareMethod.Text) < InStr(linestr, "=", CompareMethod.Text) Then
            colorstr = Microsoft.VisualBasic.Mid(linestr, 1, InStr(linestr, "=", CompareMethod.Text))
            newstr = Microsoft.VisualBasic.Mid(linestr, InStr(linestr, "=", CompareMethod.Text) + 1, Len(linestr) - InStr(linestr, "=", CompareMethod.Text) + 2)
            newstr = "ColorTranslator.FromOle(" & newstr & ")"
        End If
        If InStr(linestr, "BackColor", CompareMethod.Text) > 0 AndAlso InStr(linestr, "BackColor", CompareMethod.Text) < InStr(linestr, "=", CompareMethod.Text) Then
            colorstr = Microsoft.VisualBasic.Mid(linestr, 1, InStr(linestr, "=", CompareMethod.Text))
            newstr = Microsoft.VisualBasic.Mid(linestr, InStr(linestr, "=", CompareMethod.Text) + 1, Len(linestr) - InStr(linestr, "=", CompareMethod.Text) + 2)
            newstr = "ColorTranslator.FromOle(" & newstr & ")"
        End If

        Return colorstr & newstr
    End Function

    Public Function UpdateDataBaseRefs(ByVal codeline As String) As String
        If DBList.Count = 0 Then Return codeline
        Dim Items As Array
        Dim x As Integer
        Dim dbstr As String
        Items = DBList.ToArray
        For x = 0 To Items.GetUpperBound(0)
            dbstr = Items(x)
            dbstr = dbstr.ToLower
            ' Handled inside the loop, so it needs at least one recorded database name; once the
            ' Replace has removed "CurrentDb.Execute", later passes no longer match and the
            ' closing ")" goes on the end of the line once. Example: CurrentDb.Execute strSQL
            ' becomes ExecuteNonQuery (strSQL).
            If InStr(codeline.ToLower, "currentdb.execute", CompareMethod.Text) > 0 Then
                codeline = codeline.Replace("CurrentDb.Execute ", "ExecuteNonQuery (")
                codeline &= ")"
            End If
            ' The test needs a space before the name, and both it and the Replace ignore case.
            If InStr(codeline.ToLower, " " & dbstr & ".Execute ", CompareMethod.Text) > 0 Then
                ' Example: "    db.Execute strSQL, dbFailOnError" becomes "    ExecuteNonQuery
                ' (strSQL, dbFailOnError)".
                codeline = Replace(codeline, dbstr & ".Execute ", "ExecuteNonQuery (", , , CompareMethod.Text)
                codeline &= ")"
            End If

        Next
        Return codeline


    End Function

    ''' <summary>
    ''' Returns True when any entry contains CtrlName as a substring, case ignored, so "txtName"
    ''' also matches an entry for "txtNameFirst"; an empty list gives False.
    ''' </summary>
    Public Function InTabPage(ByVal CtrlName As String, ByVal TabPageControls As ArrayList) As Boolean
        Dim Ctrl As Array = TabPageControls.ToArray
        Dim i As Integer
        For i = 0 To TabPageControls.Count - 1
            If InStr(Ctrl(i), CtrlName, CompareMethod.Text) > 0 Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Each CtrlList entry whose name occurs in the line, case ignored, is rewritten by its code.
    ''' Counter and ClipCounter are declared outside the entry loop, so their cap of ten
    ''' Value-to-Text passes is shared by all entries in one call. An entry without a comma makes
    ''' ctrlStrings(1) throw, which the outer Catch reports; the function then returns Nothing.
    ''' </summary>
    Private Function SetControlProperties(ByVal CodeLine As String) As String
        ' Checks for Controls with Default Properties ie Textboxes and Labels ( .Text)
        ' Check boxes, Option buttons and Labels ( .Checked)
        Dim PropertyArray As Array
        Dim ctrlStrings As Array
        Dim CtrlString As String
        Dim NewCode As String
        Dim ImageArray As Array
        Dim Counter As Integer
        Dim ClipCounter As Integer
        Try
            PropertyArray = CtrlList.ToArray
            For i As Integer = 0 To PropertyArray.GetUpperBound(0)
                ctrlStrings = Split(CStr(PropertyArray(i)), ",")
                CtrlString = CStr(ctrlStrings(0))
                If InStr(CodeLine.ToLower, CtrlString.ToLower) > 0 Then
                    Select Case ctrlStrings(1)
                        Case 100
                            ' Set Use Text Property to change to textname.Text
                            If InStr(CodeLine, "=") > 0 And InStr(CodeLine.ToLower, CtrlString.ToLower) > 0 Then
                                ' Only when the character after the first occurrence is a space,
                                ' ")", "," or nothing (Mid past the end gives "") is the whole
                                ' line lowercased and every occurrence replaced. Example with
                                ' entry "txtName,100": If txtName = "" Then becomes if
                                ' txtName.Text = "" then.
                                If Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = Chr(32) Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = ")" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "," Then
                                    CodeLine = CodeLine.ToLower.Replace(CtrlString.ToLower, CtrlString & ".Text")
                                End If
                            End If

                        Case 105
                            ' Set Use Checked Property to changes
                            If InStr(CodeLine, "=") > 0 And InStr(CodeLine.ToLower, CtrlString.ToLower) > 0 Then
                                ' Same test as the code-100 case, appending ".Checked" instead,
                                ' with the same lowercasing of the rest of the line.
                                If Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = Chr(32) Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = ")" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "," Then
                                    CodeLine = CodeLine.ToLower.Replace(CtrlString.ToLower, CtrlString & ".Checked")
                                End If
                            End If

                        Case 109
                            ' Removes every "Me." on the line, not only ones before this control.
                            CodeLine = CodeLine.Replace("Me.", "") ' Removes reference to current form, (Me.) replaced with ""
                            If Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = Chr(32) Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = ")" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "," Then
                                ' If a Textbox reference is of a reference to the entire control; ie CustomerNo;
                                ' Alters reference to CustomerNo.Text - From Default Property 100 above
                                Try
                                    ' GetNameRefPositions gives 1-based positions such as "5,20,".
                                    ' Each ".Text" insertion shifts later text right by five
                                    ' characters, so the x-th position gains 5 * x: 20 becomes 25
                                    ' once ".Text" has gone in after the occurrence at 5. The
                                    ' ImageArray items are strings, and adding a number converts
                                    ' them numerically.
                                    NewCode = GetNameRefPositions(CodeLine, CtrlString.ToLower)
                                    If NewCode <> String.Empty Then

                                        NewCode = NewCode.TrimEnd(",")
                                        ImageArray = NewCode.Split(",")
                                        If Not IsNothing(ImageArray.GetUpperBound(0)) Then
                                            Dim x As Integer
                                            For x = 1 To ImageArray.GetUpperBound(0)
                                                ImageArray(x) = ImageArray(x) + (5 * x)
                                            Next
                                            For x = 0 To ImageArray.GetUpperBound(0)
                                                If IsNumeric(ImageArray(x)) Then
                                                    CodeLine = (Mid(CodeLine, 1, CType(ImageArray(x), Integer) + Len(CtrlString) - 1) & ".Text" & Mid(CodeLine, CType(ImageArray(x), Integer) + Len(CtrlString), Len(CodeLine) - (CType(ImageArray(x), Integer) + Len(CtrlString)) + 1))
                                                End If
                                            Next
                                        End If
                                    End If

                                Catch ex As Exception
                                    MsgBox("Error in Setting Text Box Default Property - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
                                End Try

                            Else
                                ' The Replace matches case exactly while the test ignores it, so a
                                ' differently cased ".value" would keep the loop going; the
                                ' counter stops it after ten passes.
                                Try
                                    ' Must Run Again for ImageArray values over 11 items (limit of single Pass)
                                    While InStr(CodeLine.ToLower, CtrlString.ToLower & ".value", CompareMethod.Text) > 0 And _
                                        Counter < 10
                                        CodeLine = CodeLine.Replace(CtrlString & ".Value", CtrlString & ".Text")
                                        Counter += 1
                                    End While
                                Catch ex As Exception
                                    MsgBox("Error in Setting Text Box Default Property - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
                                End Try
                            End If

                        Case 111
                            ' Unlike the code-100 case no "=" is needed, so any use of the name
                            ' followed by a delimiter gets ".Text", with the line lowercased.
                            If Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = Chr(32) Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = ")" Or Mid(CodeLine, InStr(CodeLine.ToLower, CtrlString.ToLower) + Len(CtrlString), 1) = "," Then
                                CodeLine = CodeLine.ToLower.Replace(CtrlString.ToLower, CtrlString & ".Text")
                            Else
                                ' Retained in case of changing format to use clip
                                Try
                                    While InStr(CodeLine.ToLower, CtrlString.ToLower & ".value", CompareMethod.Text) > 0 And _
                                   ClipCounter < 10
                                        CodeLine = CodeLine.Replace(CtrlString & ".Value", CtrlString & ".Text")
                                        ClipCounter += 1
                                    End While
                                Catch ex As Exception
                                    MsgBox("Error in Setting Text Box Default Property - " & ex.Message, MsgBoxStyle.Critical, "Evolution Error")
                                End Try
                            End If

                    End Select
                End If
            Next


            Return CodeLine
        Catch ex As Exception
            MsgBox("Error Setting Control Default Properties - " & ex.Message & vbCrLf & "Conversion will continue", MsgBoxStyle.Exclamation, "Evolution Conversion Error")
        End Try

    End Function
    ''' <summary>
    ''' Returns the comma-terminated 1-based positions of refName that count as standalone
    ''' references. An occurrence qualifies when an even number of quotes, up to ten, precedes it,
    ''' when "able" does not appear in the text from the line's second character through the
    ''' occurrence's first, and when the character checks pass. Example: "If txtname = 1 Then" with
    ''' "txtname" gives "4,". When nothing qualifies NewArray stays Nothing, which VB string
    ''' comparison treats as equal to String.Empty in the caller.
    ''' </summary>
    Private Function GetNameRefPositions(ByVal CodeLine As String, ByVal refName As String) As String
        Try
            If InStr(CodeLine.ToLower, refName.ToLower, CompareMethod.Text) = 0 Then
                Return ""
            End If
            Dim codelen As Integer
            codelen = Len(CodeLine)

            Dim DelimArray As Array = GetDelimPositions(CodeLine, refName)
            Dim quotchar As Integer

            Dim NewArray As String

            Dim Beforechar As String
            Dim Afterchar As String

            If Not IsNothing(DelimArray.GetUpperBound(0)) Then
                Dim i As Integer

                For i = 0 To DelimArray.GetUpperBound(0)
                    quotchar = CountDelims(Mid(CodeLine, 1, CInt(DelimArray(i)) - 1), Chr(34))

                    If quotchar = 0 Or quotchar = 2 Or quotchar = 4 Or quotchar = 6 Or quotchar = 8 Or quotchar = 10 Then
                        ' Padding the line with a leading space shifts it by one, so position p of
                        ' the padded text is the character just before the occurrence, and an
                        ' occurrence at position 1 sees the pad space. The line is lowercased
                        ' first so the 97 to 122 range covers every ASCII letter.
                        Beforechar = Mid(" " & CodeLine.ToLower, DelimArray(i), 1)
                        Afterchar = Mid(CodeLine.ToLower, DelimArray(i) + Len(refName), 1)
                        If InStr(1, CodeLine.Substring(1, DelimArray(i)), "able", CompareMethod.Text) = 0 Then
                            ' And binds tighter than Or, so this reads as (before is not "!", a
                            ' letter or "_") Or (before is "(" or "," or the three characters
                            ' before are "me!", And after is a space, ",", ")" or the end); the
                            ' after test belongs only to the second alternative. IIf reads
                            ' characters 4 to 6 when the occurrence starts within the first three.
                            If Not Beforechar = "!" And (Asc(Beforechar) < 97 Or Asc(Beforechar) > 122) And Not Beforechar = "_" Or (Beforechar = "(" Or Beforechar = "," Or Mid(CodeLine.ToLower, IIf(DelimArray(i) > 3, DelimArray(i) - 3, 4), 3) = "me!") And (Afterchar = " " Or Afterchar = "" Or Afterchar = "," Or Afterchar = ")") Then
                                NewArray &= DelimArray(i) & ","

                            End If
                        End If
                    End If
                Next

            End If
            Return NewArray
        Catch ex As Exception
            MsgBox("Error in GetNameRefPositions - " & ex.Message, MsgBoxStyle.Exclamation, "Evolution Conversion Error")
        End Try


    End Function


    ''' <summary>
    ''' Counts occurrences of delim, case ignored, with overlapping matches counted, so "aaa" holds
    ''' "aa" twice; the bound test keeps the compared window inside the string. Empty input gives 0,
    ''' the ByRef argument is not changed, and after an exception the message box appears and 0 is
    ''' returned.
    ''' </summary>
    Friend Function CountDelims(ByRef liststr As String, ByVal delim As String) As Integer
        Try
            Dim cnt As Long = 0
            Dim i As Long
            If liststr = "" Then CountDelims = 0 : Exit Function
            For i = 1 To Len(liststr)
                If i + Len(delim) <= Len(liststr) + 1 Then
                    If Mid(liststr.ToLower, CInt(i), Len(delim)) = delim.ToLower Then
                        cnt = cnt + 1
                    End If
                End If
            Next

            CountDelims = cnt
        Catch ex As Exception
            MsgBox("Error in CountDelims - " & ex.Message, MsgBoxStyle.Exclamation, "Evolution Conversion Error")
        End Try


    End Function
    ''' <summary>
    ''' Same scan as CountDelims, returning each 1-based start position as a string in an Object
    ''' array; no match gives an empty array whose upper bound is -1, so callers' loops do not run,
    ''' while empty input or an exception gives Nothing.
    ''' </summary>
    Friend Function GetDelimPositions(ByRef liststr As String, ByVal delim As String) As Array
        Try

            Dim cnt As New ArrayList

            Dim i As Long

            If liststr = "" Then GetDelimPositions = Nothing : Exit Function
            For i = 1 To Len(liststr)
                If i + Len(delim) <= Len(liststr) + 1 Then
                    If Mid(liststr.ToLower, CInt(i), Len(delim)) = delim.ToLower Then
                        cnt.Add(i.ToString)
                    End If
                End If
            Next

            Return cnt.ToArray

        Catch ex As Exception
            MsgBox("Error in CountDelims - " & ex.Message, MsgBoxStyle.Exclamation, "Evolution Conversion Error")
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Copies FilePath.tmp to FilePath.vb line by line with text fixes, then deletes the .tmp file.
    ''' The skip loop reads ten lines but the tenth stays in oldlinestr and goes through the loop,
    ''' so nine lines are dropped; a file shorter than ten lines leaves oldlinestr Nothing and the
    ''' output empty. Blanked lines are still written, so line counts match. The delete is the last
    ''' step in the Try, so after any exception the .tmp file remains.
    ''' </summary>
    Friend Sub CodeCleanup(ByVal FilePath As String)
        Try


            Dim oldStreamReader As IO.StreamReader
            Dim NewStreamWriter As IO.StreamWriter
            Dim oldlinestr As String = String.Empty
            Dim x As Integer
            oldStreamReader = New IO.StreamReader(FilePath & ".tmp")
            ' The writer is created before any line is read, so an existing .vb file is
            ' overwritten even if reading fails later.
            NewStreamWriter = New IO.StreamWriter(FilePath & ".vb")
            For x = 0 To 9  ' Skip initial lines rem'd out VB6 project code
                oldlinestr = oldStreamReader.ReadLine
            Next
            While Not oldlinestr Is Nothing
                ' Any line with "function" or "sub" anywhere, for instance inside "Subtotal",
                ' loses every "()", so "Private Sub Form_Load()" becomes "Private Sub Form_Load".
                ' Such lines skip the String initializer, so parameters declared As String get no
                ' default.
                If InStr(oldlinestr.ToLower, "function", CompareMethod.Text) > 0 OrElse _
                        InStr(oldlinestr.ToLower, "sub", CompareMethod.Text) > 0 Then
                    oldlinestr = oldlinestr.Replace("()", "")
                ElseIf InitStrings = True Then
                    ' "Dim a As String, b As String" has both declarations initialized, since
                    ' Replace changes every occurrence.
                    If InStr(oldlinestr, "As String", CompareMethod.Text) > 0 _
                         And InStr(oldlinestr, "As String =", CompareMethod.Text) = 0 Then
                        oldlinestr = oldlinestr.Replace("As String", "As String = String.Empty")
                    End If

                End If
                If InStr(oldlinestr, "Namespace", CompareMethod.Text) > 0 Then
                    ' remove false reference to enenumerations(Namespace) VB.net NameSpace
                    ' Code to set Enumeration values should be reviewed and changed
                    ' if necessary
                    oldlinestr = ""
                End If

                oldlinestr = oldlinestr.Replace("[Integer]", "Integer")
                ' Removes the exact-case "Me!", alongside the lowercase "me!" removal in
                ' ParseLine.
                oldlinestr = oldlinestr.Replace("Me!", "")
                ' Lines mentioning Option Strict or Option Explicit anywhere are emptied but still
                ' written.
                If InStr(oldlinestr, "Option Strict", CompareMethod.Text) > 0 Then
                    oldlinestr = ""
                End If
                If InStr(oldlinestr, "Option Explicit", CompareMethod.Text) > 0 Then
                    oldlinestr = ""
                End If
                NewStreamWriter.WriteLine(oldlinestr)
                oldlinestr = oldStreamReader.ReadLine
            End While
            oldStreamReader.Close()
            NewStreamWriter.Flush()
            NewStreamWriter.Close()
            File.Delete(FilePath & ".tmp")
        Catch ex As Exception
            MsgBox("Error during code UMP - " & ex.Message)
        End Try

    End Sub
End Module
End Namespace
