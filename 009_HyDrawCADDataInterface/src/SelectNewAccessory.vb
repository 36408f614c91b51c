' Shows a modal dialog for picking a component type and builds a new Accessory for it. A caller
' runs SelectAccessory on an instance, which creates a second form, gives it a ComponentData and
' the application type, and shows it modally in AutoCAD. When that returns OK, the built accessory
' is added to the caller's collection and kept for GetAddedAccessory. On Load the form resolves
' the application ID and restores the last radio choice, whose CheckedChanged handler fills the
' list. OK turns the selected type's custom property table into ModelData, then releases the
' ComponentData.
Imports HyDrawCAD2021_Utility
Imports RenneRo
Imports VESTDataGridViewAutoFilter
Imports HyDrawSystem


Public Class SelectNewAccessory

    ' <summary>
    '     Variable declared
    ' <summary>

    Private AppID As Integer
    Private appType As String
    Private dataComponent As ComponentData
    Private oAccessory As Accessory
    Private oNewAccessory As Accessory

    ''' <summary>
    ''' Shared by all instances and read by the constructor, so SetResourceManager must run before
    ''' any form is created.
    ''' </summary>
    Private Shared resManager As ResManager


    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)

        resManager = oResourceManager

    End Sub
#Region "Form Events"
    Private Sub OK_Button_Click( _
            ByVal sender As Object, ByVal e As System.EventArgs) Handles ButOk.Click

        Dim acadname As String = String.Empty
        Dim oAcadSettings As HyDrawCAD2021_Utility.Settings
        oAcadSettings = CUtility.ReadData(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        ' Both the selected text and the AppID set during Load are needed to resolve the type ID.
        Dim CompTypeID As Integer = dataComponent.GetCompTypeIDFromCompType(LSAccCompType.SelectedItem.ToString(), AppID)

        Dim objmodelSpec As HyDrawSystem.PropertySpec
        Dim dtModelSpec As DataTable
        ' The property table is filtered by the drawing unit taken from the active document's
        ' settings, which are released right after this call.
        dtModelSpec = dataComponent.GetCompCustProperty(CStr(CompTypeID), oAcadSettings.DrawingUnit)

        oAcadSettings = Nothing
        Dim AccessoryModelData As ModelData = New ModelData

        ' Each row becomes one hidden PropertySpec with an empty value, added in row order, so a
        ' table with three rows yields three properties.
        If (dtModelSpec.Rows.Count > 0) Then
            For propertyIndex As Integer = 0 To dtModelSpec.Rows.Count - 1

                objmodelSpec = New HyDrawSystem.PropertySpec
                objmodelSpec.Displayable = False
                objmodelSpec.InitalValue = String.Empty
                objmodelSpec.ShowList = False
                ' The internal name and display name are read by column position (1 and 2), while
                ' the other values are read by column name.
                objmodelSpec.InternalName = CType(dtModelSpec.Rows(propertyIndex)(1), String)
                objmodelSpec.Name = CType(dtModelSpec.Rows(propertyIndex)(2), String)
                objmodelSpec.Value = String.Empty
                objmodelSpec.SortKey = CInt(dtModelSpec.Rows(propertyIndex)("SortKey"))
                objmodelSpec.Datatype = CType(CInt(dtModelSpec.Rows(propertyIndex)("PropertyDataType")), HyDrawSystem.PropertySpec.EnumDataType)
                objmodelSpec.UnitCategory = CInt(dtModelSpec.Rows(propertyIndex)("UnitCategory"))

                ' Only list-typed properties get a value list.
                If (objmodelSpec.Datatype = HyDrawSystem.PropertySpec.EnumDataType.List) Then
                    objmodelSpec.ShowList = True
                End If

                AccessoryModelData.AddProperty(objmodelSpec)
            Next propertyIndex

        End If

        oAccessory = New Accessory
        oAccessory.ModelData = AccessoryModelData
        oAccessory.ComponentType = LSAccCompType.SelectedItem.ToString()
        oAccessory.Application = appType
        oAccessory.ComponentCode = CType(dataComponent.GetComponentCodeFromComponentType(oAccessory.ComponentType), String)
        ' Disposing here leaves the field as Nothing, so the FormClosed handler skips a second
        ' dispose.
        dataComponent.Dispose()
        dataComponent = Nothing
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click( _
            ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SelectAccessory_FormClosed( _
        ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' This releases the ComponentData on Cancel or a window close, where OK did not release
        ' it.
        If (Not dataComponent Is Nothing) Then
            dataComponent.Dispose()
            dataComponent = Nothing
        End If


    End Sub



    Private Sub SelectAccessory_Load( _
        ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim oHyDrawDBData As New HyDrawGenData()

        ' AppID must be known before a radio button is checked, because both CheckedChanged
        ' handlers query by it.
        AppID = oHyDrawDBData.GetApplicationID(appType)
        oHyDrawDBData.Dispose()
        oHyDrawDBData = Nothing


        ' Setting Checked raises CheckedChanged, which fills the list and writes the same choice
        ' back to settings.
        If My.Settings.AddNewAccessory Then
            Me.RbtnAccessory.Checked = True
        Else
            Me.RbtnComponent.Checked = True
        End If


    End Sub
#End Region


#Region "Methods"
    Public Function SelectAccessory(ByRef Accesories As Accessories, _
                    ByVal ApplicationType As String) As Boolean

        ' <summary>
        '     Variable declared
        ' <summary>

        Dim frm As New SelectNewAccessory()
        ' The new form's private fields can be set here because this code is inside the same
        ' class.
        frm.dataComponent = New ComponentData()
        frm.appType = ApplicationType

        If (Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm) = Windows.Forms.DialogResult.OK) Then
            ' The suffix is the count before adding, so with two existing accessories the new one
            ' is named "AccessoryID2".
            frm.oAccessory.NameID = "AccessoryID" & Accesories.Count

            If (Not frm.oAccessory Is Nothing) Then
                Accesories.Add(frm.oAccessory, False)
            End If

            ' This is stored on the calling instance, not on frm, so GetAddedAccessory must be
            ' called on the same instance that ran SelectAccessory.
            oNewAccessory = frm.oAccessory

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing until a SelectAccessory call on this instance has been confirmed with OK.
    ''' </summary>
    Public Function GetAddedAccessory() As Accessory

        Return oNewAccessory

    End Function
#End Region
    Private Sub LSAccCompType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSAccCompType.SelectedIndexChanged

        ' OK is usable only while a component type is selected.
        If LSAccCompType.SelectedItem Is Nothing Then
            ButOk.Enabled = False
        Else
            ButOk.Enabled = True

        End If

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Sub SelectNewAccessory_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub

    Private Sub RbtnAccessory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbtnAccessory.CheckedChanged

        If (RbtnAccessory.Checked = True) Then
            ' This loads the accessory types for the application; if the table is Nothing, the
            ' list is left empty.
            Dim dt As DataTable = dataComponent.GetComponentTypeAcce(AppID)

            Me.LSAccCompType.Items.Clear()
            If Not dt Is Nothing Then
                For Count As Integer = 0 To dt.Rows.Count - 1
                    Me.LSAccCompType.Items.Add(dt.Rows(Count).Item("ComponentType"))
                Next
                dt.Dispose()
            End If
            dt = Nothing

            ' The mode is saved so the next time the dialog opens it starts in the same mode.
            My.Settings.AddNewAccessory = True
            My.Settings.Save()
        End If
    End Sub

    Private Sub RbtnComponent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RbtnComponent.CheckedChanged

        If (RbtnComponent.Checked = True) Then

            Me.LSAccCompType.Items.Clear()

            ' This lists the component types for the application, with the symbol flag passed as
            ' False.
            Dim dt As DataTable = dataComponent.GetComponentTypesWithSymbol(AppID, False)

            For Count As Integer = 0 To dt.Rows.Count - 1
                Me.LSAccCompType.Items.Add(dt.Rows(Count).Item("ComponentType"))
            Next
            dt.Dispose()
            dt = Nothing

            My.Settings.AddNewAccessory = False
            My.Settings.Save()

        End If
    End Sub
End Class
