' Stand-in for the module object of Microsoft Access (see README.md). It works out the
' declarations and the procedures from the module's VBA text.
Imports System.Text.RegularExpressions

Namespace Microsoft.Vbe.Interop
    Public Enum vbext_ProcKind
        vbext_pk_Proc = 0
        vbext_pk_Let = 1
        vbext_pk_Set = 2
        vbext_pk_Get = 3
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.Access

    ''' <summary>
    ''' A procedure's range runs from the line after the previous procedure's End line (or after
    ''' the declarations) through its own End line. Lines are numbered from 1.
    ''' </summary>
    Public Class [Module]
        Private Shared ReadOnly Header As New Regex("^\s*((Public|Private|Friend)\s+)?(Static\s+)?(Sub|Function|Property\s+(Get|Let|Set))\s+(?<name>\w+)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly Footer As New Regex("^\s*End\s+(Sub|Function|Property)\b", RegexOptions.IgnoreCase)

        Private Class Procedure
            Public Name As String
            Public StartLine As Integer
            Public BodyLine As Integer
            Public EndLine As Integer
        End Class

        Private ReadOnly _lines As String()
        Private ReadOnly _procedures As New List(Of Procedure)
        Private ReadOnly _declarationLines As Integer

        Friend Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            text = If(text, "").TrimStart(ChrW(13), ChrW(10)).TrimEnd()
            _lines = If(text = "", New String() {}, text.Replace(vbCr, "").Split(ChrW(10)))

            Dim current As Procedure = Nothing
            For number As Integer = 1 To _lines.Length
                Dim match As Match = Header.Match(_lines(number - 1))
                If current Is Nothing AndAlso match.Success Then
                    current = New Procedure With {.Name = match.Groups("name").Value, .BodyLine = number}
                ElseIf current IsNot Nothing AndAlso Footer.IsMatch(_lines(number - 1)) Then
                    current.EndLine = number
                    _procedures.Add(current)
                    current = Nothing
                End If
            Next

            ' The declarations end at their last statement; blank lines and comments after it
            ' belong to the first procedure.
            _declarationLines = _lines.Length
            If _procedures.Count > 0 Then
                _declarationLines = _procedures(0).BodyLine - 1
                While _declarationLines > 0 AndAlso (_lines(_declarationLines - 1).Trim = "" OrElse _lines(_declarationLines - 1).Trim.StartsWith("'"))
                    _declarationLines -= 1
                End While
            End If
            Dim previousEnd As Integer = _declarationLines
            For Each procedure As Procedure In _procedures
                procedure.StartLine = previousEnd + 1
                previousEnd = procedure.EndLine
            Next
        End Sub

        Public ReadOnly Property Name As String

        Public ReadOnly Property CountOfLines As Integer
            Get
                Return _lines.Length
            End Get
        End Property

        Public ReadOnly Property CountOfDeclarationLines As Integer
            Get
                Return _declarationLines
            End Get
        End Property

        ''' <summary>Lines past the last one read as "".</summary>
        Public ReadOnly Property Lines(ByVal Line As Integer, ByVal NumLines As Integer) As String
            Get
                Dim wanted As New List(Of String)
                For number As Integer = Line To Line + NumLines - 1
                    If number >= 1 AndAlso number <= _lines.Length Then wanted.Add(_lines(number - 1))
                Next
                Return String.Join(vbCrLf, wanted)
            End Get
        End Property

        ''' <summary>Nothing for a line outside every procedure, such as a declaration.</summary>
        Public Function ProcOfLine(ByVal Line As Integer, ByRef ProcKind As Microsoft.Vbe.Interop.vbext_ProcKind) As String
            ' ProcKind is never assigned here, so the caller's variable comes back unchanged; in
            ' Access this argument is set to the kind of the procedure found.
            For Each procedure As Procedure In _procedures
                If Line >= procedure.StartLine AndAlso Line <= procedure.EndLine Then Return procedure.Name
            Next
            Return Nothing
        End Function

        Public ReadOnly Property ProcStartLine(ByVal ProcName As String, ByVal ProcKind As Microsoft.Vbe.Interop.vbext_ProcKind) As Integer
            Get
                Return Find(ProcName).StartLine
            End Get
        End Property

        ''' <summary>The Sub, Function or Property line.</summary>
        Public ReadOnly Property ProcBodyLine(ByVal ProcName As String, ByVal ProcKind As Microsoft.Vbe.Interop.vbext_ProcKind) As Integer
            Get
                Return Find(ProcName).BodyLine
            End Get
        End Property

        Public ReadOnly Property ProcCountLines(ByVal ProcName As String, ByVal ProcKind As Microsoft.Vbe.Interop.vbext_ProcKind) As Integer
            Get
                Dim procedure As Procedure = Find(ProcName)
                Return procedure.EndLine - procedure.StartLine + 1
            End Get
        End Property

        ''' <summary>
        ''' Every ProcKind argument is ignored, so a name is looked up by itself,
        ''' case-insensitively, and the first procedure with that name wins; Access uses the kind to
        ''' tell a Property Get from a Let or Set of the same name.
        ''' </summary>
        Private Function Find(ByVal procName As String) As Procedure
            For Each procedure As Procedure In _procedures
                If String.Equals(procedure.Name, procName, StringComparison.OrdinalIgnoreCase) Then Return procedure
            Next
            Throw New ArgumentException("Sub or Function not defined: " & procName)
        End Function
    End Class
End Namespace
