Imports Toolkit
Imports Xunit

Public Class StringValueTests

    Private Enum Sample
        <StringValue("Non-Inventory")> Non_Inventory
        Plain
    End Enum

    <Fact>
    Public Sub StringValueRoundTripsThroughTheEnum()
        Assert.Equal("Non-Inventory", Sample.Non_Inventory.GetStringValue())
        Assert.Equal(Sample.Non_Inventory, "non-inventory".GetEnumValue(Of Sample)())
        Assert.Equal(Sample.Plain, "Plain".GetEnumValue(Of Sample)())
        Assert.Throws(Of ArgumentException)(Function() "nothing".GetEnumValue(Of Sample)())
    End Sub
End Class
