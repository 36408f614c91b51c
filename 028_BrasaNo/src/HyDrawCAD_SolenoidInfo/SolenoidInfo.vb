Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Global.HyDrawCAD_SolenoidInfo

    ''' <summary>
    ''' The solenoids of a symbol, as the insert writes them: an attribute "Solenoid&lt;ID&gt;ID" holds a
    ''' solenoid's ID, and "Solenoid&lt;ID&gt;Function" its functions, all of them one a line in the XData
    ''' string registered under the tag's name, the ones shown as the attribute's text.
    ''' </summary>
    Public Class SolenoidInfo

        ''' <summary>
        ''' A function of solenoids: its name, the name without spaces that identifies it, whether the
        ''' symbol shows it, and the symbols that use it.
        ''' </summary>
        Public Class SolenoidFunction
            Public Property Name As String
            Public Property InternalName As String
            Public Property Show As Boolean
            Public ReadOnly Property Symbols As New List(Of Entity)

            Public Sub New(ByVal FunctionName As String)
                Name = FunctionName
                InternalName = FunctionName.Replace(" ", String.Empty)
            End Sub

            Public Sub AddSymbol(ByVal oSymbol As Entity)
                If Not Symbols.Any(Function(s) s.ObjectId = oSymbol.ObjectId) Then Symbols.Add(oSymbol)
            End Sub

            ''' <summary>
            ''' A list box shows the function by its name.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Name
            End Function
        End Class

        ''' <summary>
        ''' Gives the function its new name in the symbol, and in the symbols of a sub-system's block:
        ''' each line of a function attribute's stored list that is the function (spaces left out, case
        ''' ignored), and that line where the attribute's text shows it.
        ''' </summary>
        Public Sub UpdatFunctionNameInSymbol(ByVal oDoc As Document, ByVal oSymbol As Entity, ByVal oFunction As SolenoidFunction)
            Using acLckDoc As DocumentLock = oDoc.LockDocument()
                Using acTrans As Transaction = oDoc.Database.TransactionManager.StartTransaction()
                    Dim oBlkRef As BlockReference = TryCast(acTrans.GetObject(oSymbol.ObjectId, OpenMode.ForRead), BlockReference)
                    If oBlkRef IsNot Nothing Then
                        RenameInAttributes(acTrans, oBlkRef, oFunction)
                        Dim oBlkDef As BlockTableRecord = acTrans.GetObject(oBlkRef.BlockTableRecord, OpenMode.ForRead)
                        For Each oId As ObjectId In oBlkDef
                            Dim oChild As BlockReference = TryCast(acTrans.GetObject(oId, OpenMode.ForRead), BlockReference)
                            If oChild IsNot Nothing Then RenameInAttributes(acTrans, oChild, oFunction)
                        Next
                    End If
                    acTrans.Commit()
                End Using
            End Using
        End Sub

        Private Sub RenameInAttributes(ByVal acTrans As Transaction, ByVal oBlkRef As BlockReference, ByVal oFunction As SolenoidFunction)
            For Each oAttId As ObjectId In oBlkRef.AttributeCollection
                Dim oAtt As AttributeReference = acTrans.GetObject(oAttId, OpenMode.ForRead)
                If Not (oAtt.Tag.ToUpperInvariant.StartsWith("SOLENOID") And oAtt.Tag.ToUpperInvariant.EndsWith("FUNCTION")) Then Continue For
                Dim rb As ResultBuffer = oAtt.GetXDataForApplication(oAtt.Tag)
                Dim Stored As String = oAtt.TextString
                If rb IsNot Nothing Then
                    For Each oValue As TypedValue In rb
                        If oValue.TypeCode = DxfCode.ExtendedDataAsciiString Then Stored = CStr(oValue.Value)
                    Next
                End If
                Dim Lines() As String = Stored.Split(vbLf)
                Dim Shown As String = oAtt.TextString
                For i As Integer = 0 To Lines.Length - 1
                    Dim OldName As String = Lines(i).Trim()
                    If OldName <> String.Empty AndAlso OldName.Replace(" ", String.Empty).ToUpperInvariant = oFunction.InternalName.ToUpperInvariant Then
                        Lines(i) = Lines(i).Replace(OldName, oFunction.Name)
                        Shown = Shown.Replace(OldName, oFunction.Name)
                    End If
                Next
                oAtt.UpgradeOpen()
                If rb IsNot Nothing Then oAtt.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, oAtt.Tag), New TypedValue(DxfCode.ExtendedDataAsciiString, String.Join(vbLf, Lines)))
                oAtt.TextString = Shown
            Next
        End Sub

    End Class

End Namespace
