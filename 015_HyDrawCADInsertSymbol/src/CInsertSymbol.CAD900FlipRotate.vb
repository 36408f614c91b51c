' Adjusts entities after a symbol block has been inserted. It attaches an "OtherDisplayText"
' handle string to an MText as xdata, tests an MText for "HyDrawConTextVisible" xdata, and brings
' an MText to the top of its owner's draw order. CAD900FlipRotate rotates, then mirrors
' horizontally, then mirrors vertically, and after each step moves the block back to its original
' insertion point. Attribute placement relies on the AttribOldLocation and IsInsideDict lookups,
' both keyed by attribute tag. Every object is opened through the caller's transaction, and all
' writes become part of it.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports UnitConverter
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class CInsertSymbol

	''' <summary>
	''' Registers the application name first, because xdata cannot be attached under an unregistered
	''' name. It then sets the text's xdata for that name to the given handle string. Any exception
	''' is discarded, so a failure leaves the text unchanged without notice.
	''' </summary>
	Public Sub UpdateXdataForOtherDisplayText(acDocument As Document, acTrans As Transaction, TextEnt As MText, DisplayTextHandleValue As String)
		Try
			Dim oRegApps As RegAppTable = acTrans.GetObject(acDocument.Database.RegAppTableId, OpenMode.ForWrite)
			If oRegApps.Has("OtherDisplayText") = False Then
				Dim oRegApp As New RegAppTableRecord
				oRegApp.Name = "OtherDisplayText"
				oRegApps.Add(oRegApp)
				acTrans.AddNewlyCreatedDBObject(oRegApp, True)
			End If

			' Once the name is certain to exist, the table only needs read access again.
			oRegApps.DowngradeOpen()
			Dim rbList As New ResultBuffer
			rbList.Add(New TypedValue(DxfCode.ExtendedDataRegAppName, "OtherDisplayText")) 'OtherDisplayText
			rbList.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, DisplayTextHandleValue))
			' The MText may arrive opened for read, and writing XData needs write access.
			If TextEnt.IsWriteEnabled = False Then TextEnt.UpgradeOpen()
			TextEnt.XData = rbList

		Catch ex As Exception
		End Try
	End Sub
	''' <summary>
	''' Returns True only when the text carries no xdata for "HyDrawConTextVisible".
	''' </summary>
	Private Function IsOtherSideDispText(oText As MText) As Boolean
		Dim rbList As ResultBuffer = oText.GetXDataForApplication("HyDrawConTextVisible")
		If (rbList Is Nothing) Then
			Return True
		Else
			Return False
		End If
	End Function
	''' <summary>
	''' Moves the text to the top of its owning block's draw order so it draws over overlapping
	''' entities, which lets it act as a mask. Any exception is discarded and leaves the order
	''' unchanged.
	''' </summary>
	Private Sub ChangeDrawOrderForMasking(tr As Transaction, oText As MText)
		Try
			Dim curBTR As BlockTableRecord = TryCast(tr.GetObject(oText.BlockId, OpenMode.ForRead), BlockTableRecord)
			Dim dot As DrawOrderTable = TryCast(tr.GetObject(curBTR.DrawOrderTableId, OpenMode.ForWrite), DrawOrderTable)
			Dim ids As New ObjectIdCollection
			ids.Add(oText.ObjectId)
			dot.MoveToTop(ids)
		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Rot and isFlip are only ever set to True, so callers must initialise them. angleR is in
	''' radians, as Matrix3d.Rotation expects. The steps run in a fixed order: rotation, then
	''' horizontal flip, then vertical flip.
	''' </summary>
	Public Sub CAD900FlipRotate(ByRef oInsertedBlkRef As BlockReference, trans As Transaction, angleR As Double, flipHorz As Boolean, flipVert As Boolean, ByRef Rot As Boolean, ByRef isFlip As Boolean)
		Dim oCollection As New Collection
		Dim AttribRefData As AttributeCollection = oInsertedBlkRef.AttributeCollection
		Dim attrExt As Extents3d
		attrExt = oInsertedBlkRef.GeometryExtentsBestFit
		Dim AttributeID As ObjectId
		Dim attRef As AttributeReference
		Dim CurrentBlkPt As Point3d
		Dim IsInsideIt As Boolean
		Dim OldLoc As Point3d
		Dim BaseP As Point3d
		Dim RotMat As Matrix3d
		Dim MaxP As Point3d
		Dim MinP As Point3d
		Dim btrEnum As BlockTableRecordEnumerator
		Dim ent As Entity
		Dim txt As DBText
		Dim ext As Extents3d
		Dim centFromLine As Point3d
		Dim DummyMinPoint As Point3d
		Dim DummyMaxPoint As Point3d
		Dim MoveLine As Line3d
		Dim VacLoc As Point3d
		Dim MoveVect As Vector3d
		Dim FlipMat As Matrix3d
		Dim Sloc As Point3d
		Dim MirrorLine As Line3d
		Dim ReferenceId As ObjectId
		Dim TestRef As AttributeReference
		Dim IsInside As Boolean
		Dim Testext As Extents3d
		Dim oldAttLoc As Point3d
		Dim ReferenceId1 As ObjectId
		Dim TestRef1 As AttributeReference
		Dim MaxP1 As Point3d
		Dim MinP1 As Point3d
		Dim IsInside1 As Boolean
		Dim MirrorLine1 As Line3d
		Dim insHei As Double
		Dim MidP As Point3d
		Dim AlignMat As Matrix3d
		Dim buffer1 As Point3d
		Dim buffer2 As Point3d
		Dim MirrorP1 As Point3d
		Dim Inserpoint As Point3d
		Dim ln As String
		Dim Loc1 As Point3d
		' Rotates about the centre of the best-fit extents, then translates back so the insertion
		' point stays where it was. For example, extents (0,0)-(10,4) give a BaseP of (5,2).
		If Not (angleR = 0) Then
			Rot = True
			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			MaxP = Testext.MaxPoint


			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			MinP = Testext.MinPoint

			BaseP = New Point3d(MinP.X + ((MaxP.X - MinP.X) / 2), MinP.Y + ((MaxP.Y - MinP.Y) / 2), 0)

			RotMat = Matrix3d.Rotation(angleR, New Vector3d(0, 0, 1), BaseP)

			OldLoc = oInsertedBlkRef.Position
			oInsertedBlkRef.TransformBy(RotMat)
			CurrentBlkPt = oInsertedBlkRef.Position
			' MoveMat is the correction from the rotated position back to the original one. It is
			' reused below for attributes that lie outside the symbol.
			Dim MoveMat As Matrix3d = Matrix3d.Displacement(CurrentBlkPt.GetVectorTo(OldLoc))
			oInsertedBlkRef.TransformBy(MoveMat)

			' Attributes outside the symbol return to their stored location plus MoveMat and stay
			' upright. Attributes inside take angleR, except the ItemIDTag attribute, which stays
			' at 0.
			For Each AttributeID In AttribRefData
				attRef = trans.GetObject(AttributeID, OpenMode.ForWrite)
				OldLoc = AttribOldLocation(attRef.Tag)
				IsInsideIt = IsInsideDict(attRef.Tag)

				If Not (IsInsideIt) Then
					If attRef.Tag.ToUpperInvariant = ItemIDTag Then
						attRef.Rotation = 0
						attRef.TransformBy(Matrix3d.Displacement(attRef.Position.GetVectorTo(OldLoc)))
						attRef.TransformBy(MoveMat)
					Else
						attRef.TransformBy(Matrix3d.Displacement(attRef.Position.GetVectorTo(OldLoc)))
						attRef.TransformBy(MoveMat)
						attRef.Rotation = 0.0#
					End If
				Else
					If attRef.Tag.ToUpperInvariant = ItemIDTag Then
						attRef.Rotation = 0
					Else
						attRef.Rotation = angleR
					End If
				End If
			Next
			''
			''
			Dim btrBTR As BlockTableRecord = trans.GetObject(oInsertedBlkRef.BlockTableRecord, OpenMode.ForRead)
			' Counter-rotates each non-blank DBText in the block definition about its own centre
			' so it reads level. Because the definition is shared, every reference to it is
			' affected. Only texts starting "<SOLENOID" and ending in "FUNCTION>" or "ID>" are
			' skipped.
			btrEnum = btrBTR.GetEnumerator
			While btrEnum.MoveNext
				ent = trans.GetObject(btrEnum.Current, OpenMode.ForRead)
				If (TypeOf ent Is DBText) Then
					txt = ent
					If txt.TextString.Trim <> String.Empty Then
						If Not txt.TextString.ToUpperInvariant.StartsWith("<SOLENOID") Or Not (txt.TextString.ToUpperInvariant.EndsWith("FUNCTION>") Or txt.TextString.ToUpperInvariant.EndsWith("ID>")) Then
							Try
								txt.UpgradeOpen()
								ext = txt.GeometricExtents
								centFromLine = New Point3d(ext.MinPoint.X + ((ext.MaxPoint.X - ext.MinPoint.X) / 2), ext.MinPoint.Y + ((ext.MaxPoint.Y - ext.MinPoint.Y) / 2), 0)
								txt.TransformBy(Matrix3d.Rotation(-angleR, New Vector3d(0, 0, 1), centFromLine))
								txt.DowngradeOpen()
							Catch

							End Try
						End If
					End If
				End If
			End While
		End If
		''
		''
		''
		If flipHorz Then
			' Mirrors across the vertical line through the extents centre, then resets Position to
			' VacLoc. For example, extents with X from 2 to 8 mirror about X = 5.
			isFlip = True
			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			DummyMaxPoint = Testext.MaxPoint
			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			DummyMinPoint = Testext.MinPoint
			VacLoc = oInsertedBlkRef.Position
			MoveLine = New Line3d(New Point3d(DummyMinPoint.X + ((DummyMaxPoint.X - DummyMinPoint.X) / 2), DummyMinPoint.Y, 0), New Point3d(DummyMinPoint.X + ((DummyMaxPoint.X - DummyMinPoint.X) / 2), DummyMaxPoint.Y, 0))

			oInsertedBlkRef.TransformBy(Matrix3d.Mirroring(MoveLine))

			Sloc = oInsertedBlkRef.Position

			MoveVect = Sloc.GetVectorTo(VacLoc)
			FlipMat = Matrix3d.Displacement(MoveVect)
			oInsertedBlkRef.Position = oInsertedBlkRef.Position.TransformBy(FlipMat)
			' A blank attribute gets the placeholder "ATTRIBUTE" so that GeometricExtents has a
			' real width. Each attribute is then mirrored about a vertical line through its own
			' position and shifted by FlipMat.
			For Each ReferenceId In AttribRefData
				TestRef = trans.GetObject(ReferenceId, OpenMode.ForWrite)

				IsInside = IsInsideDict(TestRef.Tag)
				If TestRef.TextString.Trim = String.Empty Then
					TestRef.TextString = "ATTRIBUTE"
				End If

				Testext = TestRef.GeometricExtents
				MaxP = Testext.MaxPoint

				Testext = TestRef.GeometricExtents
				MinP = Testext.MinPoint
				MirrorLine = New Line3d(New Point3d(TestRef.Position.X, TestRef.Position.Y, 0), New Point3d(TestRef.Position.X, TestRef.Position.Y + (MaxP.Y - MinP.Y), 0))
				TestRef.TransformBy(Matrix3d.Mirroring(MirrorLine))
				If TestRef.Tag = ItemIDTag Then
					TestRef.TransformBy(FlipMat)
				Else
					TestRef.Position = TestRef.Position.TransformBy(FlipMat)
				End If

				' An attribute that lands outside the block returns to its stored location plus
				' FlipMat. One inside is cut to 15 characters and shifted left by its own width,
				' so a 17-character value keeps its first 15.
				If Not (AttrefPosIn(oInsertedBlkRef, TestRef.Position)) Then
					oldAttLoc = AttribOldLocation(TestRef.Tag)
					TestRef.TransformBy(Matrix3d.Displacement(TestRef.Position.GetVectorTo(oldAttLoc)))
					TestRef.TransformBy(FlipMat)
				Else
					If TestRef.TextString.Length > 15 Then
						ln = TestRef.TextString
						ln = ln.Remove(15, (ln.Length - 15))
						TestRef.TextString = ln
					End If
					TestRef.Position = New Point3d(TestRef.Position.X - (MaxP.X - MinP.X), TestRef.Position.Y, 0)
				End If
				' Removes the placeholder again. Any attribute whose real value is "ATTRIBUTE" is
				' cleared as well.
				If TestRef.TextString = "ATTRIBUTE" Then
					TestRef.TextString = String.Empty
				End If
			Next
		End If
		''
		''
		''
		If flipVert = True Then
			' Mirrors across the horizontal line at mid-height of the extents, then AlignMat moves
			' the block back to its original insertion point.
			isFlip = True
			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			MaxP = Testext.MaxPoint


			Testext = oInsertedBlkRef.GeometryExtentsBestFit
			MinP = Testext.MinPoint

			insHei = GetBlkrefBestHieght(oInsertedBlkRef, trans, MaxP, MinP)

			MidP = New Point3d(MinP.X + ((MaxP.X - MinP.X) / 2), MinP.Y + ((MaxP.Y - MinP.Y) / 2), 0)

			buffer1 = New Point3d(MinP.X, MinP.Y + ((MaxP.Y - MinP.Y) / 2), 0)
			buffer2 = New Point3d(MaxP.X, MinP.Y + ((MaxP.Y - MinP.Y) / 2), 0)

			Inserpoint = oInsertedBlkRef.Position
			MoveLine = New Line3d(buffer1, buffer2)
			oInsertedBlkRef.TransformBy(Matrix3d.Mirroring(MoveLine))

			MirrorP1 = oInsertedBlkRef.Position

			MoveVect = oInsertedBlkRef.Position.GetVectorTo(Inserpoint)

			AlignMat = Matrix3d.Displacement(MoveVect)
			oInsertedBlkRef.Position = oInsertedBlkRef.Position.TransformBy(AlignMat)
			For Each ReferenceId1 In AttribRefData
				TestRef1 = trans.GetObject(ReferenceId1, OpenMode.ForWrite)

				IsInside1 = IsInsideDict(TestRef1.Tag)
				' Uses the same placeholder as the horizontal flip so that empty attributes still
				' have a height.
				If TestRef1.TextString.Trim = String.Empty Then
					TestRef1.TextString = "ATTRIBUTE"
				End If

				Loc1 = TestRef1.Position
				attrExt = TestRef1.GeometricExtents


				Testext = TestRef1.GeometricExtents
				MaxP1 = Testext.MaxPoint

				Testext = TestRef1.GeometricExtents
				MinP1 = Testext.MinPoint
				' Mirrors about the attribute's own bottom edge so it stays within its band.
				' Inside attributes then drop by the block height minus their own height; a block
				' 10 high with a 2.5-high attribute gives a drop of 7.5. Outside attributes return
				' to their stored location plus AlignMat.
				MirrorLine1 = New Line3d(New Point3d(MinP1.X, MinP1.Y, 0), New Point3d(MaxP1.X, MinP1.Y, 0))
				TestRef1.TransformBy(Matrix3d.Mirroring(MirrorLine1))
				If IsInside1 Then
					If TestRef1.Tag.ToUpperInvariant = ItemIDTag Then
						TestRef1.TransformBy(Matrix3d.Displacement(TestRef1.Position.GetVectorTo(New Point3d(TestRef1.Position.X, TestRef1.Position.Y - ((MaxP.Y - MinP.Y) - (MaxP1.Y - MinP1.Y)), 0))))
					Else
						TestRef1.Position = New Point3d(TestRef1.Position.X, TestRef1.Position.Y - (MaxP.Y - MinP.Y) + (MaxP1.Y - MinP1.Y), 0)
					End If
				Else
					oldAttLoc = AttribOldLocation(TestRef1.Tag)
					TestRef1.TransformBy(Matrix3d.Displacement(TestRef1.Position.GetVectorTo(oldAttLoc)))
					TestRef1.TransformBy(AlignMat)
				End If

				If TestRef1.TextString = "ATTRIBUTE" Then
					TestRef1.TextString = String.Empty
				End If
			Next
		End If
	End Sub

End Class
