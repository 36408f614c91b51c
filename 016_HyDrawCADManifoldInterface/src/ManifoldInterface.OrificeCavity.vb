' Turns the hydraulic system's orifice items into cavity records and adds them to the manifold
' object, with helpers for merging and classifying valve data. addOrificeCavity walks
' hydSysOrifice inside one AutoCAD transaction. For each orifice it reads model data, resolves the
' orifice's drawing block from the handle kept in its ShapeID, and gathers accessories and linked
' documents from that block before passing the cavity to ObjManifold.AddCavity. MergeProps folds a
' cover's valve properties into an insert's. The slip-in and solenoid checks classify component
' type strings. acDoc, hydSysOrifice, drgSettig, ObjManifold and oResManager are class members
' shared by this code.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports VESTManifoldObject
Imports Autodesk.AutoCAD.Windows
Imports RenneRo
Imports System.ComponentModel
Imports HyDrawCAD_InsertSymbol
Imports HyDrawCAD_CommonFunction
Imports HyDrawSystem
Imports SelsaRen

Partial Public Class ManifoldInterface

    ''' <summary>
    ''' Changes InsertProp in place and returns that same object, leaving CoverProp untouched.
    ''' Description, model code and part number become "insert|cover"; for example "A" and "B" give
    ''' "A|B", and an empty cover value gives "A|". The insert's other fields are kept, and the
    ''' cover's other fields are dropped.
    ''' </summary>
    Private Function MergeProps(ByVal InsertProp As Cavity.ValveProperty, ByVal CoverProp As Cavity.ValveProperty) As Cavity.ValveProperty
        InsertProp.Description = InsertProp.Description & "|" & CoverProp.Description
        InsertProp.ModelCode = InsertProp.ModelCode & "|" & CoverProp.ModelCode
        InsertProp.PartNumber = InsertProp.PartNumber & "|" & CoverProp.PartNumber
        ' Each linked CAD file is copied field by field into a new Documents object, so the merged
        ' list holds fresh items. Insert entries come first, followed by cover entries.
        Dim CADFileList As New Collection, LinkedDoc As Cavity.Documents
        For Each LinkedDoc0 In InsertProp.LinkedCADFiles
            LinkedDoc = New Cavity.Documents
            LinkedDoc.FileName = LinkedDoc0.FileName
            LinkedDoc.FolderPath = LinkedDoc0.FolderPath
            LinkedDoc.Description = LinkedDoc0.Description
            CADFileList.Add(LinkedDoc)
        Next
        For Each LinkedDoc0 In CoverProp.LinkedCADFiles
            LinkedDoc = New Cavity.Documents
            LinkedDoc.FileName = LinkedDoc0.FileName
            LinkedDoc.FolderPath = LinkedDoc0.FolderPath
            LinkedDoc.Description = LinkedDoc0.Description
            CADFileList.Add(LinkedDoc)
        Next
        Dim DocList As New Collection
        For Each LinkedDoc0 In InsertProp.LinkedDocs
            LinkedDoc = New Cavity.Documents
            LinkedDoc.FileName = LinkedDoc0.FileName
            LinkedDoc.FolderPath = LinkedDoc0.FolderPath
            LinkedDoc.Description = LinkedDoc0.Description
            DocList.Add(LinkedDoc)
        Next
        For Each LinkedDoc0 In CoverProp.LinkedDocs
            LinkedDoc = New Cavity.Documents
            LinkedDoc.FileName = LinkedDoc0.FileName
            LinkedDoc.FolderPath = LinkedDoc0.FolderPath
            LinkedDoc.Description = LinkedDoc0.Description
            DocList.Add(LinkedDoc)
        Next
        ' The insert's collections are replaced only after all four loops have read the original
        ' lists.
        InsertProp.LinkedCADFiles = CADFileList
        InsertProp.LinkedDocs = DocList
        Return InsertProp
    End Function

    Private Function IsSlipInInsertSymbol(ByVal ComponentTypeGroup As String) As Boolean
        ' Or evaluates both sides. Any group name containing "Insert" (case-sensitive) returns
        ' True. A Nothing argument fails the equality test and then throws NullReferenceException
        ' on Contains.
        If ComponentTypeGroup = "SlipinCartridgeInsert" Or ComponentTypeGroup.Contains("Insert") Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function IsSlipInCoverSymbol(ByVal ComponentTypeGroup As String) As Boolean
        ' Same test as the insert check, but for names containing "Cover". A Nothing argument also
        ' throws on Contains.
        If ComponentTypeGroup = "SlipinCartridgeCover" Or ComponentTypeGroup.Contains("Cover") Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' All orifices are read in one transaction. An AutoCAD runtime exception aborts it, but
    ''' cavities already handed to ObjManifold.AddCavity stay there because that object lives
    ''' outside the transaction. Other exception types propagate after Finally disposes the
    ''' transaction.
    ''' </summary>
    Private Sub addOrificeCavity()
        Dim myTrans As Transaction = acDoc.TransactionManager.StartTransaction()
        Try
            '//add orifice data
            Dim OrificeCavity As Cavity
            For iOri = 0 To hydSysOrifice.Count - 1
                OrificeCavity = New Cavity
                OrificeCavity.IsFootPrint = hydSysOrifice.Item(iOri).InternalProperties("IsFootPrint").Value
                OrificeCavity.IsOrifice = hydSysOrifice.Item(iOri).InternalProperties("IsOrifice").Value
                OrificeCavity.CavityName = hydSysOrifice.Item(iOri).ModelData("CavityName").Value
                ' Each cavity gets a new GUID, and FootPrintID reuses it so the footprint points
                ' to its own cavity.
                OrificeCavity.CavityID = System.Guid.NewGuid.ToString
                OrificeCavity.FootPrintID = OrificeCavity.CavityID

                ' ComponentID includes the assembly only when the setting is on and the assembly
                ' ID is not blank. For example, assembly "A1" and item "V3" give "A1-V3" with
                ' kDash, "A1.V3" with any other separator, and "V3" when the assembly is blank.
                If drgSettig.DisplayAssemblyID Then
                    If Not hydSysOrifice.Item(iOri).Symbol.AssemblyID.Value.Trim = "" Then
                        Select Case drgSettig.ItemIDSeparator
                            Case HyDrawCAD2021_Utility.Settings.EnumItemIDSeparator.kDash
                                OrificeCavity.ComponentID = hydSysOrifice.Item(iOri).Symbol.AssemblyID.Value & "-" & hydSysOrifice.Item(iOri).Symbol.ItemID.Value
                            Case Else
                                OrificeCavity.ComponentID = hydSysOrifice.Item(iOri).Symbol.AssemblyID.Value & "." & hydSysOrifice.Item(iOri).Symbol.ItemID.Value
                        End Select
                    Else
                        OrificeCavity.ComponentID = hydSysOrifice.Item(iOri).Symbol.ItemID.Value
                    End If
                Else
                    OrificeCavity.ComponentID = hydSysOrifice.Item(iOri).Symbol.ItemID.Value
                End If
                Dim ValveProp As Cavity.ValveProperty = New Cavity.ValveProperty
                ' Each field is read in its own Try, so a missing ModelData key only leaves that
                ' property at its default and the remaining fields are still read.
                Try : ValveProp.ModelCode = hydSysOrifice.Item(iOri).ModelData("ModelCode").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.PartNumber = hydSysOrifice.Item(iOri).ModelData("PartNumber").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.Description = hydSysOrifice.Item(iOri).ModelData("Description").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.Manufacturer = hydSysOrifice.Item(iOri).ModelData("Manufacturer").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.Price = hydSysOrifice.Item(iOri).ModelData("Price").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.MaximumFlowGPM = hydSysOrifice.Item(iOri).ModelData("RatedFlow").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.MaximumPressurePSI = hydSysOrifice.Item(iOri).ModelData("RatedPressure").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.Free1 = hydSysOrifice.Item(iOri).ModelData("BaseModel").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.SealKit = hydSysOrifice.Item(iOri).ModelData("SealKit").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.TighteningTorqueSteel = hydSysOrifice.Item(iOri).ModelData("InstallationTorqueSteel").Value : Catch ex As NullReferenceException : End Try
                Try : ValveProp.TighteningTorqueAluminum = hydSysOrifice.Item(iOri).ModelData("InstallationTorqueAluminum").Value : Catch ex As NullReferenceException : End Try
                ' CoilTorque swallows any exception, not only NullReferenceException.
                Try : ValveProp.CoilTorque = hydSysOrifice.Item(iOri).ModelData("CoilTorque").Value : Catch : End Try
                ' When there is no Label entry, the label falls back to the symbol's item ID.
                Try : ValveProp.Label = hydSysOrifice.Item(iOri).ModelData("Label").Value : Catch ex As NullReferenceException : ValveProp.Label = hydSysOrifice.Item(iOri).Symbol.ItemID.Value : End Try
                Dim sShapeID As String = hydSysOrifice.Item(iOri).Symbol.ShapeID
                Try : ValveProp.Free15 = sShapeID : Catch ex As NullReferenceException : End Try
                ' CLng converts ShapeID to a Long, which becomes an AutoCAD Handle and then an
                ' ObjectId in the active database. A ShapeID that CLng cannot convert throws
                ' InvalidCastException, which the Autodesk-specific Catch does not handle.
                Dim MyBlockId As Autodesk.AutoCAD.DatabaseServices.ObjectId = acDoc.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(sShapeID)), 0)
                Dim MyBlock As Entity = myTrans.GetObject(MyBlockId, OpenMode.ForRead, False)
                ' The group read from the block is stored in Free2 of the valve properties.
                Dim ComponentTypeGroup As String = HyDrawInsertSymb.GetComponentTypeGroup(MyBlock)
                Try : ValveProp.Free2 = ComponentTypeGroup : Catch ex As NullReferenceException : End Try

                'add model accessaries 
                Dim acces As New VESTManifoldObject.Cavity.Accessory
                ' Accessories come from the block through ReadAccessory, and each one's model data
                ' is copied key by key, with a missing key leaving its field at the default.
                Dim XmlModelAccessory = HyDrawInsertSymb.ReadAccessory(MyBlock)
                For Each SysAccessory As HyDrawSystem.Accessory In XmlModelAccessory
                    acces.AccessoryID = SysAccessory.ItemID.Value
                    Dim accessoryData As New VESTManifoldObject.Cavity.ModelData
                    Try : accessoryData.ModelCode = SysAccessory.ModelData.Item("ModelCode").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.PartNumber = SysAccessory.ModelData.Item("PartNumber").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.Manufacturer = SysAccessory.ModelData.Item("Manufacturer").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.Description = SysAccessory.ModelData.Item("Description").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.Free1 = SysAccessory.ModelData.Item("BaseModel").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.Free2 = SysAccessory.ComponentType : Catch ex As NullReferenceException : End Try

                    Try : accessoryData.MaximumFlowGPM = SysAccessory.ModelData.Item("RatedFlow").Value : Catch ex As NullReferenceException : End Try
                    ' LPM is GPM times 3.785411784, the number of litres in a US gallon; for
                    ' example, 10 GPM gives about 37.85 LPM. These lines catch all exceptions,
                    ' because arithmetic on a missing or non-numeric value can fail in more ways
                    ' than a null reference.
                    Try : accessoryData.MaximumFlowLPM = SysAccessory.ModelData.Item("RatedFlow").Value * 3.785411784 : Catch : End Try
                    ' BAR is PSI divided by 14.5037738; for example, 3000 PSI gives about 206.8
                    ' bar.
                    Try : accessoryData.MaximumPressureBAR = SysAccessory.ModelData.Item("RatedPressure").Value / 14.5037738 : Catch : End Try
                    Try : accessoryData.MaximumPressurePSI = SysAccessory.ModelData.Item("RatedPressure").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.Price = SysAccessory.ModelData.Item("Price").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.SealKit = SysAccessory.ModelData.Item("SealKit").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.TighteningTorqueSteel = SysAccessory.ModelData.Item("InstallationTorqueSteel").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.TighteningTorqueAluminum = SysAccessory.ModelData.Item("InstallationTorqueAluminum").Value : Catch ex As NullReferenceException : End Try
                    Try : accessoryData.CoilTorque = SysAccessory.ModelData.Item("CoilTorque").Value : Catch : End Try
                    Try : accessoryData.Label = SysAccessory.ModelData.Item("Label").Value : Catch ex As NullReferenceException : End Try
                    Dim LinkedData = SysAccessory.LinkedData
                    Dim LinkedDocs As New Collection
                    Dim LinkedCADFiles As New Collection
                    ' ReadLinkedData receives the accessory's linked data together with two new
                    ' empty collections, which are then attached to the accessory's model data.
                    ReadLinkedData(LinkedData, LinkedDocs, LinkedCADFiles)
                    accessoryData.LinkedDocs = LinkedDocs
                    accessoryData.LinkedCADFiles = LinkedCADFiles
                    acces.ModelData = accessoryData
                    ValveProp.AddAccessory(acces)
                Next
                'add model accessaries (end)

                Dim LinkedData0 = HyDrawInsertSymb.ReadLinkedData(MyBlock)
                ' The valve's own linked data, read from the block, goes through the same
                ' ReadLinkedData routine into fresh collections.
                Dim LinkedDocs0 As New Collection
                Dim LinkedCADFiles0 As New Collection
                ReadLinkedData(LinkedData0, LinkedDocs0, LinkedCADFiles0)
                ValveProp.LinkedDocs = LinkedDocs0
                ValveProp.LinkedCADFiles = LinkedCADFiles0

                OrificeCavity.ComponentProperties = ValveProp
                ' CavityType and PortApplicationName are both fixed to "CV". SetNetName is called
                ' in between with the block, the orifice's internal properties and the cavity.
                OrificeCavity.CavityType = "CV"
                Call SetNetName(MyBlock, hydSysOrifice.Item(iOri).InternalProperties, OrificeCavity)
                OrificeCavity.PortApplicationName = "CV"
                ' The cavity is handed to the manifold and the local reference is cleared, because
                ' a new Cavity is created on the next pass.
                ObjManifold.AddCavity(OrificeCavity)
                OrificeCavity = Nothing
            Next

            ' Commit runs only after every orifice has been added.
            myTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            myTrans.Abort()
        Finally
            myTrans.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Lower-cases both sides with the culture returned by oResManager, so the match ignores case.
    ''' For example, "Proportional Relief Valve" returns True. A Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function IsSolenoidValve(ByVal ComponentType As String) As Boolean
        If ComponentType.ToLower(oResManager.GetEnCurrentCulture()).Contains("Sol. Operated".ToLower(oResManager.GetEnCurrentCulture())) Then
            Return True
        ElseIf ComponentType.ToLower(oResManager.GetEnCurrentCulture()).Contains("Proportional".ToLower(oResManager.GetEnCurrentCulture())) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
