using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using AcadHost;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.Windows;
using Xunit;

namespace GarveZo.Tests
{
    /// <summary>
    /// The plug-in as the CAD runs it: the stand-in host builds the example workspace's ribbon
    /// (ID_Tab_home; the target tab with three adprod and three ps panels; ID_Tab_galnotro_colm,
    /// hidden; ID_Tab_galnotro_wall), loads the plug-in and runs the command lines.
    /// </summary>
    public class GalnotroRibbonManagerTests : IDisposable
    {
        const string Target = "ADPROD.RBNU_201_BEB39";
        static readonly string Base = AppDomain.CurrentDomain.BaseDirectory;
        readonly string users = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        readonly StringWriter output = new StringWriter();
        readonly Host host;

        public GalnotroRibbonManagerTests()
        {
            // The plug-in reads USERS5 once a CAD session; each test is a new session.
            typeof(GalnotroRibbonManager).GetField("userDataDir", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, "");
            host = new Host(output);
            host.Start(Path.Combine(Base, "Galnotro.txt"));
            host.Load(typeof(GalnotroRibbonManager).Assembly);
        }

        public void Dispose()
        {
            if (Directory.Exists(users))
                Directory.Delete(users, true);
        }

        /// <summary>Sets USERS5 to this test's own folder, whose system.dat licenses galnotro_colm.</summary>
        string Users()
        {
            Directory.CreateDirectory(users);
            File.WriteAllText(Path.Combine(users, "system.dat"), "galnotro_colm\n");
            return "SETVAR USERS5 " + users;
        }

        void Run(params string[] lines)
        {
            host.Run(new StringReader(string.Join("\n", lines)));
        }

        static List<RibbonTab> Tabs => RibbonServices.RibbonPaletteSet.RibbonControl.Tabs;

        static RibbonTab Tab(string id)
        {
            return RibbonServices.RibbonPaletteSet.RibbonControl.FindTab(id);
        }

        /// <summary>The target tab's panels: adprod colm, wall, door, then ps colm, wall, door.</summary>
        static bool[] Panels()
        {
            return new[] { "colm", "wall", "door", "pscolm", "pswall", "psdoor" }.Select(p => Tab(Target).FindPanel("ID_PanelPanel_adprod_" + p).IsVisible).ToArray();
        }

        static bool[] Shown(bool adprod)
        {
            return new[] { adprod, adprod, adprod, !adprod, !adprod, !adprod };
        }

        [Fact]
        public void Initialize_BindsTheTabOnIdle_TerminateUnbindsEverything()
        {
            Run(Users(), "ReLoadGalnotroRibbonTab", "SETVAR MODEMACRO ON", "TAB " + Target);
            Assert.Equal(Shown(true), Panels());
            host.Stop();
            Run("SETVAR WSCURRENT Galnotro", "SETVAR MODEMACRO OFF", "TAB " + Target);
            Assert.NotNull(Tab("ID_Tab_galnotro_wall"));
            Assert.All(Panels(), Assert.True);
        }

        [Theory]
        [InlineData("ShowOffRibbon", "Mode ON", true)]
        [InlineData("ShowOnRibbon", "Mode OFF", false)]
        [InlineData("ShowOffRibbon", "Draft", false)]
        public void ActivatingTheTab_ShowsThePanelsOfTheMode_NeitherWordLeavesThem(string before, string modemacro, bool adprod)
        {
            Run(before, "SETVAR MODEMACRO " + modemacro, "TAB " + Target);
            Assert.Equal(Shown(adprod), Panels());
        }

        [Fact]
        public void ShowOnRibbonAndShowOffRibbon_SwapThePanelSets()
        {
            Run("ShowOffRibbon");
            Assert.Equal(Shown(false), Panels());
            Run("ShowOnRibbon");
            Assert.Equal(Shown(true), Panels());
        }

        [Fact]
        public void ReLoad_ShowsTheLicensedGalnotroTabs_RemovesTheOthers_LeavesOtherTabs()
        {
            Run(Users(), "ReLoadGalnotroRibbonTab");
            Assert.Equal(new[] { "ID_Tab_home", Target, "ID_Tab_galnotro_colm" }, Tabs.Select(t => t.Id));
            Assert.All(Tabs, t => Assert.True(t.IsVisible));
        }

        [Fact]
        public void WorkspaceChange_PrunesTheNewTabsAndBindsTheTargetTabAgain()
        {
            Run(Users(), "ReLoadGalnotroRibbonTab", "SETVAR WSCURRENT Galnotro", "SETVAR MODEMACRO OFF", "TAB " + Target);
            Assert.Equal(new[] { "ID_Tab_home", Target, "ID_Tab_galnotro_colm" }, Tabs.Select(t => t.Id));
            Assert.True(Tab("ID_Tab_galnotro_colm").IsVisible);
            Assert.Equal(Shown(false), Panels());
        }

        [Fact]
        public void ShowGalnotroRibbonTab_ReloadsTheWorkspaceOnlyWhenATabIsMissing()
        {
            RibbonTab home = Tab("ID_Tab_home");
            Run("SETVAR USERS5 home", "ShowGalnotroRibbonTab");
            Assert.Same(home, Tab("ID_Tab_home"));
            Tabs.Remove(home);
            Run("ShowGalnotroRibbonTab");
            Assert.NotNull(Tab("ID_Tab_home"));
        }

        [Fact]
        public void Zoom_QueuesZoomAll_ActiveWindowMax_MaximizesTheWindow()
        {
            Run("ZoomGalnotroRibbon", "ActiveWindowMax");
            host.Stop();
            Assert.Contains("Queued: \"ZOOM A \"", output.ToString());
            Assert.EndsWith("Window Maximized" + Environment.NewLine, output.ToString());
        }
    }
}
