''' <summary>
''' The model code configurator that the property palette (021) opens for a component: the
''' component's model data as rows of property and value, in which the options of the configured
''' model (its model code and the values that come with it) are entered. OK gives them back; a
''' value left blank keeps the component's own. The manufacturers' configurators on the internet
''' cannot be reached from here, so nothing is fetched from them.
''' </summary>
Public Class FModelCodeConfigurator
    Inherits System.Windows.Forms.Form

    Private Shared oResManager As RenneRo.ResManager
    Friend WithEvents Grid As New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .RowHeadersVisible = False,
                                                     .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Friend WithEvents OK_Button As New Button With {.Name = "OK_Button", .Text = "OK", .DialogResult = DialogResult.OK}
    Friend WithEvents Cancel_Button As New Button With {.Name = "Cancel_Button", .Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Shared Sub SetResourceManager(ByVal oResourceManager As RenneRo.ResManager)
        oResManager = oResourceManager
    End Sub

    Public Sub New()
        Dim Buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        Buttons.Controls.AddRange({Cancel_Button, OK_Button})
        Controls.Add(Grid)
        Controls.Add(Buttons)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Grid.Columns.Add("PropertyName", "Property")
        Grid.Columns.Add("PropertyValue", "Value")
        Grid.Columns(0).ReadOnly = True
        StartPosition = FormStartPosition.CenterParent
        Text = oResManager.GetString("ModelCodeConfigurator")
    End Sub

    ''' <summary>
    ''' The component's model data with the values entered, or Nothing when the dialog is cancelled.
    ''' </summary>
    Public Function SelectComponent(ByVal oComponent As HyDrawSystem.ComponentBase, ByVal DrawingUnit As HyDrawCAD2021_Utility.Settings.EnumUnitType,
                                    ByVal SerialNo As String, ByVal VersionNo As String) As HyDrawSystem.ModelData
        For Each p As HyDrawSystem.PropertySpec In oComponent.ModelData
            Grid.Rows(Grid.Rows.Add(p.Name, p.Value)).Tag = p
        Next
        If ShowDialog() <> DialogResult.OK Then Return Nothing
        Dim oModelData As New HyDrawSystem.ModelData
        For Each Row As DataGridViewRow In Grid.Rows
            Dim p As HyDrawSystem.PropertySpec = Row.Tag
            oModelData.AddProperty(New HyDrawSystem.PropertySpec(p.InternalName, p.Name, If(CStr(Row.Cells(1).Value), "")))
        Next
        Return oModelData
    End Function

End Class
