' Tests the HyDrawSystem object model without the host. They check that property sets are looked
' up by internal name, that members of a system are found by ID, and that value changes in
' components, their accessories and display properties are raised as events of the system holding
' them.
Imports HyDrawSystem

Public Class Lib_HyDrawSystem

    <Fact>
    Public Sub PropertySetIsLookedUpByInternalName()
        Dim props As New Properties
        props.AddProperty(New PropertySpec("ModelCode", "Model Code", "A1"))
        props.AddProperty(New PropertySpec("Flow", "Flow", "10"))
        ' Lookup ignores case: "modelcode" and "FLOW" find specs added as "ModelCode" and "Flow".
        ' A missing name gives Nothing rather than an exception.
        Assert.True(props.PropertyExists("modelcode"))
        Assert.Equal("10", props("FLOW").Value)
        Assert.Null(props("Pressure"))
        ' A spec of a name already there takes its place, in the same position.
        props.AddProperty(New PropertySpec("ModelCode", "Model Code", "B2"))
        Assert.Equal(2, props.PropertyCount)
        ' Index 0 still holds ModelCode, now with the new spec's value.
        Assert.Equal("B2", props(0).Value)
        props.RemoveProperty("Flow")
        Assert.False(props.PropertyExists("Flow"))
    End Sub

    <Fact>
    Public Sub SystemMembersAreFoundByItemID()
        Dim sys As New HyDSystem
        Dim comp As New Component
        comp.Symbol.ShapeID = "42"
        Dim conn As New Connection
        conn.Symbol.ShapeID = "43"
        sys.Components.Add(comp)
        sys.Connections.Add(conn)
        ' A Long 42 and a String "43" both match ShapeIDs held as strings, so the ID is compared
        ' as text.
        Assert.Same(comp, sys.GetItembyID(CLng(42)))
        Assert.Same(conn, sys.GetItembyID("43"))
        Assert.Null(sys.GetItembyID("44"))
        sys.RemoveItembyID("42")
        Assert.Null(sys.GetItembyID("42"))
        ' Removing by ID also takes the component out of the system's Components list.
        Assert.Equal(0, sys.Components.Count)
    End Sub

    <Fact>
    Public Sub ValueChangesOfMembersAreRaisedBySystem()
        Dim sys As New HyDSystem
        Dim comp As New Component
        Dim read As New Properties
        read.AddProperty(New PropertySpec("Flow", "Flow", "10"))
        ' A set read from the data base is held as ModelData, with the same specs.
        comp.ModelData = read
        Assert.IsType(Of ModelData)(comp.ModelData)
        comp.Symbol.ItemID = New PropertySpec("ItemID", "Item ID", "1")
        Dim acc As New Accessory With {.NameID = "AccessoryID0"}
        comp.Accessories.Add(acc)
        sys.Components.Add(comp)
        Dim sysAcc As New Accessory
        sys.Accessories.Add(sysAcc)

        Dim raised As New List(Of String)
        ' Handlers are added only after the whole system is built, so only the changes below are
        ' recorded.
        AddHandler sys.ObjectModelDataValeChanged, Sub(s, e) raised.Add("Model " & e.OldValue & ">" & e.PropertyChanged.Value)
        AddHandler sys.ObjectItemIDChanged, Sub(s, e) raised.Add("ItemID " & e.OldValue & ">" & e.PropertyChanged.Value)
        AddHandler sys.ObjectAccesryItemIDChanged, Sub(s, e) raised.Add("AccItemID " & e.AccessryChanged.NameID)
        AddHandler sys.SystemAccesryItemIDChanged, Sub(s, e) raised.Add("SysAccItemID")
        AddHandler sys.ObjectDisplayStateChanged, Sub(s, e) raised.Add("Display " & e.PropertyChanged.InternalName)
        read("Flow").Value = "12"
        ' Setting the same value again raises nothing; the expected list has a single "Model
        ' 10>12".
        read("Flow").Value = "12"
        comp.Symbol.ItemID.Value = "2"
        acc.ItemID.Value = "2.1"
        sysAcc.ItemID.Value = "S1"
        comp.Symbol.DisplayProperties.Add("Flow", "Flow", DisplayState.Hidden)
        comp.Symbol.DisplayProperties("Flow").Visible = DisplayState.Visible
        ' Events arrive in the order of the changes. A component's accessory raises
        ' ObjectAccesryItemIDChanged, while the system's own accessory raises
        ' SystemAccesryItemIDChanged. Adding "Flow" as Hidden and then making it Visible gives one
        ' display event.
        Assert.Equal({"Model 10>12", "ItemID 1>2", "AccItemID AccessoryID0", "SysAccItemID", "Display Flow"}, raised.ToArray())
        Assert.True(comp.Symbol.DisplayProperties.PropertyVisible("Flow"))
    End Sub

End Class
