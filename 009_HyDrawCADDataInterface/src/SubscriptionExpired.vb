' A dialog reporting an expired subscription: OK and Cancel both just close it, the contact button
' opens a web page, and on first display the form goes to CUtility.
Imports System.Windows.Forms
Imports RenneRo
Imports HyDrawCAD2021_Utility

Public Class SubscriptionExpired
    Dim resManager As ResManager = New ResManager
    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click, butOK.Click
        Me.Close()

    End Sub

    Private Sub butContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butContact.Click
        Try
            ' Any exception from starting the process is ignored silently.
            Process.Start("http:\\www.CydeVik.com\Contactus.asp")
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Sub SubscriptionExpired_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)
    End Sub
End Class
