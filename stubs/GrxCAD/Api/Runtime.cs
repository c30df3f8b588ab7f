// Stand-in for the GrxCAD CAD host's API (GrxCAD.Runtime): the attributes that register a
// plug-in's commands and LISP functions with the host.
using System;

namespace GrxCAD.Runtime
{
    [AttributeUsage(AttributeTargets.Method)]
    public class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }

    [AttributeUsage(AttributeTargets.Method)]
    public class LispFunctionAttribute : Attribute
    {
        public LispFunctionAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }
}

namespace GrxCAD.Runtime
{
    /// <summary>The kinds of value that pass between LISP and a plug-in in a ResultBuffer.</summary>
    public enum LispDataType
    {
        Int16 = 1,
        Text,
        ListBegin,
        ListEnd,
    }
}
