using System.Configuration;

namespace TorneRel.Libraries.Warrant.My
{
    /// <summary>
    /// The settings class that MySettingsProperty hands out as My.Settings. The library defines no
    /// settings of its own.
    /// </summary>
    internal sealed partial class MySettings : ApplicationSettingsBase
    {
        private static readonly MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get
            {
                return defaultInstance;
            }
        }
    }
}
