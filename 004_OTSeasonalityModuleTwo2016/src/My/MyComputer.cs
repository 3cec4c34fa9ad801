/*
 * Empty internal class marked as MyTemplate code that derives from the VB runtime Computer type;
 * the class and its constructor are hidden from editor browsing, and the constructor is also
 * hidden from the debugger.
 */
namespace OTSeasonalityModuleTwo2016.My
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "10.0.0.0")]
    [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer
    {
        [global::System.Diagnostics.DebuggerHidden()]
        [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer()
        {
        }
    }
}
