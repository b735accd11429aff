''' <summary>The rules of the helpers shipped into converted projects that need no server.</summary>
Public Class CompatibilityTests

    <Fact>
    Public Sub EmptyQueryGivesNothingAndOnlyDBNullIsNull()
        Assert.Null(Evolution.modCompatibility.GetDataSet("", "Customers"))
        Assert.Null(Evolution.modCompatibility.GetDataSet("SELECT * FROM Customers", ""))
        Assert.True(Evolution.modCompatibility.IsNull(DBNull.Value))
        Assert.False(Evolution.modCompatibility.IsNull(Nothing))
    End Sub
End Class
