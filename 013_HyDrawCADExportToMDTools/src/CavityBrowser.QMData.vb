' Fills HyDraw port and component objects with property entries built from a manifold cavity, and
' reads QM settings stored as XML in the xdata of the drawn symbol's block reference.
' PopulatePortDataInHydPort and PopulateComponentDataInHydComponent create the entries, leaving QM
' fields empty or zero, and set Symbol.ShapeID from the cavity. SetQMDataFromSymbol then finds
' that block by the handle and overwrites entries by internal name, so it relies on them having
' been added first. AddFaceConstraints builds a set of constraint entries with ReadUserPropValue,
' which looks up one XML tag at a time. The xdata application name, the document and objManifoldHI
' are class members shared by these methods.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Xml
Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Runtime.InteropServices
Imports Autodesk


Partial Public Class CavityBrowser
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' HydrawCompOrPort is late-bound, so any object with Symbol.ShapeID and an InternalProperties
    ''' collection keyed by internal name works. It takes a port count from the symbol's block
    ''' definition and reads the QM values from the block reference's xdata, all in one transaction.
    ''' </summary>
    Private Sub SetQMDataFromSymbol(ByVal HydrawCompOrPort As Object)
        ' Start a transaction on the current database
        Dim tr As Transaction = acDoc.Database.TransactionManager.StartTransaction()

        ' Using disposes the transaction on every exit path, including the rethrow in the Catch.
        Using tr

            Try
                Dim acBlkRef As BlockReference
                ' ShapeID holds the handle that the populate methods copied from the cavity's
                ' Free15 property.
                acBlkRef = GetEntityFromHandle(tr, HydrawCompOrPort.Symbol.ShapeID)

                Dim acBlkTblRec As BlockTableRecord
                ' The definition is opened read-only because it is only inspected. Nothing is
                ' written to the drawing, so the commit further down just ends the transaction.
                acBlkTblRec = tr.GetObject(acBlkRef.BlockTableRecord, OpenMode.ForRead)

                Dim NumOfPorts As Integer = 0
                Dim theEnum As BlockTableRecordEnumerator = acBlkTblRec.GetEnumerator()
                ' Only the definition's direct entities are visited. Ports inside a nested block's
                ' own definition are not counted.
                While theEnum.MoveNext
                    ' Get the ObjectId for the current item in the enumeration
                    Dim id As ObjectId = theEnum.Current
                    Dim sString As String
                    ' Open the item in the Block table record for read
                    Dim acBlkObj As DBObject = tr.GetObject(id, OpenMode.ForRead)

                    If TypeOf acBlkObj Is BlockReference Then
                        Dim acNestedBlkRef As BlockReference
                        acNestedBlkRef = acBlkObj
                        sString = ""

                        ' A dynamic block reference can point to an anonymous block record, so the
                        ' name is taken from its dynamic (base) definition instead.
                        If acNestedBlkRef.IsDynamicBlock = True Then
                            Dim acInnerBlkTblRec As BlockTableRecord
                            acInnerBlkTblRec = tr.GetObject(acNestedBlkRef.DynamicBlockTableRecord, OpenMode.ForRead)

                            sString = acInnerBlkTblRec.Name
                        Else

                            sString = acNestedBlkRef.Name

                        End If

                        ' The match ignores case. For example, a definition that holds references
                        ' named "Port", "PORT" and "port" plus one other block gives a count of 3.
                        If sString.ToUpperInvariant = "PORT" Then
                            NumOfPorts = NumOfPorts + 1
                        End If
                    End If

                End While

                ' A cavity of type PORT always records 1 port. Any other type gets the counted
                ' number, which replaces the NumberOfPorts value set when the object was
                ' populated.
                If HydrawCompOrPort.InternalProperties.Item("CavityType").Value = "PORT" Then
                    HydrawCompOrPort.InternalProperties.Item("NoOfPorts").Value = 1
                Else
                    HydrawCompOrPort.InternalProperties.Item("NoOfPorts").Value = NumOfPorts
                End If


                ' This returns Nothing when the block has no xdata under this application name,
                ' and then all QM fields keep their earlier values.
                Dim rb As ResultBuffer = acBlkRef.GetXDataForApplication(QMsymbolDataAppName)

                If Not rb Is Nothing Then
                    Dim strXdata As String = GetStrFromBuffer(rb)
                    ' Whitespace-only text is treated as empty, and no parsing is attempted.
                    If Not strXdata.Trim = String.Empty Then
                        Dim objDoc As XmlDocument = New XmlDocument
                        ' Malformed XML makes LoadXml throw. The outer Catch then aborts the
                        ' transaction and rethrows.
                        objDoc.LoadXml(strXdata)
                        If objDoc.ChildNodes.Count > 0 Then
                            Dim objChildNode As XmlNode = objDoc.ChildNodes.Item(0)
                            ' The values are read only when the document's first node has child
                            ' nodes.
                            If objChildNode.ChildNodes.Count > 0 Then
                                Try
                                    ' Each tag is searched anywhere in the document, and its first
                                    ' match is used. A missing tag makes Item(0) return Nothing,
                                    ' and the NullReferenceException then stops the sequence.
                                    ' Assignments made before it remain, and later ones are
                                    ' skipped, so the order of these lines matters.
                                    HydrawCompOrPort.InternalProperties.Item("QMCavityName").Value = objDoc.GetElementsByTagName("QMCavityName").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("FaceConstraints").Value = objDoc.GetElementsByTagName("FaceConstraints").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("StampingText").Value = objDoc.GetElementsByTagName("StampingText").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("TypeOfCompOutline").Value = objDoc.GetElementsByTagName("TypeOfCompOutline").Item(0).InnerText
                                    ' The stored tag is "CompOutline", while the target entry is
                                    ' named ComponentOutline.
                                    HydrawCompOrPort.InternalProperties.Item("ComponentOutline").Value = objDoc.GetElementsByTagName("CompOutline").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("FPEnvelopeAngle").Value = objDoc.GetElementsByTagName("FPEnvelopeAngle").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge1").Value = objDoc.GetElementsByTagName("Constraint_W_Edge1").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Edge2").Value = objDoc.GetElementsByTagName("Constraint_W_Edge2").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("Constraint_W_Cavity_ID1").Value = objDoc.GetElementsByTagName("Constraint_W_Cavity_ID1").Item(0).InnerText
                                    HydrawCompOrPort.InternalProperties.Item("UseMaxPortDia").Value = objDoc.GetElementsByTagName("UseMaxPortDia").Item(0).InnerText

                                Catch objexp As NullReferenceException
                                End Try

                            End If
                        End If
                    End If
                End If


                ' The commit happens after the property writes, and those writes touch only the
                ' HyDraw object, not the drawing.
                tr.Commit()

            Catch ex As Exception
                ' The transaction is aborted before the exception is rethrown unchanged to the
                ' caller.
                tr.Abort()
                Throw
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Appends seven entries to intProperty. Face Constraints starts empty. The four constraint
    ''' values and UseMaxPortDia are read from the block's QM xdata, and PortFlow is added without a
    ''' value. Each ReadUserPropValue call parses the xdata again, so this method parses it five
    ''' times.
    ''' </summary>
    Private Sub AddFaceConstraints(ByVal OBlk As BlockReference, ByRef intProperty As HyDrawSystem.InternalProps)
        Dim strConstraintValue As String
        strConstraintValue = ""

        Dim objAddProp As New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "FaceConstraints"
        objAddProp.Name = "Face Constraints"
        objAddProp.Displayable = True

        objAddProp.Value = String.Empty
        intProperty.AddProperty(objAddProp)
        objAddProp = Nothing

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "Constraint_W_Edge1"
        objAddProp.Name = "Constraint_W_Edge1"

        ' ReadUserPropValue returns String.Empty when the block has no such tag, so the entry is
        ' always added, even if no value is stored.
        objAddProp.Value = ReadUserPropValue(OBlk, "Constraint_W_Edge1")
        intProperty.AddProperty(objAddProp)

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "Constraint_W_Edge2"
        objAddProp.Name = "Constraint_W_Edge2"
        objAddProp.Displayable = True

        objAddProp.Value = ReadUserPropValue(OBlk, "Constraint_W_Edge2")
        intProperty.AddProperty(objAddProp)

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "Constraint_W_Cavity_ID1"
        objAddProp.Name = "Constraint_W_Cavity_ID1"
        objAddProp.Displayable = True

        objAddProp.Value = ReadUserPropValue(OBlk, "Constraint_W_Cavity_ID1")
        intProperty.AddProperty(objAddProp)

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "Constraint_W_Cavity_ID2"
        objAddProp.Name = "Constraint_W_Cavity_ID2"
        objAddProp.Displayable = True

        objAddProp.Value = ReadUserPropValue(OBlk, "Constraint_W_Cavity_ID2")
        intProperty.AddProperty(objAddProp)

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "UseMaxPortDia"
        objAddProp.Name = "UseMaxPortDia"

        objAddProp.Value = ReadUserPropValue(OBlk, "UseMaxPortDia")
        ' The value is the raw tag text, or empty when the tag is missing, even though the
        ' datatype is YesNo.
        objAddProp.Datatype = HyDrawSystem.PropertySpec.EnumDataType.YesNo
        intProperty.AddProperty(objAddProp)

        objAddProp = New HyDrawSystem.PropertySpec
        objAddProp.InternalName = "PortFlow"
        objAddProp.Name = "PortFlow"
        intProperty.AddProperty(objAddProp)
    End Sub

    ''' <summary>
    ''' Spreads the cavity data over three targets. ModelData gets the identity fields, Symbol gets
    ''' ShapeID and ItemID, and InternalProperties gets the rest. QM fields start as placeholders so
    ''' that SetQMDataFromSymbol can overwrite them by name.
    ''' </summary>
    Private Sub PopulatePortDataInHydPort(ByRef cavity As VESTManifoldObject.Cavity,
                                          ByRef oHydPort As HyDrawSystem.Port)
        Dim mProperty As HyDrawSystem.PropertySpec

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityName"
        mProperty.Name = "CavityName"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityName
        oHydPort.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "BaseModel"
        mProperty.Name = "BaseModel"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Free1
        oHydPort.ModelData.AddProperty(mProperty)

        ' This handle is what SetQMDataFromSymbol uses later to open the block reference.
        oHydPort.Symbol.ShapeID = cavity.ComponentProperties.Free15

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityGUID"
        mProperty.Name = "CavityGUID"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityID
        oHydPort.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "Manufacturer"
        mProperty.Name = "Manufacturer"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Manufacturer
        oHydPort.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ItemID"
        mProperty.Name = "ItemID"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentID
        ' The ItemID entry becomes the symbol's ItemID itself rather than a member of a property
        ' collection.
        oHydPort.Symbol.ItemID = mProperty

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ComponentType"
        mProperty.Name = "ComponentType"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Free2
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "QMCavityName"
        mProperty.Name = "QMCavityName"
        mProperty.Displayable = False
        mProperty.Value = String.Empty
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityType"
        mProperty.Name = "CavityType"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityType
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "NoOfPorts"
        mProperty.Name = "NoOfPorts"
        mProperty.Displayable = False
        ' This is a starting value. SetQMDataFromSymbol replaces it with 1 for PORT cavities or
        ' with the counted port blocks otherwise.
        mProperty.Value = cavity.NumberOfPorts
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "NoOfWorkingPorts"
        mProperty.Name = "NoOfWorkingPorts"
        mProperty.Displayable = False
        ' NoOfWorkingPorts is registered without a value.
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ComponentOutline"
        mProperty.Name = "Component Outline"
        mProperty.Displayable = False
        mProperty.Value = cavity.EnvelopDimensions
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "StampingText"
        mProperty.Name = "Stamping Text"
        mProperty.Displayable = False
        ' Emboss texts are indexed from 1. The first text whose AttachedCavityID matches the
        ' cavity ID, ignoring case, supplies the value: for example, cavity "abc-1" matches an
        ' attached ID of "ABC-1". If texts exist but none matches, no value is assigned here. The
        ' ComponentID fallback applies only when there are no emboss texts at all.
        If objManifoldHI.NumberOfEmbossText > 0 Then
            For idx = 1 To objManifoldHI.NumberOfEmbossText
                If cavity.CavityID.ToUpperInvariant() = objManifoldHI.GetEmbossText(idx).AttachedCavityID.ToUpperInvariant Then
                    mProperty.Value = objManifoldHI.GetEmbossText(idx).Text
                    Exit For
                End If
            Next
        Else
            mProperty.Value = cavity.ComponentID
        End If

        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "FPEnvelopeAngle"
        mProperty.Name = "FPEnvelopeAngle"
        mProperty.Displayable = True
        ' The zero angle and the empty outline type and face constraints below are placeholders
        ' that SetQMDataFromSymbol fills from the symbol's xdata.
        mProperty.Value = 0
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "TypeOfCompOutline"
        mProperty.Name = "TypeOfCompOutline"
        mProperty.Displayable = True
        mProperty.Value = String.Empty
        oHydPort.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "FaceConstraints"
        mProperty.Name = "Face Constraints"
        mProperty.Displayable = False
        mProperty.Value = String.Empty
        oHydPort.InternalProperties.AddProperty(mProperty)


    End Sub

    ''' <summary>
    ''' Builds the same entries as PopulatePortDataInHydPort on a component: identity fields go to
    ''' ModelData, ShapeID and ItemID to the symbol, and the rest to InternalProperties.
    ''' </summary>
    Private Sub PopulateComponentDataInHydComponent(ByRef cavity As VESTManifoldObject.Cavity,
                                                    ByRef oHydComponent As HyDrawSystem.Component)
        Dim mProperty As HyDrawSystem.PropertySpec

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityName"
        mProperty.Name = "CavityName"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityName
        oHydComponent.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "BaseModel"
        mProperty.Name = "BaseModel"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Free1
        oHydComponent.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityGUID"
        mProperty.Name = "CavityGUID"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityID
        oHydComponent.ModelData.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "Manufacturer"
        mProperty.Name = "Manufacturer"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Manufacturer
        oHydComponent.ModelData.AddProperty(mProperty)


        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ItemID"
        mProperty.Name = "ItemID"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentID
        ' As for ports, the ItemID entry is attached directly to the symbol and not added to a
        ' property collection.
        oHydComponent.Symbol.ItemID = mProperty

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "QMCavityName"
        mProperty.Name = "QMCavityName"
        mProperty.Displayable = False
        mProperty.Value = String.Empty
        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ComponentType"
        mProperty.Name = "ComponentType"
        mProperty.Displayable = False
        mProperty.Value = cavity.ComponentProperties.Free2
        oHydComponent.InternalProperties.AddProperty(mProperty)

        ' The handle set here is the one SetQMDataFromSymbol uses later to find the block
        ' reference for this component.
        oHydComponent.Symbol.ShapeID = cavity.ComponentProperties.Free15

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "CavityType"
        mProperty.Name = "CavityType"
        mProperty.Displayable = False
        mProperty.Value = cavity.CavityType
        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "NoOfPorts"
        mProperty.Name = "NoOfPorts"
        mProperty.Displayable = False
        ' This starting port count is later replaced by SetQMDataFromSymbol.
        mProperty.Value = cavity.NumberOfPorts
        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "NoOfWorkingPorts"
        mProperty.Name = "NoOfWorkingPorts"
        mProperty.Displayable = False
        oHydComponent.InternalProperties.AddProperty(mProperty)


        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "ComponentOutline"
        mProperty.Name = "Component Outline"
        mProperty.Displayable = False
        mProperty.Value = cavity.EnvelopDimensions
        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "StampingText"
        mProperty.Name = "Stamping Text"
        mProperty.Displayable = False
        ' This branch takes the emboss loop whenever the count is not zero. The first text
        ' attached to this cavity ID, ignoring case, is used, and when none matches the value
        ' stays unassigned.
        If Not objManifoldHI.NumberOfEmbossText = 0 Then
            For idx = 1 To objManifoldHI.NumberOfEmbossText
                If cavity.CavityID.ToUpperInvariant() = objManifoldHI.GetEmbossText(idx).AttachedCavityID.ToUpperInvariant Then
                    mProperty.Value = objManifoldHI.GetEmbossText(idx).Text
                    Exit For
                End If
            Next
        Else
            mProperty.Value = cavity.ComponentID
        End If

        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "FPEnvelopeAngle"
        mProperty.Name = "FPEnvelopeAngle"
        mProperty.Displayable = True
        ' This angle is a placeholder until the QM xdata supplies FPEnvelopeAngle.
        mProperty.Value = 0
        oHydComponent.InternalProperties.AddProperty(mProperty)

        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "TypeOfCompOutline"
        mProperty.Name = "TypeOfCompOutline"
        mProperty.Displayable = True
        mProperty.Value = String.Empty
        oHydComponent.InternalProperties.AddProperty(mProperty)


        mProperty = New HyDrawSystem.PropertySpec()
        mProperty.InternalName = "FaceConstraints"
        mProperty.Name = "Face Constraints"
        mProperty.Displayable = False
        mProperty.Value = String.Empty
        oHydComponent.InternalProperties.AddProperty(mProperty)

    End Sub

    ''' <summary>
    ''' Returns the inner text of the first element named oPropName found anywhere in the block's QM
    ''' xdata XML. The tag name is matched with case, as XML requires.
    ''' </summary>
    Private Function ReadUserPropValue(ByVal blkRef As BlockReference, ByVal oPropName As String) As String
        Dim rb As ResultBuffer = blkRef.GetXDataForApplication(QMsymbolDataAppName)

        ' No xdata, blank text, or a first node without children all lead to the String.Empty
        ' return at the end.
        If Not rb Is Nothing Then
            Dim strXdata As String = GetStrFromBuffer(rb)
            If Not strXdata.Trim = String.Empty Then
                Dim objDoc As XmlDocument = New XmlDocument
                ' Malformed XML throws here, and the exception passes straight to the caller
                ' because it is not caught.
                objDoc.LoadXml(strXdata)
                If objDoc.ChildNodes.Count > 0 Then
                    Dim objChildNode As XmlNode = objDoc.ChildNodes.Item(0)
                    If objChildNode.ChildNodes.Count > 0 Then
                        Try
                            ' When the tag is absent, Item(0) is Nothing, and the resulting
                            ' NullReferenceException is swallowed so that execution falls through
                            ' to the empty return.
                            Return objDoc.GetElementsByTagName(oPropName).Item(0).InnerText
                        Catch objexp As NullReferenceException

                        End Try
                    End If
                End If
            End If
        End If

        ' Callers receive an empty string, never Nothing, when no value is found.
        Return String.Empty
    End Function

End Class
