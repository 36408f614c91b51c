' Gathers block references that carry this application's extended data, keeps only those that
' count for a parts list, and reads accessory data from one symbol. Both selection functions pass
' each candidate id to IsValidSymbolAndIncludedInPartsList, which leaves the decision to the
' supplied SymbolProperty. Each per-entity check and accessory read opens the entity read-only in
' its own short transaction, and an exception aborts that transaction instead of propagating.
Imports System.Security.Permissions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports HyDrawCAD_InsertSymbol
Imports HyDrawSystem
Imports RenneRo

Public Module FunctionsAndVariables

    Dim oResManager As ResManager
    Public Const SelectedBackColor As Integer = 6936057

    ''' <summary>
    ''' The two filter entries are combined with AND, so only INSERT entities tagged with the
    ''' "VESTHyDraw" application match. Returns an empty collection, not Nothing, when nothing
    ''' matches or no candidate passes the check.
    ''' </summary>
    Public Function SelectAllSymbols(ByVal acDoc As Document, ByVal oSymbolProperty As SymbolProperty) As ObjectIdCollection
        Dim aFilter(1) As TypedValue
        aFilter(0) = New TypedValue(DxfCode.Start, "INSERT")
        aFilter(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw")
        Dim oFilter As New SelectionFilter(aFilter)
        Dim oSelResult As PromptSelectionResult = acDoc.Editor.SelectAll(oFilter)

        SelectAllSymbols = New ObjectIdCollection()
        If oSelResult.Status = PromptStatus.OK Then
            For Each ObjId As ObjectId In oSelResult.Value.GetObjectIds()
                ' Each id is opened in a separate transaction by the check, so candidates are
                ' tested one at a time.
                If IsValidSymbolAndIncludedInPartsList(oSymbolProperty, ObjId, acDoc) Then SelectAllSymbols.Add(ObjId)
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns False and leaves the caller's collection untouched on cancel or an empty pick. On OK
    ''' it replaces the collection with a new one, which can still be empty if no picked entity
    ''' passes the check.
    ''' </summary>
    Public Function SelectSymbols(ByVal acDoc As Document, ByRef ObjIdCollection As ObjectIdCollection, ByVal oSymbolProperty As SymbolProperty) As Boolean
        Dim oResMgr As New ResManager

        ' The OR group accepts either application name and sets no entity type, so envelopes
        ' tagged "VESTHyDrawEnv" can be picked as well as symbols.
        Dim aFilter(3) As TypedValue
        aFilter(0) = New TypedValue(DxfCode.Operator, "<OR")
        aFilter(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDraw")
        aFilter(2) = New TypedValue(DxfCode.ExtendedDataRegAppName, "VESTHyDrawEnv")
        aFilter(3) = New TypedValue(DxfCode.Operator, "OR>")
        Dim oFilter As New SelectionFilter(aFilter)
        Dim oPromptSelOption As New PromptSelectionOptions
        oPromptSelOption.MessageForAdding = oResMgr.GetString("SelectSymbols")
        oPromptSelOption.AllowDuplicates = False

        Dim oSelResult As PromptSelectionResult = acDoc.Editor.GetSelection(oPromptSelOption, oFilter)
        If oSelResult.Status = PromptStatus.OK Then
            Dim aObjectIds As ObjectId() = oSelResult.Value.GetObjectIds()
            ObjIdCollection = New ObjectIdCollection()
            For Each ObjId As ObjectId In aObjectIds
                If IsValidSymbolAndIncludedInPartsList(oSymbolProperty, ObjId, acDoc) Then ObjIdCollection.Add(ObjId)
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: a valid port symbol always passes, a valid non-component symbol
    ''' passes only with a valid subsystem, and any other valid symbol or an envelope passes only if
    ''' included in the parts list. Anything else gives False.
    ''' </summary>
    Function IsValidSymbolAndIncludedInPartsList(ByVal oSymbolProperty As SymbolProperty, ByVal SymbolId As ObjectId, ByVal acDoc As Document) As Boolean
        Dim isValid As Boolean = False

        Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim AcadObj As Entity = oTrans.GetObject(SymbolId, OpenMode.ForRead)
                If oSymbolProperty.IsValidSymbol(AcadObj) Then
                    If oSymbolProperty.IsPortSymbol(AcadObj) Then
                        isValid = True
                    ElseIf oSymbolProperty.IsNoneComponentSymbol(AcadObj) Then
                        If oSymbolProperty.IsValidSubSystem(AcadObj) Then
                            isValid = True
                        Else
                            isValid = False
                        End If
                    Else
                        isValid = oSymbolProperty.IsIncludedinPartList(AcadObj)
                    End If
                ElseIf oSymbolProperty.IsEnvelope(AcadObj) Then
                    isValid = oSymbolProperty.IsIncludedinPartList(AcadObj)
                End If

                oTrans.Commit()
            Catch ex As System.Exception
                ' isValid keeps whatever it held when the exception was thrown, so a failed open
                ' returns False.
                oTrans.Abort()
            End Try
        End Using

        Return isValid
    End Function

    ''' <summary>
    ''' Returns Nothing if opening or reading the entity throws.
    ''' </summary>
    Public Function ReadSymbolAccessories(ByVal oSymbolProperty As SymbolProperty, ByVal SymbolId As ObjectId, ByVal acDoc As Document) As Accessories
        ReadSymbolAccessories = Nothing

        Using oTrans As Transaction = acDoc.Database.TransactionManager.StartTransaction
            Try
                Dim AcadObj As Entity = oTrans.GetObject(SymbolId, OpenMode.ForRead)
                ReadSymbolAccessories = oSymbolProperty.ReadAccessory(AcadObj)

                oTrans.Commit()
            Catch ex As System.Exception
                oTrans.Abort()
            End Try
        End Using
    End Function

End Module
