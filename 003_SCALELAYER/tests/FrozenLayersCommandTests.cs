using System;
using System.IO;
using GrxHost;
using SCALE_LAYER;
using Xunit;

namespace SCALELAYER.Tests
{
    /// <summary>
    /// The LISP function as the CAD calls it: the stand-in host opens the example drawing, where
    /// viewport 2 of the current layout Layout1 has A and B frozen, its viewport 3 nothing, and
    /// viewport 2 of Layout2 has C frozen.
    /// </summary>
    public class FrozenLayersCommandTests
    {
        static string Call(string expression)
        {
            var output = new StringWriter();
            var host = new Host(output);
            host.Open(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "drawing.txt"), new StringReader(expression));
            host.Load(typeof(FrozenLayersCommand).Assembly);
            host.Run();
            return output.ToString().TrimEnd();
        }

        [Fact]
        public void ListsTheLayersFrozenInThatViewportOfTheCurrentLayoutOnly()
        {
            Assert.Equal("(\"A\" \"B\")", Call("(getFrozenLayersInViewport 2)"));
        }

        [Fact]
        public void GivesNilWhenNoLayerIsFrozen()
        {
            Assert.Equal("nil", Call("(getFrozenLayersInViewport 3)"));
        }
    }
}
