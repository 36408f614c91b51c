Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class CInsertSymbol

    ''' <summary>
    ''' The height of the symbol's best-fit extents, whose corners the caller has read.
    ''' </summary>
    Private Function GetBlkrefBestHieght(ByVal blkRef As BlockReference, ByVal acTrans As Transaction, ByVal MaxP As Point3d, ByVal MinP As Point3d) As Double
        Return MaxP.Y - MinP.Y
    End Function

End Class
