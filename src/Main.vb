' Holds module-level state and constants for the translator, a set of 1-based string-scanning
' helpers built on the runtime's Mid, InStr and Right, and a writer that produces an XML project
' file listing the generated form and module sources. The scanning helpers return 0 for not found
' or invalid input, so a caller must check a result before using it as the next start position.
' GenerateProjectFiles does not use the helpers. It takes the file name lists and an output folder
' and reports success through its Boolean result. Option Compare Text makes every string
' comparison in this module case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Namespace Evolution
Partial Module Main

    Public AppUnlocked As Boolean

    ' This flags variant errors
    Public Const VariantErr As String = "'Variant' is no longer a supported type; use the 'Object' type instead."
    Public Const DoCmdErr As String = "DoCmd cannot be translated"
    Public Const StdErr As String = "'Translation Error-"
    Public Const BoundErr As String = " - Not supported "

    Public frm As frmMain 'used as a reference to the form being loaded

#Region " String Parsing Helper Functions "
    ''' <summary>
    ''' Returns the 1-based position of SearchChar at or after start, or 0 when it is absent. The
    ''' guard also returns 0 for an empty string, empty search text, or a start past the end.
    ''' CompareMethod.Text makes the match case-insensitive, so searching "Dim" in "x dim y" from 1
    ''' gives 3. InStr throws when start is below 1, so callers must pass at least 1.
    ''' </summary>
    Public Function FindNextOccurrence(ByVal theString As String, ByVal start As Integer, ByVal SearchChar As String) As Integer
        If theString = "" Or start > Len(theString) Or SearchChar = "" Then Return 0
        Return InStr(start, theString, SearchChar, CompareMethod.Text)
    End Function

    Public Function FindNextOccurrence(ByVal theString As String, ByVal start As String, ByVal SearchString As String) As Integer
    End Function

    ''' <summary>
    ''' Unlike the runtime function of the same name, start counts the characters to drop from the
    ''' left, not the ones to keep. Right("abcdef", 2) keeps 6 - 2 = 4 characters and gives "cdef".
    ''' A start equal to the length yields "", and a negative start or one past the length returns
    ''' "" from the guard.
    ''' </summary>
    Public Function Right(ByVal str As String, ByVal start As Integer) As String
        If str = "" Or start < 0 Or start > Len(str) Then Return ""
        Return Microsoft.VisualBasic.Right(str, Len(str) - start)
    End Function

    ''' <summary>
    ''' Positions are 1-based. An empty string, or a position of 0, a negative position or one past
    ''' the end, gives False.
    ''' </summary>
    Public Function isAlpha(ByVal str As String, ByVal position As Integer) As Boolean
        If str = "" Or position < 1 Or position > Len(str) Then Return False
        If (Mid(str, position, 1) >= "a") And (Mid(str, position, 1) <= "Z") Then Return True
        Return False
    End Function

    Public Function isAlpha(ByVal chr As Char) As Boolean
        If chr = "" Then Return False
        If chr >= "a" And chr <= "Z" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Scans from start for the first character that is not a letter, digit or underscore, which
    ''' marks the end of an identifier, and returns its 1-based position. For "abc def" from 1 it
    ''' returns 4.
    ''' </summary>
    Public Function findNextNonAlpha(ByVal str As String, ByVal start As Integer) As Integer
        Dim x As Integer
        Dim tempLen As Integer = Len(str)

        ' An empty string or a start past the end returns 0, the same value the other helpers use
        ' for not found.
        If str = "" Or start > tempLen Then Return 0

        For x = start To tempLen
            If ((Mid(str, x, 1).ToUpper > "Z") Or (Mid(str, x, 1).ToUpper < "A")) And _
             (Mid(str, x, 1) <> "_") And _
             ((Mid(str, x, 1).ToUpper > "9") Or (Mid(str, x, 1).ToUpper < "0")) Then
                Return x
            End If
        Next

        ' This line is reached only when every remaining character is an identifier character. The
        ' For loop leaves x at tempLen + 1, so "abc" from 1 returns 4, one past the end.
        Return x
    End Function

    ''' <summary>
    ''' Compares one character at a time and returns the count through the implicit function
    ''' variable, which starts at 0, so an empty line returns 0. Mid yields a single character, so a
    ''' chr longer than one character never matches. Under Option Compare Text, "A" and "a" count
    ''' alike.
    ''' </summary>
    Public Function countChars(ByVal lineStr As String, ByVal chr As String) As Integer
        Dim x As Integer
        For x = 1 To Len(lineStr)
            If Mid(lineStr, x, 1) = chr Then countChars = countChars + 1
        Next
    End Function

#End Region
#Region "Transleter Data"
    Dim myTab As TabControl
    Dim tabPageCount As Integer
    Dim YFactor As Double = 1.15 'needs to be adjusted when creating the form to accomendate for the visible space lost to the tab control header
    Dim frmHeight As Integer
    Dim AddNavButtons As Boolean
    Dim ComboRowsource As New ArrayList()
    Dim DetailctrlList As New ArrayList()

    Dim CtrlBinding As New ArrayList()
    Dim TBoxControlSource As New ArrayList()
    Dim ColorArray As New ArrayList()



    Dim hFactor As Double = 1 'scaling factor for the horizontal space
#End Region

#Region " Project File Functions "

    ''' <summary>
    ''' Writes path &amp; name &amp; ".vbproj" as a project file with fixed Debug and Release
    ''' settings, the standard Windows Forms references and imports, and one entry per form and
    ''' module. path is concatenated directly, so it must end with a directory separator. Returns
    ''' True only after the stream is flushed and closed. A failure before that shows a message box,
    ''' and the function returns its default False.
    ''' </summary>
    Public Function GenerateProjectFiles(ByVal fnames As ArrayList, ByVal modnames As ArrayList, ByVal path As String, ByVal mdbname As String) As Boolean
        Dim projGuid As System.Guid = System.Guid.NewGuid()

        Try
            Dim fList As Array = fnames.ToArray()
            Dim mList As Array = modnames.ToArray()

            ' The name is lowercased before ".mdb" is removed, so "Orders.MDB" becomes "orders"
            ' and then "orders.vbproj". Replace removes every ".mdb" occurrence, not only a
            ' trailing one.
            mdbname = mdbname.ToLower.Replace(".mdb", "")
            mdbname += ".vbproj"
            If IO.File.Exists(path & mdbname) Then IO.File.Delete(path & mdbname)

            Dim ProjStream As New System.IO.StreamWriter(path & mdbname)

            ProjStream.Write("<VisualStudioProject>" & vbCrLf)
            ProjStream.Write(vbTab & "<VisualBasic" & vbCrLf)
            'Project information
            ProjStream.Write(vbTab & vbTab & "ProjectType = ""Local""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "ProductVersion = ""7.10.3077""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "SchemaVersion = ""2.0""" & vbCrLf)
            ' A new GUID is created on each call, so regenerating the same project gives it a
            ' different ProjectGuid.
            ProjStream.Write(vbTab & vbTab & "ProjectGuid = ""{" & projGuid.ToString & "}""" & vbCrLf)
            ProjStream.Write(vbTab & ">" & vbCrLf)
            'Build Settings
            ProjStream.Write(vbTab & vbTab & "<Build>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Settings" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "ApplicationIcon = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "AssemblyKeyContainerName = """"" & vbCrLf)
            ' mdbname already holds the ".vbproj" suffix here, so this and RootNamespace both
            ' take the name without it, e.g. "orders".
            ProjStream.Write(vbTab & vbTab & vbTab & "AssemblyName = """ & IO.Path.GetFileNameWithoutExtension(mdbname) & """" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "AssemblyOriginatorKeyFile = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "AssemblyOriginatorKeyMode = ""None""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefaultClientScript = ""JScript""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefaultHTMLPageLayout = ""Grid""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefaultTargetSchema = ""IE50""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DelaySign = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "OutputType = ""WinExe""" & vbCrLf)
            ' The generated project compiles with Binary comparison, unlike this module's Text
            ' setting. String comparisons in the translated code are therefore case-sensitive
            ' unless that code sets its own Option Compare.
            ProjStream.Write(vbTab & vbTab & vbTab & "OptionCompare = ""Binary""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "OptionExplicit = ""On""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "OptionStrict = ""Off""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "RootNamespace = """ & IO.Path.GetFileNameWithoutExtension(mdbname) & """" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & ">" & vbCrLf)
            ' The Debug and Release blocks differ only in DefineDebug, DebugSymbols,
            ' IncrementalBuild and Optimize. Every other setting is written identically in both.
            ProjStream.Write(vbTab & vbTab & vbTab & "<Config" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "Name = ""Debug""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "BaseAddress = ""285212672""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "ConfigurationOverrideFile = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineConstants = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineDebug = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineTrace = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DebugSymbols = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "IncrementalBuild = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "Optimize = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "OutputPath = ""bin\""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "RegisterForComInterop = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "RemoveIntegerChecks = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "TreatWarningsAsErrors = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "WarningLevel = ""1""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Config" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "Name = ""Release""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "BaseAddress = ""285212672""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "ConfigurationOverrideFile = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineConstants = """"" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineDebug = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DefineTrace = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "DebugSymbols = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "IncrementalBuild = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "Optimize = ""true""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "OutputPath = ""bin\""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "RegisterForComInterop = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "RemoveIntegerChecks = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "TreatWarningsAsErrors = ""false""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "WarningLevel = ""1""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "</Settings>" & vbCrLf)
            'References
            ProjStream.Write(vbTab & vbTab & "<References>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Reference" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "Name = ""System""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "AssemblyName = ""System""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Reference" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "Name = ""System.Data""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "AssemblyName = ""System.Data""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Reference" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "Name = ""System.Drawing""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "AssemblyName = ""System.Drawing""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Reference" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "Name = ""System.Windows.Forms""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "AssemblyName = ""System.Windows.Forms""" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "</References>" & vbCrLf)
            'Imports
            ProjStream.Write(vbTab & vbTab & "<Imports>" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""Microsoft.VisualBasic"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System.Collections"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System.Data"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System.Drawing"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System.Diagnostics"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & vbTab & "<Import Namespace = ""System.Windows.Forms"" />" & vbCrLf)
            ProjStream.Write(vbTab & vbTab & "</Imports>" & vbCrLf)
            ProjStream.Write(vbTab & "</Build>" & vbCrLf)

            'Files
            If fnames.Count > 0 Or modnames.Count > 0 Then
                ' The Files section is written only when at least one form or module name was
                ' given. With both lists empty, modCompatibility.vb is left out even if it exists.
                ProjStream.Write(vbTab & "<Files>" & vbCrLf)
                ProjStream.Write(vbTab & vbTab & "<Include>" & vbCrLf)

                ' An empty list has upper bound -1, so its loop runs zero times while the other
                ' list is still written. Each form name gets ".vb" and ".Designer.vb" appended, so
                ' names must be passed without an extension.
                For i As Long = 0 To fList.GetUpperBound(0)
                    ProjStream.Write(vbTab & vbTab & vbTab & "<File" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "RelPath = """ & fList(i) & ".vb" & """" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "SubType = ""Form""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "BuildAction = ""Compile""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & "<File" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "RelPath = """ & fList(i) & ".Designer.vb" & """" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "SubType = ""Code""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "BuildAction = ""Compile""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
                Next

                ' Each module gets a single ".vb" entry with SubType Code, while each form gets
                ' two entries.
                For i As Long = 0 To mList.GetUpperBound(0)
                    ProjStream.Write(vbTab & vbTab & vbTab & "<File" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "RelPath = """ & mList(i) & ".vb" & """" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "SubType = ""Code""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "BuildAction = ""Compile""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
                Next

                ' modCompatibility.vb is listed only when it already exists in the output folder,
                ' so it must be written before this function runs to be included.
                If IO.File.Exists(path & "modCompatibility.vb") Then
                    ProjStream.Write(vbTab & vbTab & vbTab & "<File" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "RelPath = ""modCompatibility.vb""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "SubType = ""Code""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & vbTab & "BuildAction = ""Compile""" & vbCrLf)
                    ProjStream.Write(vbTab & vbTab & vbTab & "/>" & vbCrLf)
                End If

                ProjStream.Write(vbTab & vbTab & "</Include>" & vbCrLf)
                ProjStream.Write(vbTab & "</Files>" & vbCrLf)
            End If

            ' A failure while writing the closing tags is reported here but not rethrown. The
            ' stream is still flushed and closed, and the function still returns True.
            Try
                ProjStream.Write(vbTab & "</VisualBasic>" & vbCrLf)
                ProjStream.Write("</VisualStudioProject>" & vbCrLf)
            Catch ePart As Exception
                MsgBox("Error Writing Project File - " & ePart.Message, MsgBoxStyle.Exclamation, "Evolution Error")
            End Try

            ProjStream.Flush()
            ProjStream.Close()
            GenerateProjectFiles = True
        Catch ex As Exception
            ' Any other exception lands here and leaves the result False, including a failure to
            ' delete the old file, open the stream, or flush and close it.
            MsgBox("Error Creating Project Files.", MsgBoxStyle.Exclamation, "Evolution Error")
        End Try

    End Function

#End Region

End Module
End Namespace
