Partial Public Class HyDrawGenData

    ''' <summary>
    ''' The 32-bit data service that answers in service mode, opened by the constructor.
    ''' </summary>
    Private clientHyDraw32BitDataService As HyDraw32BitDataService.HyDrawCAD80032BitDataServiceClient

End Class
