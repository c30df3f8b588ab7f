using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.AutoCAD.Runtime;
using ACAD = Autodesk.AutoCAD.ApplicationServices.Application;
using WINDOW = Autodesk.Windows;
using Autodesk.Windows;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace GarveZo
{
    /// <summary>
    /// Runs as an AutoCAD extension application: Initialize hooks application events, the handlers
    /// keep one ribbon tab's Activated event wired to the panel switch, and the commands expose
    /// each step for manual use. All state sits in static fields shared by the commands and the
    /// instance handlers.
    /// </summary>
    public class GalnotroRibbonManager : IExtensionApplication
    {
        /// <summary>
        /// The tab currently subscribed to callback_Activated, kept so the handler can be removed
        /// from that same object before a new lookup replaces it.
        /// </summary>
        private static RibbonTab ribbonTab = null;
        /// <summary>
        /// Cached USERS5 text, used as the directory holding system.dat and, through the part after
        /// its last underscore, as a mode flag; it stays empty until the ReLoadGalnotroRibbonTab
        /// command fills it.
        /// </summary>
        private static string userDataDir = "";
        /// <summary>
        /// Tab IDs are built as this prefix plus a lowercased system name, e.g. "Abc" gives
        /// "ID_Tab_abc".
        /// </summary>
        private static string tabPrefix = "ID_Tab_";
        /// <summary>
        /// Only tabs whose Id starts with this text (case-sensitive) are candidates for showing or
        /// removing in ReLoadGalnotroRibbonTabs.
        /// </summary>
        private static string hideTabPrefix = "ID_Tab_galnotro";
        private static string targetTab = "ADPROD.RBNU_201_BEB39";
        /// <summary>
        /// Panel IDs shown in ON mode and hidden in OFF mode; offPanels is the mirror set.
        /// </summary>
        private static string[] onPanels =
        {
            "ID_PanelPanel_adprod_colm",
            "ID_PanelPanel_adprod_wall",
            "ID_PanelPanel_adprod_door"
        };
        private static string[] offPanels =
        {
            "ID_PanelPanel_adprod_pscolm",
            "ID_PanelPanel_adprod_pswall",
            "ID_PanelPanel_adprod_psdoor"
        };

        public void Initialize()
        {
            ribbonTab = null;

            try
            {
                Application.SystemVariableChanged += new Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventHandler(callback_SystemVariableChanged);
                // The ribbon may not exist yet at load time, so the Idle handler keeps retrying
                // the tab hookup until the ribbon control is available.
                Application.Idle += new EventHandler(callback_Idle);
            }
            catch
            {
            }
        }

        public void Terminate()
        {
            try
            {
                // A new delegate over the same method and instance compares equal, so this removes
                // the handler added in Initialize.
                Application.SystemVariableChanged -= new Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventHandler(callback_SystemVariableChanged);
                if (ribbonTab != null)
                {
                    ribbonTab.Activated -= new EventHandler(callback_Activated);
                }
            }
            catch
            {
            }
        }

        private void callback_SystemVariableChanged(object sender, Autodesk.AutoCAD.ApplicationServices.SystemVariableChangedEventArgs e)
        {
            try
            {
                // Only workspace switches matter here, since setting WSCURRENT can rebuild the
                // ribbon and replace the tab object whose Activated event was hooked.
                if (!e.Name.Equals("WSCURRENT", StringComparison.CurrentCultureIgnoreCase))
                {
                    return;
                }

                // Reload runs before rehooking so the tab looked up afterwards reflects any
                // removals just made.
                ReLoadGalnotroRibbonTabs();
                ReplaceActivatedEvent();
            }
            catch
            {
            }
        }

        private void callback_Idle(object sender, EventArgs e)
        {
            // True means the ribbon control existed, even if the target tab was not found; from
            // then on Idle is no longer handled and only workspace changes rehook the tab.
            if (ReplaceActivatedEvent())
            {
                Application.Idle -= new EventHandler(callback_Idle);
            }
        }

        private void callback_Activated(object sender, EventArgs e)
        {
            SwitchGalnotroRibbonPanel();
        }

        /// <summary>
        /// Moves the Activated subscription to the current instance of targetTab; returns false
        /// while the ribbon palette set or control is missing so the Idle caller can retry, and
        /// true otherwise.
        /// </summary>
        private bool ReplaceActivatedEvent()
        {
            if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet == null)
            {
                return false;
            }
            RibbonControl ribbonControl = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
            if (ribbonControl == null)
            {
                return false;
            }

            try
            {
                // Unhooking first keeps a tab that is found again from holding two subscriptions
                // and switching panels twice per activation.
                if (ribbonTab != null)
                {
                    ribbonTab.Activated -= new EventHandler(callback_Activated);
                }
            }
            catch
            {
            }

            ribbonTab = ribbonControl.FindTab(targetTab);
            if (ribbonTab != null)
            {
                try
                {
                    ribbonTab.Activated += new EventHandler(callback_Activated);
                }
                catch
                {
                }
            }

            return true;
        }

        /// <summary>
        /// Runs on each activation of the hooked tab through callback_Activated, and can also be
        /// typed as a command.
        /// </summary>
        [CommandMethod("SwitchGalnotroRibbonPanel")]
        public static void SwitchGalnotroRibbonPanel()
        {
            // -1 (no ON or OFF in MODEMACRO, or the read failed) leaves panels unchanged; 1 shows
            // onPanels; 0 shows offPanels.
            int objMode = GetObjMode();

            if (objMode < 0)
            {
                return;
            }
            else if (objMode == 1)
            {
                SwitchRibbonPanels(targetTab, onPanels, offPanels);
            }
            else if (objMode == 0)
            {
                SwitchRibbonPanels(targetTab, offPanels, onPanels);
            }
        }

        [CommandMethod("ShowOnRibbon")]
        public static void ShowOnRibbonPanels()
        {
            SwitchRibbonPanels(targetTab, onPanels, offPanels);
        }

        [CommandMethod("ShowOffRibbon")]
        public static void ShowOffRibbonPanels()
        {
            SwitchRibbonPanels(targetTab, offPanels, onPanels);
        }

        [CommandMethod("ShowGalnotroRibbonTab")]
        public static void ShowGalnotroRibbonTab()
        {
            ShowGalnotroRibbonTabs();
        }

        [CommandMethod("ReLoadGalnotroRibbonTab")]
        public static void ReLoadGalnotroRibbonTab()
        {
            if (userDataDir.Equals(""))
            {
                // Read once and trimmed; later runs reuse the cached value even if USERS5 changes
                // afterwards.
                userDataDir = ((string)Application.GetSystemVariable("USERS5")).Trim();
            }
            ReLoadGalnotroRibbonTabs();
        }

        [CommandMethod("ZoomGalnotroRibbon")]
        public static void ZoomGalnotroRibbon()
        {
            ZoomAll();
        }

        [CommandMethod("ActiveWindowMax")]
        public static void ActiveWindowMax()
        {
            if (ACAD.DocumentManager.MdiActiveDocument.Window.WindowState != Autodesk.AutoCAD.Windows.Window.State.Maximized)
            {
                ACAD.DocumentManager.MdiActiveDocument.Window.WindowState = Autodesk.AutoCAD.Windows.Window.State.Maximized;
            }
        }

        /// <summary>
        /// Hides each found hidePanels entry, then shows each found showPanels entry, so an ID in
        /// both lists ends visible. A missing palette set, control, tab or panel leaves the ribbon
        /// as it was, and exceptions are swallowed.
        /// </summary>
        public static void SwitchRibbonPanels(string targetTab, string[] showPanels, string[] hidePanels)
        {
            try
            {
                if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet == null)
                {
                    return;
                }
                RibbonControl ribbonControl = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
                if (ribbonControl == null)
                {
                    return;
                }
                RibbonTab ribbonTab = ribbonControl.FindTab(targetTab);
                if (ribbonTab == null)
                {
                    return;
                }

                foreach (string hidePanel in hidePanels)
                {
                    RibbonPanel ribbonPanel = ribbonTab.FindPanel(hidePanel);
                    if (ribbonPanel != null && ribbonPanel.IsVisible == true)
                    {
                        ribbonPanel.IsVisible = false;
                    }
                }

                foreach (string showPanel in showPanels)
                {
                    RibbonPanel ribbonPanel = ribbonTab.FindPanel(showPanel);
                    if (ribbonPanel != null && ribbonPanel.IsVisible == false)
                    {
                        ribbonPanel.IsVisible = true;
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception exception)
            {
                exception.ToString();
            }
            catch (System.Exception exception)
            {
                exception.ToString();
            }
        }

        public static void ZoomAll()
        {
            try
            {
                // The trailing space ends the input like Enter; the string is queued and runs when
                // AutoCAD is ready for commands, not inside this call.
                ACAD.DocumentManager.MdiActiveDocument.SendStringToExecute("ZOOM A ", false, false, false);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Only checks for expected tabs and triggers a workspace reapply; it does not show or
        /// remove tabs itself.
        /// </summary>
        public static void ShowGalnotroRibbonTabs()
        {
            try
            {
                string tabId;

                if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet == null)
                {
                    return;
                }
                RibbonControl ribbonControl = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
                if (ribbonControl == null)
                {
                    return;
                }
                // Here USERS5 is read fresh and treated as space-separated system names, e.g. "Abc
                // Def" checks ID_Tab_abc and ID_Tab_def; doubled spaces give an empty name and so
                // the bare prefix.
                string csName = ((string)Application.GetSystemVariable("USERS5")).Trim();
                if (csName.Equals(""))
                {
                    return;
                }
                string[] systems = csName.Split(' ');

                foreach (string s in systems)
                {
                    tabId = tabPrefix + s.ToLower();
                    if (ribbonControl.FindTab(tabId) == null)
                    {
                        // Reassigns the current workspace to itself, at most once per call since
                        // the loop breaks; if this raises SystemVariableChanged, the WSCURRENT
                        // handler reloads tabs and rehooks the target tab.
                        Application.SetSystemVariable("WSCURRENT", (string)Application.GetSystemVariable("WSCURRENT"));
                        break;
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception exception)
            {
                exception.ToString();
            }
            catch (System.Exception exception)
            {
                exception.ToString();
            }
        }

        public static void ReLoadGalnotroRibbonTabs()
        {
            try
            {
                string mode = userDataDir.Substring(userDataDir.LastIndexOf("_") + 1);

                // userDataDir is filled only by the ReLoadGalnotroRibbonTab command. Until that
                // command has run, workspace changes leave the tabs untouched.
                if (userDataDir.Equals(""))
                {
                    return;
                }
                if (Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet == null)
                {
                    return;
                }
                List<RibbonTab> showRts = new List<RibbonTab>();
                List<RibbonTab> hideRts = new List<RibbonTab>();
                List<string> systems = new List<string>();
                // If system.dat cannot be read, the list stays empty or partial, and with an empty
                // list every prefixed tab falls into the removal list.
                GetSystem(systems);

                RibbonControl ribbonControl = Autodesk.AutoCAD.Ribbon.RibbonServices.RibbonPaletteSet.RibbonControl;
                if (ribbonControl == null)
                {
                    return;
                }
                // Tabs are only collected here; removing them inside this loop would modify the
                // collection being enumerated.
                foreach (RibbonTab ribbonTab in ribbonControl.Tabs)
                {
                    if (ribbonTab.Id.StartsWith(hideTabPrefix))
                    {
                        bool isvalid = false;
                        foreach (string s in systems)
                        {
                            string tabId = tabPrefix + s.ToLower();
                            // This match ignores case, unlike the case-sensitive prefix test
                            // above.
                            if (ribbonTab.Id.Equals(tabId, StringComparison.CurrentCultureIgnoreCase))
                            {
                                showRts.Add(ribbonTab);
                                isvalid = true;
                                break;
                            }
                        }
                        if (!isvalid)
                        {
                            hideRts.Add(ribbonTab);
                        }
                    }
                }

                foreach (RibbonTab ribbonTab in showRts)
                {
                    // In mode "K" (case-sensitive) a tab equal to targetTab is removed rather than
                    // made visible.
                    if (mode.Equals("K") && ribbonTab.Id.Equals(targetTab))
                    {
                        ribbonControl.Tabs.Remove(ribbonTab);
                    }
                    else
                    {
                        ribbonTab.IsVisible = true;
                    }
                }
                foreach (RibbonTab ribbonTab in hideRts)
                {
                    // Tabs not named in system.dat are removed from the ribbon, not just hidden.
                    ribbonControl.Tabs.Remove(ribbonTab);
                }

                systems.Clear();
                showRts.Clear();
                hideRts.Clear();
            }
            catch (Autodesk.AutoCAD.Runtime.Exception exception)
            {
                exception.ToString();
            }
            catch (System.Exception exception)
            {
                exception.ToString();
            }
        }

        private static void GetSystem(List<string> Systems)
        {
            try
            {
                String path = userDataDir;

                // Adds the separator only when missing, so "C:\data" and "C:\data\" both lead to
                // "C:\data\system.dat".
                if (!path.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.OrdinalIgnoreCase))
                {
                    path += Path.DirectorySeparatorChar;
                }
                path += "system.dat";

                using (StreamReader sr = new StreamReader(path))
                {
                    String system;

                    while ((system = sr.ReadLine()) != null)
                    {
                        // Each line, blank ones included, is taken as a system name exactly as
                        // read, without trimming.
                        Systems.Add(system);
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception exception)
            {
                exception.ToString();
            }
            catch (System.Exception exception)
            {
                exception.ToString();
            }
        }

        private static int GetObjMode()
        {
            int objMode = -1;
            try
            {
                string modeMacro = (string)Application.GetSystemVariable("MODEMACRO");
                // "ON" is tested first and as a substring, so text holding both words, or one like
                // "CONFIG OFF", yields 1.
                if (modeMacro.IndexOf("ON", StringComparison.CurrentCultureIgnoreCase) >= 0)
                {
                    objMode = 1;
                }
                else if (modeMacro.IndexOf("OFF", StringComparison.CurrentCultureIgnoreCase) >= 0)
                {
                    objMode = 0;
                }
                else
                {
                    objMode = -1;
                }
            }
            catch
            {
                objMode = -1;
            }

            return objMode;
        }
    }
}
