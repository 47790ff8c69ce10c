using Microsoft.VisualBasic;

namespace REMOTEDBAVE.My
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    internal static class MyProject
    {
        private static readonly MyApplication m_App = new MyApplication();

        internal static MyApplication Application
        {
            [global::System.Diagnostics.DebuggerHidden]
            get
            {
                return m_App;
            }
        }
    }
}
