' Runs the DesignNoteList command: it checks the licence, needs an active document, lets the user
' select symbols and opens FDesignNoteList modeless for them. The resource manager is handed over
' before the form instance is requested.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports RenneRo

''' <summary>
''' Started by the DesignNoteList command: the design notes of the selected symbols in FDesignNoteList.
''' </summary>
Public Class DesignNoteList
    Dim oResManager As New ResManager

    Public Sub DesignNoteList()
        Dim oLicence As New RenneRen.CLicenseCheck
        Dim strModule As String = String.Empty

        ' A failed licence check ends the command before the document is looked at.
        If oLicence.CheckLicenseOnCommandRun(strModule) = False Then
            oLicence = Nothing
            Exit Sub
        End If
        oLicence = Nothing

        If Application.DocumentManager.MdiActiveDocument Is Nothing Then
            Exit Sub
        End If

        Dim OCollectionofSymbol As ObjectIdCollection = Nothing
        ' A False result ends the command silently; True with no symbols shows NoSymbolSelected
        ' instead of an empty list.
        If HyDrawCAD_CommonFunction.CCommand.SelectSymbols(Application.DocumentManager.MdiActiveDocument, OCollectionofSymbol, True) = True Then
            If OCollectionofSymbol.Count = 0 Then
                MsgBox(oResManager.GetString("NoSymbolSelected"), MsgBoxStyle.OkOnly, oResManager.GetString("CreateDesignNoteList"))
                Exit Sub
            End If
            FDesignNoteList.SetResourceManager(oResManager)
            Dim oDesignNoteList As FDesignNoteList = FDesignNoteList.GetInstance(OCollectionofSymbol)
            ' No dialog is shown while one is already open.
            If oDesignNoteList Is Nothing Then
                Exit Sub
            End If
            ' The command returns while the list stays open.
            Application.ShowModelessDialog(oDesignNoteList)
            oDesignNoteList = Nothing
        End If
    End Sub
End Class
