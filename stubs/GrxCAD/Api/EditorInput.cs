// Stand-in for the GrxCAD CAD host's API (GrxCAD.EditorInput): the command line, read from the
// host's input.
using System.IO;

namespace GrxCAD.EditorInput
{
    public class Editor
    {
        readonly TextReader input;
        string buffer = "";

        internal Editor(TextReader input) { this.input = input; }

        public PromptResult GetString(PromptStringOptions options)
        {
            return new PromptResult(ReadWord(options.AllowSpaces) ?? "");
        }

        public void Regen() { }

        /// <summary>
        /// The next answer on the command line: it ends at a line end, or at a space unless spaces
        /// are allowed; the ending character is taken with it. Null at the end of the input.
        /// </summary>
        internal string ReadWord(bool allowSpaces)
        {
            if (buffer.Length == 0)
            {
                string line = input.ReadLine();
                if (line == null) return null;
                buffer = line.TrimEnd('\r') + "\n";
            }
            int end = allowSpaces ? buffer.IndexOf('\n') : buffer.IndexOfAny(new[] { ' ', '\n' });
            if (end < 0)
            {
                end = buffer.Length;
                buffer += "\n";
            }
            string word = buffer.Substring(0, end);
            buffer = buffer.Substring(end + 1);
            return word;
        }

        /// <summary>Puts text in front of what is still to be read, as if typed next.</summary>
        internal void Insert(string text)
        {
            buffer = text + buffer;
        }
    }

    public class PromptStringOptions
    {
        public PromptStringOptions(string message) { Message = message; }
        public string Message { get; }
        public bool AllowSpaces { get; set; }
    }

    public class PromptResult
    {
        internal PromptResult(string stringResult) { StringResult = stringResult; }
        public string StringResult { get; }
    }
}
