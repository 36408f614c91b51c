' Provides an AutoCAD command, and a method other code can call, that let the user pick a symbol
' block reference and open the port-name dialog for it, with a license check first. The command
' path calls IsValidJumpingReference, which looks for JumpingReference extended data on the picked
' entity, and shows the dialog only when that data is absent. ChangePortName writes the PORT_NAME
' attribute of a port block reference and GetCurrentPortName reads it, each in its own
' transaction. ChangePortName first moves other references off a shared symbol definition, so they
' no longer share the definition the selected symbol uses.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Text
Imports System.Runtime.InteropServices
Imports System
Imports System.Linq
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports RenneRo
Imports RenneRo.ResManager


Public Class EditSymbolPort
    Const SymbolPortBlockName As String = "PORT"
    ''' <summary>
    ''' Attribute tags are upper-cased before being compared with this value, so matching ignores
    ''' case only while this value stays upper-case.
    ''' </summary>
    Const SymbolPortNameTag As String = "PORT_NAME"
    ''' <summary>
    ''' Each instance has one resource manager, which supplies the prompt and message strings and is
    ''' given to the dialog before each dialog instance is built.
    ''' </summary>
    Dim oResManager As New RenneRo.ResManager


    ''' <summary>
    ''' The command checks the license and asks for a symbol. It opens the dialog only when the pick
    ''' succeeds and the entity lacks JumpingReference extended data; otherwise it prints the
    ''' InvalidSelection message.
    ''' </summary>
    <CommandMethod("HyDrawEditPortName")>
    Public Sub EditPortName()

        Dim acDoc As Document
        Dim oLicense As New RenneRen.CLicenseCheck
        Dim error_msg As String = String.Empty
        ' A failed license check ends the command without writing error_msg to the editor.
        If Not oLicense.CheckLicenseOnCommandRun(error_msg) Then
            oLicense = Nothing
            Exit Sub
        End If
        oLicense = Nothing

        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        If Not acDoc Is Nothing Then
            Dim SymbolObjID As ObjectId
            If HyDrawCAD_CommonFunction.CCommand.SelectASymbol(acDoc, SymbolObjID, oResManager.GetString("SelectSymbol"), False) = True Then

                frmEditPortName.SetResourceManager(oResManager)

                Dim oFrmEditPortName As New frmEditPortName(SymbolObjID)
                If oFrmEditPortName Is Nothing Then
                    Exit Sub
                End If

                ' True means the entity carries JumpingReference extended data, so such entities
                ' are refused here rather than edited.
                If Not IsValidJumpingReference(SymbolObjID) Then
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFrmEditPortName)
                    oFrmEditPortName.Dispose()
                Else
                    acDoc.Editor.WriteMessage(oResManager.GetString("InvalidSelection") + vbNewLine)
                    oFrmEditPortName.Dispose()
                    oFrmEditPortName = Nothing
                    Exit Sub
                End If

                oFrmEditPortName = Nothing

            End If

        End If

    End Sub

    ''' <summary>
    ''' Reports whether the entity has extended data registered under JumpingReference, opening it
    ''' read-only in a short transaction. No data gives False. An AutoCAD exception aborts the
    ''' transaction, and the function then falls through to the Boolean default, False.
    ''' </summary>
    Public Function IsValidJumpingReference(JumpID As ObjectId) As Boolean
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim oEnt As Entity = acTrans.GetObject(JumpID, OpenMode.ForRead)

                Dim pEntRb As ResultBuffer
                pEntRb = oEnt.GetXDataForApplication("JumpingReference")
                If pEntRb Is Nothing Then
                    Return False
                End If

                pEntRb.Dispose()
                Return True
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Overload for callers that already hold a symbol id: a non-null id opens the dialog directly,
    ''' and a null id falls back to the interactive pick. Neither path applies the JumpingReference
    ''' test used by the command.
    ''' </summary>
    Public Sub EditPortName(SymbolID As ObjectId)

        Dim acDoc As Document
        Dim oLicense As New RenneRen.CLicenseCheck
        Dim error_msg As String = String.Empty
        If Not oLicense.CheckLicenseOnCommandRun(error_msg) Then
            oLicense = Nothing
            Exit Sub
        End If
        oLicense = Nothing

        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        If Not SymbolID.IsNull Then

            frmEditPortName.SetResourceManager(oResManager)

            Dim oFrmEditPortName As New frmEditPortName(SymbolID)

            If oFrmEditPortName Is Nothing Then
                Exit Sub
            End If
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFrmEditPortName)
            oFrmEditPortName.Dispose()
            oFrmEditPortName = Nothing
        Else

            If Not acDoc Is Nothing Then

                If HyDrawCAD_CommonFunction.CCommand.SelectASymbol(acDoc, SymbolID, oResManager.GetString("SelectSymbol"), False) = True Then

                    frmEditPortName.SetResourceManager(oResManager)

                    Dim oFrmEditPortName As New frmEditPortName(SymbolID)
                    If oFrmEditPortName Is Nothing Then
                        Exit Sub
                    End If

                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(oFrmEditPortName)
                    oFrmEditPortName.Dispose()
                    oFrmEditPortName = Nothing

                End If

            End If

        End If
    End Sub


    ''' <summary>
    ''' Sets Name on the port reference's PORT_NAME attributes in one transaction under a document
    ''' lock. An AutoCAD exception aborts the transaction, so no partial change is committed.
    ''' </summary>
    Private Sub ChangePortName(acDoc As Document, SymbolObjID As ObjectId, PortObjId As ObjectId, Name As String)

        Using acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction, acDocLock As DocumentLock = acDoc.LockDocument()

            Try
                Dim oSymbol As BlockReference = acTrans.GetObject(SymbolObjID, OpenMode.ForWrite)
                Dim oSymbolBlockTbl As BlockTableRecord = acTrans.GetObject(oSymbol.BlockTableRecord, OpenMode.ForRead)

                Dim IDCollection As ObjectIdCollection = oSymbolBlockTbl.GetBlockReferenceIds(True, False)
                ' When more than one direct reference shares the symbol's definition, the
                ' definition is copied through Wblock and Insert and the other references are
                ' moved to the copy. Example: references A (selected), B and C to one definition
                ' leave A on the original and B and C on a new GUID-named copy.
                If IDCollection.Count > 1 Then
                    Dim BlockBDB As Database = acDoc.Database.Wblock(oSymbolBlockTbl.ObjectId)
                    Dim DestBId As ObjectId = acDoc.Database.Insert(String.Empty, BlockBDB, True)

                    Dim oDestBTR As BlockTableRecord = acTrans.GetObject(DestBId, OpenMode.ForWrite)
                    ' Insert was given an empty name, so a fresh GUID gives the copy a name
                    ' unlikely to clash with existing blocks.
                    oDestBTR.Name = Guid.NewGuid.ToString

                    oDestBTR.Dispose()
                    BlockBDB.Dispose()

                    'making sure each of the previous block reference now points to the new block
                    For Each ID As ObjectId In IDCollection
                        Dim RefID As ObjectId = ID
                        If RefID <> SymbolObjID Then
                            Dim oBlkRef As BlockReference = acTrans.GetObject(RefID, OpenMode.ForWrite)
                            oBlkRef.BlockTableRecord = DestBId
                        End If
                    Next
                End If

                Dim oBlkRefPort As BlockReference = acTrans.GetObject(PortObjId, OpenMode.ForWrite)


                Dim AttList As New Collection
                Dim AttCol As AttributeCollection = oBlkRefPort.AttributeCollection
                For Each AttR As ObjectId In AttCol
                    Dim AttRObj As AttributeReference = acTrans.GetObject(AttR, OpenMode.ForRead)
                    ' The attribute is reopened for write only when its tag matches, and every
                    ' matching attribute receives the new name.
                    If AttRObj.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                        AttRObj.UpgradeOpen()
                        AttRObj.TextString = Name
                    End If
                Next
                ' Regenerates the drawing so the changed attribute text is redrawn.
                acDoc.Editor.Regen()
                acTrans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                acTrans.Abort()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Returns the text of the port's PORT_NAME attribute, or the empty string when no tag matches
    ''' or an AutoCAD exception occurs. With several matches, the last one in the collection wins.
    ''' The transaction is disposed in Finally because it is not in a Using block.
    ''' </summary>
    Private Function GetCurrentPortName(acDoc As Document, PortObjId As ObjectId) As String

        Dim acTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
        GetCurrentPortName = String.Empty

        Try
            Dim oPort As BlockReference = acTrans.GetObject(PortObjId, OpenMode.ForRead)

            Dim AttList As New Collection
            Dim AttCol As AttributeCollection = oPort.AttributeCollection
            For Each AttR As ObjectId In AttCol
                Dim AttRObj As AttributeReference = acTrans.GetObject(AttR, OpenMode.ForRead)
                If AttRObj.Tag.ToUpperInvariant() = SymbolPortNameTag Then
                    GetCurrentPortName = AttRObj.TextString
                End If
            Next

            acTrans.Commit()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            acTrans.Abort()
        Finally
            acTrans.Dispose()
        End Try

    End Function
End Class
