' Lets the user read and retype the solenoid ID and function attributes of an inserted symbol at
' the command line, and places numbered solenoid ID texts into the drawing being edited. The
' parameterless ShowSolenoidInfo only picks a symbol and hands its id to the overload. The
' overload does the prompting and writing in one transaction under a document lock.
' LibrarySolenoid numbers a new text by counting the texts that already carry a Solenoid…ID XData
' application. It then registers that application name and writes the text with its XData.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Global.HyDrawCAD_SolenoidInfo

    ''' <summary>
    ''' What 004's SolenoidInfo and HyDrawLibraryAddSolenoidID commands start: a symbol's solenoid IDs
    ''' and functions shown and typed anew, and a solenoid ID text put into the library symbol being
    ''' edited, as the insert reads it (a text with XData registered under "Solenoid&lt;n&gt;ID").
    ''' </summary>
    Partial Public Class SolenoidInfo

        ''' <summary>
        ''' Asks for a symbol, then as ShowSolenoidInfo(SymbolID).
        ''' </summary>
        Public Sub ShowSolenoidInfo()
            Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim SymbolID As ObjectId
            ' A failed or cancelled pick leaves the overload uncalled, so nothing is prompted or
            ' locked.
            If HyDrawCAD_CommonFunction.CCommand.SelectASymbol(oDoc, SymbolID) Then ShowSolenoidInfo(SymbolID)
        End Sub

        ''' <summary>
        ''' Each solenoid ID and function attribute of the symbol is shown with its text as the default;
        ''' a new text replaces it (a function's stored list too). An empty answer keeps the text.
        ''' </summary>
        Public Sub ShowSolenoidInfo(ByVal SymbolID As ObjectId)
            Dim strMessage As String = String.Empty
            If New RenneRen.CLicenseCheck().CheckLicenseOnCommandRun(strMessage) = False Then Exit Sub
            Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim oResManager As New RenneRo.ResManager
            Dim bFound As Boolean = False
            Using acLckDoc As DocumentLock = oDoc.LockDocument()
                Using acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction()
                    ' When the pick is not a block reference, the loop is skipped, the transaction
                    ' still commits and the not-found message follows.
                    Dim oBlkRef As BlockReference = TryCast(acTrans.GetObject(SymbolID, OpenMode.ForRead), BlockReference)
                    If oBlkRef IsNot Nothing Then
                        For Each oAttId As ObjectId In oBlkRef.AttributeCollection
                            Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForRead)
                            Dim Tag As String = oAtt.Tag.ToUpperInvariant
                            ' Tags are compared in upper case, so Solenoid1Id and
                            ' SOLENOID1FUNCTION both match. Any other attribute is neither
                            ' prompted for nor counted toward bFound.
                            If Not (Tag.StartsWith("SOLENOID") And (Tag.EndsWith("ID") Or Tag.EndsWith("FUNCTION"))) Then Continue For
                            bFound = True
                            ' AllowSpaces lets a function name with spaces be typed, since
                            ' otherwise the space bar would end the answer.
                            Dim oOptions As New PromptStringOptions(vbLf & oAtt.Tag & " <" & oAtt.TextString & ">: ") With {.AllowSpaces = True}
                            Dim oResult As PromptResult = oDoc.Editor.GetString(oOptions)
                            ' Cancel or any other non-OK status stops the remaining prompts.
                            ' Answers already given stay, because the transaction below still
                            ' commits.
                            If oResult.Status <> PromptStatus.OK Then Exit For
                            If oResult.StringResult.Trim = String.Empty Then Continue For
                            oAtt.UpgradeOpen()
                            oAtt.TextString = oResult.StringResult.Trim
                            ' If a function attribute already has XData under its own tag, that
                            ' stored list is replaced by a single line holding the new text. An
                            ' attribute without XData only changes its text.
                            If Tag.EndsWith("FUNCTION") AndAlso oAtt.GetXDataForApplication(oAtt.Tag) IsNot Nothing Then
                                oAtt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag), New TypedValue(DxfCode.ExtendedDataAsciiString, oAtt.TextString))
                            End If
                        Next
                    End If
                    acTrans.Commit()
                End Using
            End Using
            ' bFound depends only on matching tags, so the message appears when the symbol has no
            ' such attribute, not when every answer was left empty.
            If Not bFound Then oDoc.Editor.WriteMessage(vbLf & oResManager.GetString("SolenoidInformationDoesNotExistForTheSelectedSymbols") & vbLf)
        End Sub

        ''' <summary>
        ''' Puts the next solenoid ID text (Y1, Y2, ...) at the picked point of the drawing being edited.
        ''' </summary>
        Public Sub LibrarySolenoid()
            Dim strMessage As String = String.Empty
            If New RenneRen.CLicenseCheck().CheckLicenseOnCommandRun(strMessage) = False Then Exit Sub
            Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim oResManager As New RenneRo.ResManager
            Dim oPoint As PromptPointResult = oDoc.Editor.GetPoint(New PromptPointOptions(vbLf & oResManager.GetString("SpecifyInsertionPoint") & ": "))
            If oPoint.Status <> PromptStatus.OK Then Exit Sub
            Using acLckDoc As DocumentLock = oDoc.LockDocument()
                Using acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction()
                    Dim oSpace As BlockTableRecord = acTrans.GetObject(oDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
                    ' Count is the number of texts in the current space whose XData has an
                    ' application name that starts with Solenoid and ends with ID, compared
                    ' case-sensitively. With Y1 and Y2 already placed, Count is 2 and the new text
                    ' becomes Y3 under Solenoid3ID.
                    Dim Count As Integer = 0
                    For Each oId As ObjectId In oSpace
                        Dim oText As DBText = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), DBText)
                        If oText Is Nothing OrElse oText.XData Is Nothing Then Continue For
                        If oText.XData.AsArray.Any(Function(v) v.TypeCode = DxfCode.ExtendedDataRegAppName AndAlso CStr(v.Value).StartsWith("Solenoid") AndAlso CStr(v.Value).EndsWith("ID")) Then Count += 1
                    Next
                    Dim AppName As String = "Solenoid" & (Count + 1) & "ID"
                    Dim oRegApps As RegAppTable = acTrans.GetObject(oDoc.Database.RegAppTableId, OpenMode.ForRead)
                    ' The application name must be in the RegAppTable before XData can name it.
                    ' The table is opened for write only when the name is new.
                    If Not oRegApps.Has(AppName) Then
                        oRegApps.UpgradeOpen()
                        Dim oRegApp As New RegAppTableRecord With {.Name = AppName}
                        oRegApps.Add(oRegApp)
                        acTrans.AddNewlyCreatedDBObject(oRegApp, True)
                    End If
                    Dim oSolenoid As New DBText With {.Position = oPoint.Value, .TextString = "Y" & (Count + 1), .Height = 2.5}
                    oSpace.AppendEntity(oSolenoid)
                    acTrans.AddNewlyCreatedDBObject(oSolenoid, True)
                    ' XData is written after the text is appended and added to the transaction. It
                    ' starts with the application name that the counting loop above looks for on
                    ' later runs.
                    oSolenoid.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, AppName), New TypedValue(DxfCode.ExtendedDataAsciiString, ""),
                                                       New TypedValue(DxfCode.ExtendedDataAsciiString, ""), New TypedValue(DxfCode.ExtendedDataInteger32, 1))
                    acTrans.Commit()
                End Using
            End Using
        End Sub

    End Class

End Namespace
