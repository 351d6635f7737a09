// ralleTra's My.Settings class, which My/MySettingsProperty.Designer.cs returns: the settings file of this
// converted VB project holds no settings, so the class is the bare ApplicationSettingsBase with its Default.
namespace ralleTra.My
{
    internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance =
            (MySettings)global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings());

        public static MySettings Default
        {
            get { return defaultInstance; }
        }
    }
}
