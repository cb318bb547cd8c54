using System;
using System.Reflection;
using belmemex.util;
using Xunit;

namespace ZenroLin.Tests
{
    /// <summary>
    /// A plug-in component as the main window hands it out by name: methodInterface takes the
    /// interface name and one argument, as every component of the program does.
    /// </summary>
    public class RecordingComponent
    {
        public string LastName;
        public object LastArg;
        public object methodInterface(string name, object arg)
        {
            LastName = name;
            LastArg = arg;
            if (name == "fail") throw new InvalidOperationException("refused");
            return "done:" + name;
        }
        public string Version { get { return "1.2"; } }
    }

    /// <summary>The main window's component lookup, as ReferenceObjects calls it.</summary>
    public class MainWindow
    {
        public RecordingComponent Component = new RecordingComponent();
        public object getComponentRef(string name) { return name == "AssetManager" ? Component : null; }
    }

    public class DynamicLoadTests
    {
        [Fact]
        public void RunMethodInterfaceCallsTheComponentByName()
        {
            var ui = new MainWindow();
            var refs = new ReferenceObjects { UI = ui };

            var args = new object[] { 42 };
            Assert.Equal("done:mtap.enterMtapManually", DynamicLoad.RunMethodInterface("AssetManager", "mtap.enterMtapManually", args, ref refs));
            // The array goes over whole, as the one argument.
            Assert.Same(args, ui.Component.LastArg);

            DynamicLoad.RunMethodInterface("AssetManager", "updateAssetActiveSelections", (object)"x", ref refs);
            Assert.Equal("x", ui.Component.LastArg);
            Assert.Equal("1.2", DynamicLoad.GetProperty("AssetManager", "Version", refs));

            // The component's own error reaches the caller.
            var ex = Assert.Throws<TargetInvocationException>(() => DynamicLoad.RunMethodInterface("AssetManager", "fail", (object)null, ref refs));
            Assert.IsType<InvalidOperationException>(ex.InnerException);
        }
    }
}
