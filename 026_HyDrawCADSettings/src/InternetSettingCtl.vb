''' <summary>
''' Keeps the host and port boxes enabled only when the direct-connection radio button is cleared,
''' and the user name and password boxes enabled only while the authentication box is checked.
''' </summary>
Public Class InternetSettingCtl
    Private Sub RadDirectConn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadDirectConn.CheckedChanged
        ProxyRadSettings()
    End Sub

    ''' <summary>
    ''' Reads only RadDirectConn, so both radio handlers share it; being public, it can also be
    ''' called outside these events to sync the boxes.
    ''' </summary>
    Public Sub ProxyRadSettings()
        If RadDirectConn.Checked = True Then
            TxtHost.Enabled = False
            TxtPort.Enabled = False
        Else
            TxtHost.Enabled = True
            TxtPort.Enabled = True
        End If
    End Sub

    Private Sub RadProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadProxy.CheckedChanged
        ProxyRadSettings()
    End Sub

    ''' <summary>
    ''' The credential boxes follow ChkAuth alone, not the proxy choice, so they stay enabled under
    ''' a direct connection.
    ''' </summary>
    Private Sub ChkAuth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAuth.CheckedChanged
        If ChkAuth.Checked = True Then
            TxtUserName.Enabled = True
            TxtPwd.Enabled = True
        Else
            TxtUserName.Enabled = False
            TxtPwd.Enabled = False
        End If
    End Sub
End Class
