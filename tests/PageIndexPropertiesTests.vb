Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports LorvoNia

Public Class PageIndexPropertiesTests

    Private Shared Function SelriNexProperties(ByVal element As IGroupElement) As IPropertySet
        ' The custom property is read as the set holding SelriNexProperties, the level above
        ' PageIndexProperties.
        Return CType(CType(element, IElementProperties).CustomProperty, IPropertySet).GetProperty("SelriNexProperties")
    End Function

    <Fact>
    Public Sub PageIndexPropertiesAreAddedFoundAndRemovedOnAGroupElement()
        Dim manager As New LorvoNiaManager
        Dim element As IGroupElement = New GroupElement
        Assert.False(manager.IsPageIndexElement(element))

        ' The defaults start with no data frame chosen ("<None>").
        Dim props As IPropertySet = manager.MakePageIndexProperties()
        Assert.Equal("<None>", props.GetProperty("DataFrameName"))
        Assert.Equal(2, props.GetProperty("Version"))
        manager.AddPageIndexProperties(element, props)
        Assert.True(manager.IsPageIndexElement(element))
        ' The added set is stored as the same instance, not a copy, so later changes to props show
        ' on the element.
        Assert.Same(props, SelriNexProperties(element).GetProperty("PageIndexProperties"))

        manager.RemovePageIndexProperties(element)
        Assert.False(manager.IsPageIndexElement(element))
        ' Removing leaves an empty SelriNexProperties set in place rather than deleting it.
        Assert.Equal(0, SelriNexProperties(element).Count)
    End Sub

    <Fact>
    Public Sub OtherCustomPropertiesSurviveAndNonSetValuesAreNotPageIndexProperties()
        Dim manager As New LorvoNiaManager
        Dim element As IGroupElement = New GroupElement
        Dim custom As IPropertySet = New PropertySet
        custom.SetProperty("Other", 1)
        ' An existing custom property set is reused rather than replaced, so the "Other" entry is
        ' still there after adding.
        CType(element, IElementProperties).CustomProperty = custom
        manager.AddPageIndexProperties(element, manager.MakePageIndexProperties())
        Assert.Equal(1, custom.GetProperty("Other"))
        Assert.True(manager.IsPageIndexElement(element))

        ' IsPageIndexElement needs PageIndexProperties to be a property set, and the custom
        ' property itself to be one too. A string at either level returns False.
        SelriNexProperties(element).SetProperty("PageIndexProperties", "not a set")
        Assert.False(manager.IsPageIndexElement(element))
        CType(element, IElementProperties).CustomProperty = "not a set"
        Assert.False(manager.IsPageIndexElement(element))
    End Sub

End Class
