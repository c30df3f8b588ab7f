// Stand-in for the AutoCAD host's API (Autodesk.AutoCAD.Runtime): what a plug-in implements and
// the attribute that registers its commands.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    /// <summary>A plug-in's entry class: the host calls Initialize on loading it, Terminate at the end.</summary>
    public interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    [AttributeUsage(AttributeTargets.Method)]
    public class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }

    public class Exception : System.Exception
    {
    }
}
