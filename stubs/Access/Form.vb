' Stand-in for Access forms, sections and controls (see README.md). Each attribute of a <Form>,
' <Section> or <Control> element sets the Access property of the same name.
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Access

    ''' <summary>Reads Access properties from the attributes of one element.</summary>
    Public MustInherit Class AccessObject
        Private ReadOnly _element As XElement

        Protected Sub New(ByVal element As XElement)
            _element = element
        End Sub

        Protected Function Text(ByVal name As String) As String
            Dim attribute As XAttribute = _element.Attribute(name)
            ' A missing attribute gives an empty string here, and Number and Flag turn that into 0
            ' or the given default; Access instead raises an error when code reads a property the
            ' control lacks, such as the Caption of a text box.
            If attribute Is Nothing Then Return ""
            Return attribute.Value
        End Function

        Protected Function Number(ByVal name As String) As Integer
            Dim value As String = Text(name)
            If value = "" Then Return 0
            Return CInt(value)
        End Function

        Protected Function Flag(ByVal name As String, ByVal absent As Boolean) As Boolean
            Dim value As String = Text(name)
            If value = "" Then Return absent
            Return CBool(value)
        End Function

        ''' <summary>The nested controls, at every depth when deep is True.</summary>
        Protected Function ControlsOf(ByVal deep As Boolean) As Controls
            Dim result As New Controls
            Dim found As IEnumerable(Of XElement) = If(deep, _element.Descendants("Control"), _element.Elements("Control"))
            For Each element As XElement In found
                result.Add(New Control(element))
            Next
            Return result
        End Function

        Public ReadOnly Property Name As String
            Get
                Return Text("Name")
            End Get
        End Property
    End Class

    Public Class Form
        Inherits AccessObject
        Private ReadOnly _sections As New List(Of Section)
        Private ReadOnly _module As [Module]

        ''' <summary>The default names that Access gives the sections, by AcSection value.</summary>
        Private Shared ReadOnly SectionNames As String() = {"Detail", "FormHeader", "FormFooter", "PageHeader", "PageFooter"}

        Friend Sub New(ByVal element As XElement)
            MyBase.New(element)
            For Each section As XElement In element.Elements("Section")
                _sections.Add(New Section(section))
            Next
            _module = New [Module]("Form_" & Name, CStr(element.Element("Module")))
        End Sub

        ''' <summary>
        ''' Every property in this stub is read-only, while Access lets code set Caption,
        ''' RecordSource, AllowEdits and many more of them.
        ''' </summary>
        Public ReadOnly Property Caption As String
            Get
                Return Text("Caption")
            End Get
        End Property

        Public ReadOnly Property DefaultView As Integer
            Get
                Return Number("DefaultView")
            End Get
        End Property

        Public ReadOnly Property RecordSource As String
            Get
                Return Text("RecordSource")
            End Get
        End Property

        Public ReadOnly Property Width As Integer
            Get
                Return Number("Width")
            End Get
        End Property

        Public ReadOnly Property NavigationButtons As Boolean
            Get
                Return Flag("NavigationButtons", True)
            End Get
        End Property

        Public ReadOnly Property AllowEdits As Boolean
            Get
                Return Flag("AllowEdits", True)
            End Get
        End Property

        Public ReadOnly Property AllowAdditions As Boolean
            Get
                Return Flag("AllowAdditions", True)
            End Get
        End Property

        ''' <summary>Every control of the form at every depth, tab pages and option groups included.</summary>
        Public ReadOnly Property Controls As Controls
            Get
                Dim result As New Controls
                For Each part As Section In _sections
                    For Each item As Control In part.Controls
                        result.Add(item)
                    Next
                Next
                Return result
            End Get
        End Property

        ''' <summary>Takes an AcSection value or a section name; throws for a section the form lacks.</summary>
        Public ReadOnly Property Section(ByVal Index As Object) As Section
            Get
                ' An AcSection value is turned into a default section name and matched by name, so
                ' a renamed section is found only by its own name; Access finds it by the
                ' AcSection value whatever it is called.
                Dim wanted As String = If(TypeOf Index Is String, CStr(Index), SectionNames(CInt(Index)))
                For Each part As Section In _sections
                    If String.Equals(part.Name, wanted, StringComparison.OrdinalIgnoreCase) Then Return part
                Next
                Throw New ArgumentException("The form has no section " & wanted & ".")
            End Get
        End Property

        Public ReadOnly Property [Module] As [Module]
            Get
                Return _module
            End Get
        End Property
    End Class

    Public Class Section
        Inherits AccessObject

        Friend Sub New(ByVal element As XElement)
            MyBase.New(element)
        End Sub

        Public ReadOnly Property Height As Integer
            Get
                Return Number("Height")
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean
            Get
                Return Flag("Visible", True)
            End Get
        End Property

        ''' <summary>Every control in the section, at every depth.</summary>
        Public ReadOnly Property Controls As Controls
            Get
                Return ControlsOf(True)
            End Get
        End Property
    End Class

    Public Class Controls
        Inherits System.Collections.ObjectModel.Collection(Of Control)
    End Class

    ''' <summary>Positions and sizes are in twips.</summary>
    Public Class Control
        Inherits AccessObject

        Friend Sub New(ByVal element As XElement)
            MyBase.New(element)
        End Sub

        ''' <summary>acLabel 100 ... acPage 124.</summary>
        Public ReadOnly Property ControlType As Integer
            Get
                Return Number("ControlType")
            End Get
        End Property

        Public ReadOnly Property Left As Integer
            Get
                Return Number("Left")
            End Get
        End Property

        Public ReadOnly Property Top As Integer
            Get
                Return Number("Top")
            End Get
        End Property

        Public ReadOnly Property Width As Integer
            Get
                Return Number("Width")
            End Get
        End Property

        Public ReadOnly Property Height As Integer
            Get
                Return Number("Height")
            End Get
        End Property

        Public ReadOnly Property Enabled As Boolean
            Get
                Return Flag("Enabled", True)
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean
            Get
                Return Flag("Visible", True)
            End Get
        End Property

        Public ReadOnly Property Locked As Boolean
            Get
                Return Flag("Locked", False)
            End Get
        End Property

        Public ReadOnly Property EnterKeyBehavior As Boolean
            Get
                Return Flag("EnterKeyBehavior", False)
            End Get
        End Property

        Public ReadOnly Property Caption As String
            Get
                Return Text("Caption")
            End Get
        End Property

        Public ReadOnly Property ControlSource As String
            Get
                Return Text("ControlSource")
            End Get
        End Property

        Public ReadOnly Property RowSource As String
            Get
                Return Text("RowSource")
            End Get
        End Property

        Public ReadOnly Property OleClass As String
            Get
                Return Text("OleClass")
            End Get
        End Property

        Public ReadOnly Property SpecialEffect As Integer
            Get
                Return Number("SpecialEffect")
            End Get
        End Property

        Public ReadOnly Property TextAlign As Integer
            Get
                Return Number("TextAlign")
            End Get
        End Property

        Public ReadOnly Property ForeColor As Integer
            Get
                Return Number("ForeColor")
            End Get
        End Property

        Public ReadOnly Property BackColor As Integer
            Get
                Return Number("BackColor")
            End Get
        End Property

        ''' <summary>The pages of a tab control, the controls on a page, the buttons of an option group.</summary>
        Public ReadOnly Property Controls As Controls
            Get
                Return ControlsOf(False)
            End Get
        End Property
    End Class
End Namespace
