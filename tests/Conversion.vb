Imports System.Reflection

''' <summary>
''' Writes a stand-in database and drives the main window behind the licence check, calling the
''' window's own handlers and translate routines as btrans_Click joins them.
''' </summary>
Friend Class Conversion
    Public ReadOnly Folder As String
    Public ReadOnly Window As Evolution.frmMain

    ''' <summary>The modules hold their state from the program's start.</summary>
    Public Sub New(ByVal ParamArray objects As String())
        Evolution.modConversionEngine.chkDAO = True
        Evolution.modConversionEngine.ADOMode = False
        Evolution.modConversionEngine.InitStrings = False
        Folder = Path.Combine(Path.GetTempPath(), "evolution-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Folder & "Shop.mdb", "<Database>" & String.Join("", objects) & "</Database>")
        Window = New Evolution.frmMain()
        Window.dlgFind.FileName = Folder & "Shop.mdb"
        Window.txtName.Text = Window.dlgFind.FileName
        Window.txtPath.Text = Folder
    End Sub

    Public Shared Function Form(ByVal name As String, ByVal attributes As String, ByVal sections As String, Optional ByVal code As String = Nothing) As String
        Return "<Form Name=""" & name & """ " & attributes & ">" & sections &
            If(code Is Nothing, "", "<Module><![CDATA[" & code & "]]></Module>") & "</Form>"
    End Function

    Public Shared Function [Module](ByVal name As String, ByVal code As String) As String
        Return "<Module Name=""" & name & """><![CDATA[" & code & "]]></Module>"
    End Function

    ''' <summary>Calls one of the window's private handlers or routines.</summary>
    Public Sub Invoke(ByVal name As String)
        Dim method As MethodInfo = GetType(Evolution.frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        method.Invoke(Window, If(method.GetParameters().Length = 0, Nothing, New Object() {Window, EventArgs.Empty}))
    End Sub

    ''' <summary>Lists and selects the forms and modules, then converts them. A message box shown on
    ''' the way is closed and fails the run.</summary>
    Public Sub Convert(ByVal forms As String(), ByVal modules As String())
        Window.lbForms.Items.AddRange(forms)
        Window.lbModules.Items.AddRange(modules)
        For i As Integer = 0 To forms.Length - 1
            Window.lbForms.SetSelected(i, True)
        Next
        For i As Integer = 0 To modules.Length - 1
            Window.lbModules.SetSelected(i, True)
        Next
        Dim shown As New List(Of String)
        Using watch As New Timer With {.Interval = 300}
            AddHandler watch.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           shown.Add(box.Text)
                                           box.Close()
                                       Next
                                   End Sub
            watch.Start()
            Invoke("Translate_Forms")
            Invoke("Translate_Modules")
        End Using
        Assert.Empty(shown)
    End Sub

    Public Function Output(ByVal fileName As String) As String
        Return File.ReadAllText(Folder & fileName)
    End Function
End Class
