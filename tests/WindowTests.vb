''' <summary>The list buttons and the evaluation state, through the windows' handlers.</summary>
<Collection("Main window")>
Public Class WindowTests

    <Fact>
    Public Sub SelectAllThenClearAll()
        ' No database is given, since only the two list boxes are used.
        Dim run As New Conversion()
        run.Window.lbForms.Items.AddRange({"Customers", "Orders"})
        run.Window.lbModules.Items.AddRange({"modData", "modUtils"})

        ' Select all picks every item in both lists, two forms and two modules, and clear all then
        ' leaves both lists with none selected.
        run.Invoke("bAll_Click")
        Assert.Equal(2, run.Window.lbForms.SelectedItems.Count)
        Assert.Equal(2, run.Window.lbModules.SelectedItems.Count)
        run.Invoke("bClear_Click")
        Assert.Equal(0, run.Window.lbForms.SelectedItems.Count)
        Assert.Equal(0, run.Window.lbModules.SelectedItems.Count)
    End Sub

    <Fact>
    Public Sub AboutShowsTheEvaluationVersionAndTitleShowsTrial()
        Dim about As New Evolution.frmAbout()
        ' The load handler is not public, so it is invoked by reflection with the form as sender
        ' and empty event arguments.
        about.GetType().GetMethod("frmAbout_Load", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(about, {about, EventArgs.Empty})
        Assert.Equal("Evolution Access Converter 1.2 Evaluation Version", about.Label1.Text)

        Dim run As New Conversion()
        ' Unlock checking on a fresh window gives a trial title and leaves the program locked.
        run.Invoke("Check_Unlock")
        Assert.EndsWith("Trial Version", run.Window.Text)
        Assert.False(Evolution.Main.AppUnlocked)
    End Sub
End Class
