/*
 * Runs the port-list command. It returns at once when the license check fails or no drawing is
 * active. Otherwise it asks the user to pick symbols and says so when none is picked. A non-empty
 * selection goes to FPortList, which is shown as a modeless dialog. The ResManager made here
 * supplies the prompt, message and title strings, and it is set on FPortList before GetInstance is
 * called.
 */
using Autodesk.AutoCAD.DatabaseServices;
using HyDrawCAD_CommonFunction;
using Microsoft.VisualBasic;
using RenneRo;
using ACADApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace HyDrawCAD_PortList
{
    /// <summary>
    /// Started by 004's PortsList command: the port symbols among the selected symbols in FPortList,
    /// as the hose list starts its dialog.
    /// </summary>
    public class PortList
    {
        /// <summary>
        /// Made anew on each run that gets past the license check with an active drawing; stays
        /// null when a run stops before that.
        /// </summary>
        private ResManager oResManager;

        public void CreatePortList()
        {
            RenneRen.CLicenseCheck oCLicenseCheck = new RenneRen.CLicenseCheck();
            string sMsg = string.Empty;
            // A failed check ends the command before any drawing or selection is touched.
            if (oCLicenseCheck.CheckLicenseOnCommandRun(ref sMsg) == false)
            {
                return;
            }

            if (ACADApp.DocumentManager.MdiActiveDocument != null)
            {
                oResManager = new ResManager();
                ObjectIdCollection oPorts = null;
                // Only a true result is acted on; a false one ends the command with no message, so
                // oPorts is read only after selection succeeds.
                if (CCommand.SelectSymbols(ACADApp.DocumentManager.MdiActiveDocument, ref oPorts, oResManager.GetString("SelectPorts"), true, false) == true)
                {
                    // A successful selection can still hold nothing; the user is told, and no
                    // dialog is made.
                    if (oPorts.Count == 0)
                    {
                        Interaction.MsgBox(oResManager.GetString("NoPortSelected"), MsgBoxStyle.OkOnly, oResManager.GetString("CreatePortsList"));
                        return;
                    }
                    FPortList.SetResourceManager(oResManager);
                    // No dialog opens while one is already open.
                    FPortList oFPortList = FPortList.GetInstance(oPorts);
                    if (oFPortList == null)
                        return;
                    // Modeless, so the command returns while the list stays open.
                    Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(oFPortList);
                }
            }
        }
    }
}
