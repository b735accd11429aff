' Stand-in for Microsoft Access, which can't be had here (see README.md). It reads a stand-in
' database: an XML file holding forms and modules, and answers the calls that Evolution makes.
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Access

    Public Enum AcFormView
        acNormal = 0
        acDesign = 1
    End Enum

    Public Enum AcObjectType
        acForm = 2
        acModule = 5
    End Enum

    Public Enum AcCloseSave
        acSavePrompt = 0
        acSaveYes = 1
        acSaveNo = 2
    End Enum

    Public Enum AcSection
        acDetail = 0
        acHeader = 1
        acFooter = 2
    End Enum

    Public Class Application
        Private _database As XElement
        Private ReadOnly _forms As New Forms
        Private ReadOnly _modules As New Modules

        Public Sub New()
            DoCmd = New DoCmd(Me)
        End Sub

        ''' <summary>
        ''' Setting Visible only stores the value in this stub; in Access it shows or hides the
        ''' application window.
        ''' </summary>
        Public Property Visible As Boolean

        Public ReadOnly Property DoCmd As DoCmd

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The forms opened with DoCmd.OpenForm.</summary>
        Public ReadOnly Property Forms As Forms
            Get
                Return _forms
            End Get
        End Property

        ''' <summary>The standard modules opened with DoCmd.OpenModule, in that order.</summary>
        Public ReadOnly Property Modules As Modules
            Get
                Return _modules
            End Get
        End Property

        ''' <summary>Throws when the file is not a stand-in database.</summary>
        Public Sub OpenCurrentDatabase(ByVal filepath As String)
            Dim root As XElement = XDocument.Load(filepath).Root
            If root.Name.LocalName <> "Database" Then
                Throw New InvalidOperationException(filepath & " is not a database.")
            End If
            _database = root
        End Sub

        Public Sub CloseCurrentDatabase()
            _database = Nothing
            _forms.Clear()
            _modules.Clear()
        End Sub

        ''' <summary>No process stands behind the stand-in, so quitting closes its database.</summary>
        Public Sub Quit()
            CloseCurrentDatabase()
        End Sub

        ''' <summary>Nothing when no database is open.</summary>
        Public Function CurrentDb() As DAO.Database
            If _database Is Nothing Then Return Nothing
            Return New DAO.Database(_database)
        End Function

        Friend Function FindObject(ByVal kind As String, ByVal name As String) As XElement
            If _database IsNot Nothing Then
                For Each element As XElement In _database.Elements(kind)
                    If String.Equals(CStr(element.Attribute("Name")), name, StringComparison.OrdinalIgnoreCase) Then Return element
                Next
            End If
            Throw New ArgumentException("The " & kind.ToLower & " '" & name & "' doesn't exist in the database.")
        End Function
    End Class

    Public Class DoCmd
        Private ReadOnly _app As Application

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        Public Sub OpenForm(ByVal FormName As String, Optional ByVal View As AcFormView = AcFormView.acNormal)
            ' The View argument is ignored, whereas Access opens the form in the view given, and
            ' each call adds another Form even when a form of that name is already open, whereas
            ' Access keeps one open instance of a form in Forms.
            _app.Forms.Add(New Form(_app.FindObject("Form", FormName)))
        End Sub

        Public Sub OpenModule(ByVal ModuleName As String)
            Dim element As XElement = _app.FindObject("Module", ModuleName)
            _app.Modules.Add(New [Module](CStr(element.Attribute("Name")), element.Value))
        End Sub

        Public Sub Close(ByVal ObjectType As AcObjectType, ByVal ObjectName As String, Optional ByVal Save As AcCloseSave = AcCloseSave.acSavePrompt)
            ' Save is ignored, since nothing is written back to the file; Access saves, discards
            ' or prompts for changes as Save asks.
            If ObjectType = AcObjectType.acForm Then
                _app.Forms.Remove(ObjectName)
            Else
                _app.Modules.Remove(ObjectName)
            End If
        End Sub
    End Class

    ''' <summary>Open forms, found by name.</summary>
    Public Class Forms
        Inherits NamedList(Of Form)

        Protected Overrides Function KeyOf(ByVal item As Form) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>Open standard modules, found by position or by name.</summary>
    Public Class Modules
        Inherits NamedList(Of [Module])

        Protected Overrides Function KeyOf(ByVal item As [Module]) As String
            Return item.Name
        End Function
    End Class

    Public MustInherit Class NamedList(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)

        Protected MustOverride Function KeyOf(ByVal item As T) As String

        ''' <summary>Throws for a position or a name that is not open.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal Index As Object) As T
            Get
                If TypeOf Index Is String Then
                    For Each entry As T In Me
                        If String.Equals(KeyOf(entry), CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return entry
                    Next
                    Throw New ArgumentException("'" & CStr(Index) & "' is not open.")
                End If
                Return MyBase.Item(CInt(Index))
            End Get
        End Property

        Friend Overloads Sub Remove(ByVal name As String)
            For i As Integer = Count - 1 To 0 Step -1
                If String.Equals(KeyOf(MyBase.Item(i)), name, StringComparison.OrdinalIgnoreCase) Then RemoveAt(i)
            Next
        End Sub
    End Class
End Namespace
