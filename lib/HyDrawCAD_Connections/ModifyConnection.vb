''' <summary>
''' Changes to the course of a connection line.
''' </summary>
Public Class ModifyConnection

    ''' <summary>
    ''' Reroutes the line in right-angle segments: a slanted segment gets a corner, running first
    ''' along X and then along Y.
    ''' </summary>
    Public Sub ChangeToRightAngleConnection(ByVal LineID As ObjectId)
        Using acTrans As Transaction = LineID.Database.TransactionManager.StartTransaction()
            Dim oLine As Polyline = acTrans.GetObject(LineID, OpenMode.ForWrite)
            Dim iVertex As Integer = 0
            While iVertex < oLine.NumberOfVertices - 1
                Dim oStart As Point2d = oLine.GetPoint2dAt(iVertex)
                Dim oEnd As Point2d = oLine.GetPoint2dAt(iVertex + 1)
                If Math.Abs(oStart.X - oEnd.X) > Tolerance.Global.EqualPoint AndAlso Math.Abs(oStart.Y - oEnd.Y) > Tolerance.Global.EqualPoint Then
                    oLine.AddVertexAt(iVertex + 1, New Point2d(oEnd.X, oStart.Y), 0, 0, 0)
                    iVertex += 1
                End If
                iVertex += 1
            End While
            acTrans.Commit()
        End Using
    End Sub

End Class
