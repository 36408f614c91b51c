Partial Public Class CavityBrowser

    ''' <summary>
    ''' Lists each cavity of the manifold in CavitiesDetailsTable: its name, whether a drilling can
    ''' route to it (a port of it is on a net) and its type.
    ''' </summary>
    Private Function PopulateIsRoutableInCavitiesDetailsTable() As Boolean
        AddColumnsToCavitiesDetailsTable()
        For i As Integer = 1 To objManifoldHI.NumberOfCavities
            Dim oCavity As VESTManifoldObject.Cavity = objManifoldHI.GetCavity(i)
            Dim IsRoutable As Boolean = oCavity.Ports.Values.Any(Function(p) p.NetName <> String.Empty)
            CavitiesDetailsTable.Rows.Add(oCavity.CavityName, IsRoutable, oCavity.CavityType)
        Next
        Return True
    End Function

End Class
