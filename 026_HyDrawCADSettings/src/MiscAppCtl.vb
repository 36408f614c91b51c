' Fills the settings checkboxes from the shared configuration flags and sets one caption from the
' resource manager.
Option Explicit On
Public Class MiscAppCtl
    Sub MiscellaneousAppSettings()
        Try
            ' These assignments run in order, so an exception on any line skips every line after
            ' it.
            ChkCommandLine.Checked = CommonFunc.oConfig.UseCommandLine
            ChkExplorerLoadbehavior.Checked = CommonFunc.oConfig.ExplorerLoadAtStartup
            ChkPropertyLoadbehavior.Checked = CommonFunc.oConfig.PropertyManagerLoadAtStartup
            ChkISOElementLoad.Checked = CommonFunc.oConfig.ISOElementLoadAtStartup

            ChkISOElementLoad.Text = CommonFunc.resManager.GetString("IsoElementsInSymbolEditor")
        Catch ex As Exception

        End Try
    End Sub
End Class
