// Stand-in for the AutoCAD host's ribbon (Autodesk.AutoCAD.Ribbon and Autodesk.Windows): tabs
// with ids, visibility and an Activated event, and their panels, built from the workspace.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Windows;

namespace Autodesk.AutoCAD.Ribbon
{
    public static class RibbonServices
    {
        /// <summary>The workspace's tabs, a line each: the tab id ("-" before it: hidden), then its panel ids.</summary>
        internal static string[] Workspace = new string[0];

        /// <summary>Null until the host has built the ribbon.</summary>
        public static RibbonPaletteSet RibbonPaletteSet { get; internal set; }

        /// <summary>Builds the ribbon's tabs anew from the workspace: new tab objects, every tab back.</summary>
        internal static void LoadWorkspace()
        {
            if (RibbonPaletteSet == null)
                return;
            List<RibbonTab> tabs = RibbonPaletteSet.RibbonControl.Tabs;
            tabs.Clear();
            foreach (string line in Workspace)
            {
                string[] ids = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (ids.Length == 0 || ids[0].StartsWith("#"))
                    continue;
                var tab = new RibbonTab { Id = ids[0].TrimStart('-'), IsVisible = !ids[0].StartsWith("-") };
                tab.Panels.AddRange(ids.Skip(1).Select(id => new RibbonPanel { Id = id }));
                tabs.Add(tab);
            }
        }
    }

    public class RibbonPaletteSet
    {
        public RibbonControl RibbonControl { get; } = new RibbonControl();
    }
}

namespace Autodesk.Windows
{
    public class RibbonControl
    {
        public List<RibbonTab> Tabs { get; } = new List<RibbonTab>();
        public RibbonTab FindTab(string id) { return Tabs.FirstOrDefault(t => t.Id == id); }
    }

    public class RibbonTab
    {
        internal readonly List<RibbonPanel> Panels = new List<RibbonPanel>();
        public string Id { get; set; }
        public bool IsVisible { get; set; } = true;
        public event EventHandler Activated;
        public RibbonPanel FindPanel(string id) { return Panels.FirstOrDefault(p => p.Id == id); }
        internal void Activate() { Activated?.Invoke(this, EventArgs.Empty); }
    }

    public class RibbonPanel
    {
        internal string Id;
        public bool IsVisible { get; set; } = true;
    }
}
