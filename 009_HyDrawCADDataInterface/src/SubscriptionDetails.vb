' Shows subscription details in a dialog: the constructor writes both dates as short date strings,
' the serial number and the version into labels, then passes the form's controls and title to a
' ResManager. The contact button opens a web page, and the Shown handler passes the form to
' CUtility.
Imports System.Windows.Forms
Imports RenneRo
Imports HyDrawCAD2021_Utility

Public Class SubscriptionDetails
    Dim resManager As ResManager = New ResManager
    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()

    End Sub

    Private Sub butContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butContact.Click
        Try
            ' Launch failures are swallowed, leaving the dialog open with no message.
            Process.Start("http:\\www.CydeVik.com\Contactus.asp")
        Catch ex As Exception

        End Try
    End Sub
    Public Sub New(ByVal startDate As DateTime, ByVal ExpiryDate As DateTime, ByVal serialNumber As String, ByVal HyDrawVersion As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lblStartDate.Text = startDate.ToShortDateString
        Me.lblExpiryDate.Text = ExpiryDate.ToShortDateString
        Me.lblExpiryDate.Text = ExpiryDate.ToShortDateString
        Me.lblhyDrawSerialNumber.Text = serialNumber
        Me.lblHyDrawVersion.Text = HyDrawVersion
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

    End Sub

    Private Sub SubscriptionDetails_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        CUtility.GetFormLocationAsPerScreen(Me)

    End Sub
End Class
