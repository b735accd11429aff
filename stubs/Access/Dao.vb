' Stand-in for DAO (see README.md). It answers the msysobjects queries that list the forms and
' modules of a stand-in database, as a DAO recordset would.
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Namespace DAO

    Public Class Database
        Private ReadOnly _root As XElement
        Private Shared ReadOnly ObjectsQuery As New Regex("^\s*select\s+\*\s+from\s+msysobjects\s+where\s+type\s*=\s*(?<type>-?\d+)\s*(?<order>order\s+by\s+name)?\s*$", RegexOptions.IgnoreCase)

        Friend Sub New(ByVal root As XElement)
            _root = root
        End Sub

        ''' <summary>Forms are rows of type -32768 and modules rows of type -32761.</summary>
        Public Function OpenRecordset(ByVal Name As String) As Recordset
            Dim match As Match = ObjectsQuery.Match(Name)
            ' Only msysobjects queries of this one shape run in this stub, and any type number
            ' other than the two below gives no rows; DAO runs any SQL it can parse.
            If Not match.Success Then Throw New ArgumentException("The stand-in database can't run: " & Name)
            Dim kind As String
            Select Case CInt(match.Groups("type").Value)
                Case -32768 : kind = "Form"
                Case -32761 : kind = "Module"
                Case Else : kind = ""
            End Select
            Dim names As New List(Of String)
            For Each element As XElement In _root.Elements()
                If element.Name.LocalName = kind Then names.Add(CStr(element.Attribute("Name")))
            Next
            If match.Groups("order").Success Then names.Sort(StringComparer.OrdinalIgnoreCase)
            Return New Recordset(names)
        End Function

        ''' <summary>
        ''' Close does nothing in this stub, unlike DAO, where a closed Database can't be used
        ''' again.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    ''' <summary>RecordCount counts the rows visited so far, as DAO does.</summary>
    Public Class Recordset
        Private ReadOnly _names As List(Of String)
        Private _position As Integer

        Friend Sub New(ByVal names As List(Of String))
            _names = names
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return _position >= _names.Count
            End Get
        End Property

        Public Sub MoveNext()
            _position += 1
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                Return Math.Min(_position + 1, _names.Count)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(_names(_position))
            End Get
        End Property
    End Class

    Public Class Fields
        Private ReadOnly _name As String

        Friend Sub New(ByVal name As String)
            _name = name
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As String) As Field
            Get
                If Not String.Equals(Index, "name", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Item not found in this collection: " & Index)
                Return New Field(_name)
            End Get
        End Property
    End Class

    Public Class Field
        Friend Sub New(ByVal value As Object)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As Object
    End Class
End Namespace
