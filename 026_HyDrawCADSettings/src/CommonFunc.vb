' Holds shared module state and helpers: global objects used across forms, lineweight lookup by
' text, DPI scaling of form sizes, switching a named layer on or off, and lazily created data
' objects. acDoc must be assigned before ChangeSolinoidLayer is called, because that sub reads its
' database. Each Get function hands out one shared ComponentData or HyDrawGenData until the
' matching Dispose sub clears it. After that, the next Get builds a fresh object.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports System.Math
Imports HyDrawCAD_DataInterface
Imports HyDrawSystem
Imports System.Drawing.Printing
Imports System.Drawing

Module CommonFunc

    Public resManager As New RenneRo.ResManager
    Public acDoc As Document
    Public msgCaption As String
    Public oUtility As New HyDrawCAD2021_Utility.CUtility
    Public oConfig As New HyDrawCAD2021_Utility.Settings

    ''' <summary>
    ''' Metric and imperial lineweight labels, 24 each, in matching order, so an index found in one
    ''' list points at the same position in the other.
    ''' </summary>
    Public LineWeightMetric() As String = {"0.00", "0.05", "0.09", "0.13", "0.15", "0.18", "0.20", "0.25", "0.30", "0.35", "0.40", "0.50",
           "0.53", "0.60", "0.70", "0.80", "0.90", "1.00", "1.06", "1.20", "1.40",
           "1.58", "2.00", "2.11"}
    Public LineWeightImperial() As String = {"0.00", "0.002", "0.004", "0.005", "0.006", "0.007", "0.008", "0.010", "0.012", "0.014", "0.016", "0.020",
           "0.021", "0.024", "0.028", "0.031", "0.035", "0.039", "0.042", "0.047", "0.055",
           "0.062", "0.079", "0.083"}
    ''' <summary>
    ''' Returns the position of value in the chosen list, comparing as Doubles so that "0.250" finds
    ''' "0.25" at index 7. No match returns 0, the same as "0.00", and text that cannot convert to
    ''' Double throws.
    ''' </summary>
    Public Function GetLineWeightindex(ByVal value As String, Optional ByVal isMetric As Boolean = True) As Integer
        Dim iLWtIndex As Integer
        Dim dLineValue As Double
        Dim iStartLoc, iEndLoc As Integer
        Dim bMatchFound As Boolean

        If isMetric Then
            iStartLoc = 0
            iEndLoc = LineWeightMetric.Length - 1
            For iLWtIndex = iStartLoc To iEndLoc
                dLineValue = value
                bMatchFound = dLineValue.Equals(CDbl(LineWeightMetric(iLWtIndex)))
                If bMatchFound Then
                    Return iLWtIndex
                End If
            Next
        Else
            iStartLoc = 0
            iEndLoc = LineWeightImperial.Length - 1
            For iLWtIndex = iStartLoc To iEndLoc
                dLineValue = value
                bMatchFound = dLineValue.Equals(CDbl(LineWeightImperial(iLWtIndex)))
                If bMatchFound Then
                    Return iLWtIndex
                End If
            Next
        End If

        Return 0   'default return
    End Function


    ''' <summary>
    ''' Scales a size by the form's horizontal DPI against 96, so at 144 DPI a value of 10 becomes
    ''' 15. A missing form returns Value unchanged, and a failure inside the Try returns 0, the
    ''' function's default.
    ''' </summary>
    Public Function ChangeDimValueAccordingToDPI(Value As Double, CurrentForm As System.Windows.Forms.Form) As Double
        Try
            If Not CurrentForm Is Nothing Then
                Dim gCurrentGraphics As Graphics = CurrentForm.CreateGraphics()
                Dim dpiRatio As Double = gCurrentGraphics.DpiX / 96
                ChangeDimValueAccordingToDPI = Value * dpiRatio
                gCurrentGraphics.Dispose()
            Else
                Return Value
            End If
        Catch ex As System.Exception
        End Try
    End Function

    Public Sub ChangeSolinoidLayer(ByVal LayerName As String, ByVal IsVisible As Boolean)
        'shows or hides the solenoid layer, creating it if it is missing

        Dim db As Database = acDoc.Database
        ' Any failure aborts the transaction, so neither the visibility change nor a new layer is
        ' saved.
        Dim acTrans As Transaction = db.TransactionManager.StartTransaction()
        Try
            Dim bLayerFound As Boolean = False
            Dim oLayerTable As LayerTable = acTrans.GetObject(db.LayerTableId, OpenMode.ForRead)
            Dim oLayerTableRecord As LayerTableRecord

            For Each oLayerId As ObjectId In oLayerTable
                oLayerTableRecord = acTrans.GetObject(oLayerId, OpenMode.ForRead)
                ' The name match is case-sensitive, unlike the layer lookup in the color cell.
                If (oLayerTableRecord.Name = LayerName) Then
                    bLayerFound = True
                    oLayerTableRecord.UpgradeOpen()
                    oLayerTableRecord.IsOff = Not IsVisible
                    Exit For
                End If
            Next oLayerId

            ' A missing layer is created yellow with a 0.25 mm lineweight, already in the
            ' requested on/off state.
            If Not bLayerFound Then
                oLayerTable.UpgradeOpen()
                oLayerTableRecord = New LayerTableRecord()
                oLayerTableRecord.Name = LayerName
                oLayerTableRecord.Color = Autodesk.AutoCAD.Colors.Color.FromColor(System.Drawing.Color.Yellow)
                oLayerTableRecord.LineWeight = LineWeight.LineWeight025
                oLayerTableRecord.IsOff = Not IsVisible
                oLayerTable.Add(oLayerTableRecord)
                acTrans.AddNewlyCreatedDBObject(oLayerTableRecord, True)
            End If
            acTrans.Commit()
        Catch ex As System.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try
    End Sub

    Public Sub UpdatesForCAD2018(NewDatapath As String, NewSubSyspath As String)
        ' Uses its own ComponentData rather than the shared one, and disposes it even if the
        ' update throws.
        Dim objCompNew As New ComponentData
        Try
            objCompNew.UpdatetoCAD2018(NewDatapath)
        Finally
            objCompNew.Dispose()
            objCompNew = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Backs GetComponentDataObject; it is Nothing until first requested and again after
    ''' DisposeComponentDataObject.
    ''' </summary>
    Dim dataComponent As ComponentData
    Public Function GetComponentDataObject() As ComponentData
        If dataComponent Is Nothing Then
            dataComponent = New ComponentData
        End If
        Return dataComponent
    End Function

    Public oHydrawGenData As HyDrawGenData
    ''' <summary>
    ''' Creates the shared HyDrawGenData on first call. Because the field is public, a value
    ''' assigned to it directly is returned as is.
    ''' </summary>
    Public Function GetHyDrawGenData() As HyDrawGenData
        If oHydrawGenData Is Nothing Then
            oHydrawGenData = New HyDrawGenData
        End If
        Return oHydrawGenData
    End Function

    Public Sub DisposeComponentDataObject()
        If Not dataComponent Is Nothing Then
            dataComponent.Dispose()
            dataComponent = Nothing
        End If
    End Sub

    Public Sub DisposeHyDrawGenData()
        If Not oHydrawGenData Is Nothing Then
            oHydrawGenData.Dispose()
            oHydrawGenData = Nothing
        End If
    End Sub

    Public dispSettings As DisplaySettings
End Module
