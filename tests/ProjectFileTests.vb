''' <summary>The project file, written after the conversion and the support files.</summary>
<Collection("Main window")>
Public Class ProjectFileTests

    <Fact>
    Public Sub ListsEveryFileWritten()
        ' One form with a single control, and a module whose three lines are joined with line
        ' feeds.
        Dim run As New Conversion(
            Conversion.Form("Customers", "", "<Section Name=""Detail"" Height=""600""><Control Name=""lblName"" ControlType=""100"" Width=""900"" Height=""300"" /></Section>"),
            Conversion.Module("modUtils", "Public Sub Beeps()" & vbLf & "    Beep" & vbLf & "End Sub"))
        ' Conversion runs first so that the form and module files exist before the project file is
        ' written.
        run.Convert({"Customers"}, {"modUtils"})
        ' As btrans_Click does: the support files are copied from beside the program first.
        For Each support As String In {"modCompatibility.vb", "App.config"}
            ' Overwrite is on, so a file left from an earlier run does not make the copy fail.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, support), run.Folder & support, True)
        Next
        ' The project is named Shop, and generation must report success.
        Assert.True(Evolution.Main.GenerateProjectFiles(New ArrayList({"Customers"}), New ArrayList({"modUtils"}), run.Folder, "Shop"))

        Dim project As String = run.Output("shop.vbproj")
        ' The project file name and both project names come out in lower case, so Shop becomes
        ' shop.
        Assert.Contains("AssemblyName = ""shop""", project)
        Assert.Contains("RootNamespace = ""shop""", project)
        For Each written As String In {"Customers.vb", "Customers.Designer.vb", "modUtils.vb", "modCompatibility.vb"}
            ' Each file must exist on disk and be listed by its RelPath in the project.
            Assert.True(File.Exists(run.Folder & written), written)
            Assert.Contains("RelPath = """ & written & """", project)
        Next
    End Sub
End Class
