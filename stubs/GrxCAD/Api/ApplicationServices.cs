// Stand-in for the GrxCAD CAD host's API (GrxCAD.ApplicationServices): the active document, its
// system variables and modal dialogs.
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using GrxCAD.DatabaseServices;
using GrxCAD.EditorInput;

namespace GrxCAD.ApplicationServices
{
    public static class Application
    {
        public static DocumentCollection DocumentManager { get; } = new DocumentCollection();

        /// <summary>The active drawing's system variable; an unknown name throws.</summary>
        public static object GetSystemVariable(string name)
        {
            if (!Variables.TryGetValue(name, out object value))
                throw new ArgumentException("Unknown system variable " + name);
            return value;
        }

        /// <summary>A system variable keeps its type: the value is converted to it.</summary>
        public static void SetSystemVariable(string name, object value)
        {
            Variables[name] = Convert.ChangeType(value, GetSystemVariable(name).GetType());
        }

        public static DialogResult ShowModalDialog(Form formToShow)
        {
            return formToShow.ShowDialog();
        }

        static Dictionary<string, object> Variables => DocumentManager.MdiActiveDocument.Database.Variables;
    }

    public class DocumentCollection
    {
        public Document MdiActiveDocument { get; internal set; }
    }

    public class Document
    {
        internal readonly List<string> Queued = new List<string>();

        internal Document(Database database, Editor editor)
        {
            Database = database;
            Editor = editor;
        }

        public Database Database { get; }
        public Editor Editor { get; }

        /// <summary>Queues the string for the command line; the host runs it after the command.</summary>
        public void SendStringToExecute(string command, bool activate, bool wrapUpInactiveDoc, bool echoCommand)
        {
            Queued.Add(command);
        }
    }
}
