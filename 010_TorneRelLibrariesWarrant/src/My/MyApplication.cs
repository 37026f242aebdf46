using System.CodeDom.Compiler;
using System.ComponentModel;

namespace TorneRel.Libraries.Warrant.My
{
    [GeneratedCode("MyTemplate", "10.0.0.0")]

    [EditorBrowsable(EditorBrowsableState.Never)]

    class MyApplication : Microsoft.VisualBasic.ApplicationServices.ApplicationBase
    {
        public MyApplication()
        {
        }
    }
}
