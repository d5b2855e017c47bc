Imports Xunit

Public Class ItemPropertyManagerTest
    <Fact>
    Public Sub SetsGetsAndErasesProperties()
        Dim Props() As ItemProperty = {}
        SetProp(Props, "Colour", "red")
        SetProp(Props, "Size", "large")
        ' Setting Colour again replaces its value in place, so the names keep their first order
        ' and each name appears once.
        SetProp(Props, "Colour", "blue")
        Assert.Equal({"Colour", "Size"}, Props.Select(Function(Item) Item.Name))
        Assert.Equal("blue", GetProp(Props, "Colour"))
        ' Reading a name that was never set gives Nothing.
        Assert.Null(GetProp(Props, "Weight"))

        ' Erasing a name that is missing must leave the other entries as they were.
        EraseProp(Props, "Weight")
        EraseProp(Props, "Colour")
        Assert.Null(GetProp(Props, "Colour"))
        Assert.Equal("large", GetProp(Props, "Size"))
    End Sub
End Class
