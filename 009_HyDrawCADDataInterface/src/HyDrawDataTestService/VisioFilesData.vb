Namespace HyDrawDataTestService

    ''' <summary>
    ''' The data contract of the symbol file records that the Visio file operations return.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute(Name:="VisioFilesData", [Namespace]:="http://schemas.datacontract.org/2004/07/HyDrawDataService"),
     System.SerializableAttribute()>
    Public Class VisioFilesData
    End Class
End Namespace
