// Stand-in for the AutoCAD host's API (Autodesk.AutoCAD.ApplicationServices): system variables
// with their change event, the Idle event, and the active document's window and command line.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Ribbon;
using Autodesk.AutoCAD.Windows;

namespace Autodesk.AutoCAD.ApplicationServices
{
    public delegate void SystemVariableChangedEventHandler(object sender, SystemVariableChangedEventArgs e);

    public class SystemVariableChangedEventArgs : EventArgs
    {
        public SystemVariableChangedEventArgs(string name) { Name = name; }
        public string Name { get; }
    }

    public static class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();
    }

    public class DocumentCollection
    {
        public Document MdiActiveDocument { get; internal set; }
    }

    public class Document
    {
        internal readonly List<string> Queued = new List<string>();
        public Window Window { get; } = new Window();

        /// <summary>Queues the string for the command line; the host runs it after the command.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
        {
            Queued.Add(command);
        }
    }
}

namespace Autodesk.AutoCAD.ApplicationServices.Core
{
    public static class Application
    {
        static Dictionary<string, object> variables;

        public static event SystemVariableChangedEventHandler SystemVariableChanged;
        public static event EventHandler Idle;

        public static object GetSystemVariable(string name)
        {
            if (!variables.TryGetValue(name, out object value))
                throw new ArgumentException("Unknown system variable " + name);
            return value;
        }

        /// <summary>Setting WSCURRENT reloads that workspace's ribbon first, as the CAD does.</summary>
        public static void SetSystemVariable(string name, object value)
        {
            GetSystemVariable(name);
            variables[name] = value;
            if (name.Equals("WSCURRENT", StringComparison.OrdinalIgnoreCase))
                RibbonServices.LoadWorkspace();
            SystemVariableChanged?.Invoke(null, new SystemVariableChangedEventArgs(name));
        }

        /// <summary>A new session: the variables as the CAD starts with them, no handlers yet.</summary>
        internal static void Start(string workspace)
        {
            variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
            {
                ["MODEMACRO"] = "",
                ["USERS5"] = "",
                ["WSCURRENT"] = workspace,
            };
            SystemVariableChanged = null;
            Idle = null;
            DocumentManager.MdiActiveDocument = new Document();
        }

        internal static void RaiseIdle()
        {
            Idle?.Invoke(null, EventArgs.Empty);
        }

        static DocumentCollection DocumentManager => ApplicationServices.Application.DocumentManager;
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public class Window
    {
        public enum State { Normal, Minimized, Maximized }
        public State WindowState { get; set; } = State.Normal;
    }
}
