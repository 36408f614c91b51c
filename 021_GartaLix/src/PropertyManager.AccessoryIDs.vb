' Assigns item IDs to the accessories attached to the component shown in the property grid. IDs
' come either from document-wide counters kept by CUtility or as suffixes of the component's own
' ID. AssignAccessoryItemID is the main path: it reads the drawing settings and fills only empty
' IDs, in list order. Each new suffix is derived from the ID just given to the previous accessory,
' so the order of the Accessories list decides the numbering. Whenever a number is drawn from a
' document counter, it is passed to the matching CUtility save call before moving on. Smaller
' helpers find the last ID used, detect duplicate IDs, group accessories by model code, resolve
' AutoCAD handles and name balloon types.
Imports System.Collections.Generic
Imports System.Drawing.Design
Imports System.Data.OleDb
Imports System.Data
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports RenneRo

Imports ZalviNex2021_Utility
Imports LicenseCode
Imports JalnoVikControls
Imports JalnoVikSystem
Imports JalnoVikSystem.JalnoVikPropertyGrid
Imports System.Windows.Forms
Imports ZalviNex_DataInterface
Imports ZalviNex_Connections
Imports Autodesk.AutoCAD.Colors
Imports Acad = Autodesk.AutoCAD

Partial Public Class PropertyManager
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Fills every accessory whose ItemID is empty and leaves IDs that are already set untouched.
    ''' The whole body sits in a Try with an empty Catch. An exception anywhere stops the numbering
    ''' silently, and accessories reached before it keep their new IDs.
    ''' </summary>
    Private Sub AssignAccessoryItemID(ByVal oAccessories As Accessories)
        Try
            Dim ID As String
            Dim KeyValue As String
            ' The selected grid object is used late-bound, so its internal properties and Symbol
            ' are looked up by name at run time.
            Dim oMainComponent = HyDrawPropertyGrid.SelectedObject
            Dim oCompData As ComponentData
            Dim ltDrawingSetting As Settings
            ' When accessories are excluded from the parts list they get no generated ID: each
            ' becomes editable and an empty one shows "?". If the property lookup throws, the
            ' empty Catch swallows it and the method goes on to normal numbering.
            Try
                If oMainComponent.internalproperties.item("IncludedAccessoriesinPartsList").value = False Then
                    For i As Integer = 0 To oAccessories.Count - 1
                        oAccessories(i).ItemID.IsReadonly = False
                        If oAccessories(i).ItemID.Value = String.Empty Then
                            oAccessories(i).ItemID.Value = "?"
                        End If
                    Next
                    Exit Sub
                End If
            Catch
            End Try
            ' ltDrawingSetting is read from the document here and decides naming style and
            ' grouping. The DrgSetting field supplies the separator and counting options, so both
            ' are consulted below.
            ltDrawingSetting = CUtility.ReadData(oDocument)
            oCompData = New ComponentData
            If oAccessories.Count > 0 Then
                ' Document-wide numbering: each empty accessory draws the next ID from a CUtility
                ' counter chosen by naming style. The drawn value is handed to the matching save
                ' call before the next accessory is handled.
                If Not DrgSetting.DisplayAccessoryItemIDAsPerComponent Then
                    Dim StrItemID As String
                    For j As Integer = 0 To oAccessories.Count - 1
                        If oAccessories(j).ItemID.Value = String.Empty Then
                            If ltDrawingSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                                ' ISO style prefixes the number with a medium code looked up from
                                ' the component type's group, and the counter is requested and
                                ' saved per medium code.
                                Dim typegroup As String = oCompData.GetComponentTypeGroupInternalName(oAccessories(j).ComponentType)
                                Dim MediumCode As String = oCompData.GetMediumCode(typegroup)
                                StrItemID = CUtility.GetNewItemIDMediumCode(oDocument, MediumCode)
                                oAccessories(j).ItemID.Value = MediumCode & StrItemID
                                CUtility.SaveLastItemIDUsedWithMediumCode(StrItemID, oDocument, MediumCode)
                            ElseIf ltDrawingSetting.GroupByComponentCode Then
                                ' Grouping by component code requests and saves the counter per
                                ' component type and code, and the code itself becomes the ID's
                                ' prefix.
                                Dim composedComponentCode As String = oAccessories(j).ComponentCode
                                StrItemID = CUtility.GetNewItemIDComponentCode(oDocument, oAccessories(j).ComponentType, composedComponentCode)
                                oAccessories(j).ItemID.Value = composedComponentCode & StrItemID
                                CUtility.SaveLastComponentCodeItemIDUsed(oDocument, oAccessories(j).ComponentType, composedComponentCode, StrItemID)
                            Else
                                StrItemID = CUtility.GetNewItemID(oDocument)
                                oAccessories(j).ItemID.Value = StrItemID
                                CUtility.SaveLastItemIDUsed(StrItemID, oDocument)
                            End If
                        End If
                    Next
                    Exit Sub
                End If
                ' Per-component numbering: accessory IDs are built from the main component's own
                ' ItemID (KeyValue), the separator and a running suffix.
                ID = oMainComponent.Symbol.ShapeID
                Dim Ent As Entity = GetEntityFromHandle(ID)
                Dim blnItemIDExit As Boolean = False
                If Not oMainComponent Is Nothing Then
                    KeyValue = oMainComponent.Symbol.ItemID.value.ToString
                Else
                    KeyValue = CUtility.GetNewItemID(oDocument)
                End If
                ' The separator is empty unless the setting is kDash or kDot. With an empty
                ' separator the suffix follows KeyValue directly, so key "12" and suffix "3" give
                ' "123".
                Dim strOriginalCode As String = ""
                If DrgSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDash Then
                    strOriginalCode = "-"
                ElseIf DrgSetting.ItemIDSeparator = Settings.EnumItemIDSeparator.kDot Then
                    strOriginalCode = "."
                End If
                ' A key such as "12-1", or "121" with no separator, is shortened by its separator
                ' and 1 to "12", and the accessories are shifted to start at 2, so the first one
                ' becomes "12-2". A key of two characters or fewer gets the separator and "A"
                ' appended, and the numbering is not shifted.
                If DrgSetting.DisplayItemIDAsNo1 Then
                    If KeyValue.EndsWith(strOriginalCode & "1") Then
                        If KeyValue.Length > 2 Then
                            KeyValue = KeyValue.Remove(KeyValue.Length - strOriginalCode.Length - 1)
                            blnItemIDExit = True
                        Else
                            KeyValue = KeyValue & strOriginalCode & "A"
                        End If
                    End If
                End If
                ' Each accessory is numbered from its predecessor's ID, which may have been
                ' assigned on the previous pass of this loop. An ID already set partway down the
                ' list therefore becomes the base for the accessories after it.
                For i As Integer = 0 To oAccessories.Count - 1
                    Dim LastCode As String = String.Empty
                    If i <> 0 Then
                        LastCode = oAccessories(i - 1).ItemID.Value
                    End If
                    If oAccessories(i).ItemID.Value = String.Empty Then
                        Dim StrItemID As String = String.Empty
                        ' Without a predecessor ID the suffix starts fresh. Numeric counting gives
                        ' i+1, or i+2 when the key was shortened. Alphabetic counting gives "A"
                        ' (code 64 plus 1) or "B" whatever i is. If AccessoryItemIDCount is
                        ' neither value, StrItemID stays empty.
                        If LastCode = "" Then
                            Dim iFrstChar As Integer = Asc("@")
                            If blnItemIDExit Then
                                If DrgSetting.AccessoryItemIDCount = Settings.EnumItemIDCount.kNumeric Then
                                    StrItemID = KeyValue & strOriginalCode & CStr(i + 2)
                                ElseIf DrgSetting.AccessoryItemIDCount = Settings.EnumItemIDCount.kAlphabetic Then
                                    StrItemID = KeyValue & strOriginalCode & Chr(iFrstChar + 2)
                                End If
                            Else
                                If DrgSetting.AccessoryItemIDCount = Settings.EnumItemIDCount.kNumeric Then
                                    StrItemID = KeyValue & strOriginalCode & CStr(i + 1)
                                ElseIf DrgSetting.AccessoryItemIDCount = Settings.EnumItemIDCount.kAlphabetic Then
                                    StrItemID = KeyValue & strOriginalCode & Chr(iFrstChar + 1)
                                End If
                            End If
                        Else
                            Dim StrLastNumber As String = String.Empty
                            Dim StrLastCode As String = String.Empty
                            ' Splits LastCode into a prefix (StrLastCode) and a trailing counter
                            ' (StrLastNumber), trying a two-character counter first. If Substring
                            ' runs past the end of the string, the empty Catch leaves
                            ' StrLastNumber empty and the single-character fallback below takes
                            ' over.
                            If LastCode.Length > 1 Then
                                Try
                                    If strOriginalCode = String.Empty Then
                                        StrLastNumber = LastCode.Substring(KeyValue.Length, 2)
                                    ElseIf LastCode.Contains(strOriginalCode) Then
                                        If ltDrawingSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                                            ' ISO style takes everything after the last separator,
                                            ' so a nested ID such as "12-3-4" is counted on its
                                            ' final part, "4".
                                            StrLastNumber = LastCode.Substring(LastCode.LastIndexOf(strOriginalCode) + 1)
                                        Else
                                            StrLastNumber = LastCode.Substring(LastCode.IndexOf(strOriginalCode) + 1, 2)
                                        End If
                                    Else
                                        StrLastNumber = LastCode.Substring(LastCode.Length - 2, 2)
                                    End If
                                Catch
                                End Try
                                ' Falls back to a single character when the two-character read
                                ' failed, is not a number, or picked up a separator. Example with
                                ' "-" and non-ISO style: LastCode "12-2" makes Substring(3, 2)
                                ' throw, so StrLastNumber becomes "2" and StrLastCode becomes
                                ' "12-".
                                If Not IsNumeric(StrLastNumber) Or StrLastNumber.Contains(".") Or StrLastNumber.Contains("-") Then
                                    If strOriginalCode = String.Empty Then
                                        ' Without a separator, the counter is the single character
                                        ' right after KeyValue, and the prefix is the first
                                        ' KeyValue.Length characters of LastCode.
                                        StrLastNumber = CStr(LastCode(KeyValue.Length))
                                        StrLastCode = LastCode.Remove(KeyValue.Length)
                                    ElseIf LastCode.Contains(strOriginalCode) Then
                                        If ltDrawingSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                                            StrLastNumber = CStr(LastCode(LastCode.LastIndexOf(strOriginalCode) + 1))
                                            StrLastCode = LastCode.Remove(LastCode.LastIndexOf(strOriginalCode) + 1)
                                        Else
                                            StrLastNumber = CStr(LastCode(LastCode.IndexOf(strOriginalCode) + 1))
                                            StrLastCode = LastCode.Remove(LastCode.IndexOf(strOriginalCode) + 1)
                                        End If
                                    Else
                                        StrLastNumber = LastCode.Substring(LastCode.Length - 1)
                                        StrLastCode = LastCode.Remove(LastCode.Length - 1)
                                    End If
                                Else
                                    ' The two-character read was numeric, so only the prefix is
                                    ' cut off. It ends at KeyValue's length, or just after the
                                    ' separator.
                                    If strOriginalCode = String.Empty Then
                                        StrLastCode = LastCode.Remove(KeyValue.Length)
                                    ElseIf LastCode.Contains(strOriginalCode) Then
                                        If ltDrawingSetting.NamingStyle = Settings.EnumNamingStyle.kISOStyle Then
                                            StrLastCode = LastCode.Remove(LastCode.LastIndexOf(strOriginalCode) + 1)
                                        Else
                                            StrLastCode = LastCode.Remove(LastCode.IndexOf(strOriginalCode) + 1)
                                        End If
                                    Else
                                        StrLastCode = LastCode.Remove(LastCode.Length - 1)
                                    End If
                                End If
                            Else
                                ' A one-character LastCode is entirely counter with an empty
                                ' prefix, so "5" becomes "6" below.
                                StrLastNumber = CStr(LastCode(LastCode.Length - 1))
                                StrLastCode = LastCode.Remove(LastCode.Length - 1, 1)
                            End If
                            ' Numeric counters are incremented as numbers, so leading zeros are
                            ' lost ("09" becomes "10"). Prefix "12-" with counter "2" gives
                            ' "12-3".
                            If IsNumeric(StrLastNumber) Then
                                StrItemID = StrLastCode & CStr(CDbl(StrLastNumber) + 1)
                            Else
                                ' Letters advance by character code, so "A" becomes "B". ToChar
                                ' needs a one-character string; anything else throws and ends the
                                ' method through the outer Catch.
                                Dim nLastChar As Integer = System.Convert.ToInt32(System.Convert.ToChar(StrLastNumber))
                                StrItemID = StrLastCode & Chr(nLastChar + 1)
                            End If
                        End If
                        ' A leading separator appears when KeyValue is empty, as in "-1". It is
                        ' dropped so the ID starts with the counter.
                        If strOriginalCode <> String.Empty AndAlso StrItemID.StartsWith(strOriginalCode) Then
                            StrItemID = StrItemID.Remove(0, 1)
                        End If
                        oAccessories(i).ItemID.Value = StrItemID.Trim
                        Dim nID As Integer = 0
                        ' Only an ID that parses as a whole integer, such as "3" from an empty key
                        ' with no separator, is recorded as the document's last item ID. Composite
                        ' IDs like "12-3" fail TryParse, so nothing is saved for them.
                        Integer.TryParse(StrItemID, nID)
                        If nID > 0 Then CUtility.SaveLastItemIDUsed(CStr(nID), oDocument)
                    End If
                Next
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Scans the 1-based Collection from its end and returns the last non-blank ItemID, untrimmed.
    ''' With no such entry the loop ends without a Return, so the function yields Nothing.
    ''' </summary>
    Private Function GetLastUsedAccessoryIDofSameModel(ByVal oAccColl As Microsoft.VisualBasic.Collection) As String
        For i As Integer = oAccColl.Count To 1 Step -1
            Dim Accessory As Accessory = oAccColl(i)
            If Accessory.ItemID.Value.Trim <> "" Then Return (Accessory.ItemID.Value)
        Next
    End Function
    ''' <summary>
    ''' Picks the ID with the highest trailing counter: the last two characters if they are numeric
    ''' without a dot, otherwise the last character. Two numeric counters compare as integers, so
    ''' "122" beats "121"; otherwise the strings are compared. Because LastUsedNo starts empty, the
    ''' first non-blank ID is always taken before any real comparison. An exception returns the best
    ''' ID found so far.
    ''' </summary>
    Private Function GetLastUsedAccessoryID(ByVal oAccessories As Accessories) As String
        Dim LastUsedID As String = String.Empty
        Dim LastUsedNo As String = String.Empty
        Dim strNoValue As String = String.Empty
        Dim strItemIDValue As String = String.Empty
        Try
            For Each oAccessory As Accessory In oAccessories
                If oAccessory.ItemID.Value.Trim <> "" Then
                    strNoValue = String.Empty
                    strItemIDValue = oAccessory.ItemID.Value
                    If strItemIDValue.Length > 1 Then
                        strNoValue = strItemIDValue.Substring(strItemIDValue.Length - 2, 2)
                        If Not IsNumeric(strNoValue) Or strNoValue.Contains(".") Then
                            strNoValue = CStr(strItemIDValue(strItemIDValue.Length - 1))
                        End If
                    Else
                        strNoValue = CStr(strItemIDValue(strItemIDValue.Length - 1))
                    End If
                    If IsNumeric(strNoValue) And IsNumeric(LastUsedNo) Then
                        If CInt(strNoValue) > CInt(LastUsedNo) Then
                            LastUsedNo = strNoValue
                            LastUsedID = strItemIDValue
                        End If
                    Else
                        If strNoValue > LastUsedNo Then
                            LastUsedNo = strNoValue
                            LastUsedID = strItemIDValue
                        End If
                    End If
                End If
            Next
        Catch ex As System.Exception

        End Try
        Return LastUsedID
    End Function
    ''' <summary>
    ''' Gathers every accessory whose trimmed, non-blank model code matches oAccessory's, ignoring
    ''' case. The Collection is keyed by NameID, so a repeated NameID makes Add throw, and nothing
    ''' here catches it. Returns True, with the group in oAccColl, only when the group has more than
    ''' one member and at least one of them is in the oInitialAccessories field.
    ''' </summary>
    Private Function IsSameModelCodeExit(ByVal oAccessories As Accessories, _
                                         ByVal oAccessory As Accessory, _
                                         ByRef oAccColl As Microsoft.VisualBasic.Collection) As Boolean
        Dim oSameModelColl As New Microsoft.VisualBasic.Collection
        For Each oAcc As Accessory In oAccessories
            If oAcc.ModelData.item("ModelCode").Value.Trim <> "" Then
                If UCase(oAcc.ModelData.item("ModelCode").Value.Trim) = UCase(oAccessory.ModelData.item("ModelCode").Value.Trim) Then
                    oSameModelColl.Add(oAcc, oAcc.NameID)
                End If
            End If
        Next
        If oSameModelColl.Count > 1 Then
            For Each oSameModelAcc As Accessory In oSameModelColl
                For Each oInitialAcc As Accessory In oInitialAccessories
                    If oInitialAcc.NameID = oSameModelAcc.NameID Then
                        oAccColl = oSameModelColl
                        Return True
                    End If
                Next
            Next
            ' A group with no initial member returns False and leaves oAccColl as the caller
            ' passed it, unlike the single-match case below, which clears it.
            Return False
        Else
            oAccColl = Nothing
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the last non-empty ItemID in list order, but only when the oInitialAccessories field
    ''' has entries. Otherwise, or on an exception, it returns an empty string.
    ''' </summary>
    Private Function GetLastUsedAccessoryIndex(ByVal oAccessories As Accessories) As String
        Dim lastAcc As String = String.Empty
        Try
            If oInitialAccessories.Count > 0 Then
                For Each oAcessory As Accessory In oAccessories
                    If oAcessory.ItemID.Value <> String.Empty Then lastAcc = oAcessory.ItemID.Value
                Next
            End If
        Catch ex As System.Exception
        End Try
        Return lastAcc
    End Function
    ''' <summary>
    ''' Gives each empty accessory a fresh document-wide ID, retrying while the candidate already
    ''' belongs to an accessory in the same list, compared without regard to case.
    ''' </summary>
    Private Sub AssignSystemAccessoryID(ByRef oAccessries As Accessories)
        If Not oAccessries Is Nothing Then
            If oAccessries.Count > 0 Then
                Dim strID As String = String.Empty
                Dim strAccessoryID As String = String.Empty
                For Each AccessoryElm As Accessory In oAccessries
                    If AccessoryElm.ItemID.Value = String.Empty Then
                        Dim blnExitAccessoryID As Boolean = True
                        strID = CUtility.GetNewItemID(oDocument)
                        Do While (IsAccessoryIDExists(strID, oAccessries))
                            ' The retry calls the overload that takes the rejected ID, so each new
                            ' candidate is derived from the previous one rather than drawn again
                            ' from the document.
                            strID = CUtility.GetNewItemID(strID)
                        Loop
                        strAccessoryID = strID
                        AccessoryElm.ItemID.Value = strAccessoryID
                    End If
                Next
                ' The counter is saved once, after the loop, with whichever ID was assigned last.
                CUtility.SaveLastItemIDUsed(strAccessoryID, oDocument)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maps 1 to 26 onto "A" to "Z" (character code 64 plus Index). Larger values add a leading "A"
    ''' for each 26 removed, so 27 gives "AA", 28 gives "AB" and 53 gives "AAA".
    ''' </summary>
    Private Function GetSuffixChar(ByVal Index As Integer) As String
        If Index <= 26 Then
            Return Chr(64 + Index).ToString
        Else
            Return "A" + GetSuffixChar(Index - 26)
        End If
    End Function
    ''' <summary>
    ''' Upper-cases both IDs with the culture from resManager before comparing, so "12-a" matches
    ''' "12-A". The declared return type is String, so True and False come back as strings and are
    ''' converted to Boolean where the result is used as a condition.
    ''' </summary>
    Private Function IsAccessoryIDExists(ByVal ID As String, ByVal oAccess As Accessories) As String
        For Each Access As Accessory In oAccess
            If Access.ItemID.Value.ToUpper(resManager.GetEnCurrentCulture) = ID.ToUpper(resManager.GetEnCurrentCulture) Then
                Return True
            End If
        Next
        Return False
    End Function

    'Added on 12 Apr 08
    Private Function GetEntityFromHandle(ByVal EntityHandleValue As String) As Autodesk.AutoCAD.DatabaseServices.Entity
        Dim ObjId As Autodesk.AutoCAD.DatabaseServices.ObjectId
        ' The handle string is converted with CLng before the Handle is built. GetObjectId runs
        ' outside the Try, so any exception it raises reaches the caller instead of producing
        ' Nothing.
        ObjId = oDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(EntityHandleValue)), 0)
        Dim tm As Autodesk.AutoCAD.DatabaseServices.TransactionManager = Me.oTransactionManager
        ' Opens the entity read-only in a short transaction and commits it before returning. A
        ' failed open or cast aborts the transaction, and the function returns Nothing.
        Using trans As Autodesk.AutoCAD.DatabaseServices.Transaction = tm.StartTransaction()
            Try
                Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity = CType(trans.GetObject(ObjId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                trans.Commit()
                Return ent
            Catch ex As System.Exception
                trans.Abort()
            End Try
        End Using
        Return Nothing
    End Function
    Private Function GetObjectIDFromHandle(ByVal EntityHandleValue As String) As ObjectId
        ' Uses the same handle conversion as GetEntityFromHandle but returns the ObjectId without
        ' opening the object.
        Return oDocument.Database.GetObjectId(False, New Autodesk.AutoCAD.DatabaseServices.Handle(CLng(EntityHandleValue)), 0)
    End Function

    'Added on 17 Jun 09
    Public Function GetBallonTypeString(ByVal BalloonType As Settings.EnumBalloonType) As String
        ' Maps each balloon type to its localized name from resManager. Values outside the listed
        ' cases fall back to the "None" string.
        Select Case BalloonType
            Case Settings.EnumBalloonType.kNone
                Return resManager.GetString("None")
            Case Settings.EnumBalloonType.kCircle
                Return resManager.GetString("Circle")
            Case Settings.EnumBalloonType.kOval
                Return resManager.GetString("Oval")
            Case Settings.EnumBalloonType.kRectangle
                Return resManager.GetString("Rectangle")
            Case Settings.EnumBalloonType.kRoundedRectangle
                Return resManager.GetString("RoundedRectangle")
            Case Settings.EnumBalloonType.kHexagon
                Return resManager.GetString("Hexagon")
            Case Else
                Return resManager.GetString("None")
        End Select
    End Function
End Class
