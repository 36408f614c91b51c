' Handles two model data buttons raised by the property grid. The configure handler gives the
' selected component to a configurator, copies the returned values back into the component's model
' data, then reassigns the grid's selection. The fetch handler passes the current selection to
' ModelDataFetch.
Imports HyDrawSystem
Imports HyDrawCAD2021_Utility
Imports System.Windows.Forms
Imports HyDrawCommonFunction
Imports RenneRo

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl

    Private Sub HyDrawPropertyGrid_ModelDataConfigureCartridge(sender As Object, e As EventArgs) Handles HyDrawPropertyGrid.ModelDataConfigureCartridge

        Dim crtObj As Object = HyDrawPropertyGrid.SelectedObject

        If crtObj IsNot Nothing Then
            If (TypeOf (crtObj) Is HyDrawSystem.Component) Then
                Dim mConfig As HyDrawCAD_DataInterface.FModelCodeConfigurator
                Dim valueCollection As ModelData
                Dim propertyItem As PropertySpec

                HyDrawCAD_DataInterface.FModelCodeConfigurator.SetResourceManager(resManager)
                mConfig = New HyDrawCAD_DataInterface.FModelCodeConfigurator

                ' If the configurator returns Nothing, no model data is changed.
                valueCollection = mConfig.SelectComponent(crtObj, DrgSetting.DrawingUnit, HyDrawLicenceSerialNo, HyDrawVersionNo)

                If valueCollection IsNot Nothing Then
                    For Each propertyItem In valueCollection

                        ' Model data is reached through late binding because crtObj is typed
                        ' Object.
                        For i As Integer = 0 To crtObj.modeldata.count - 1

                            ' Values are matched by InternalName, and blank values are skipped.
                            ' For example, a returned "Length" of "250" replaces the stored value,
                            ' but "  " keeps it. If two returned items share a name, the later one
                            ' wins.
                            If _
                         propertyItem.InternalName = crtObj.modeldata.Item(i).InternalName _
                         And propertyItem.Value.Trim() <> String.Empty Then

                                crtObj.modeldata.Item(i).Value = propertyItem.Value

                            End If

                        Next

                    Next
                End If

            End If
        End If
        HyDrawPropertyGrid.SelectedObject = crtObj

        If crtObj Is Nothing OrElse crtObj.InternalProperties.Item("DataSource") Is Nothing Then
            HyDrawPropertyGrid.ModelSaveButtonEnabled = True
        Else
            If crtObj.InternalProperties.Item("DataSource").Value = "0" Then
                HyDrawPropertyGrid.ModelSaveButtonEnabled = True
            Else
                HyDrawPropertyGrid.ModelSaveButtonEnabled = False
            End If
        End If

        HyDrawPropertyGrid.ModelSaveButtonEnabled = False

        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()
        Application.DoEvents()


    End Sub


    Private Sub HyDrawPropertyGrid_ModelDataFetchButtonClick(sender As Object, e As EventArgs) Handles _
        HyDrawPropertyGrid.ModelDataFetchButtonClick

        ' The selection is passed on as it is, even when nothing is selected.
        ModelDataFetch(HyDrawPropertyGrid.SelectedObject)

    End Sub

End Class
