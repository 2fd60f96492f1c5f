namespace clsSemplificataFSM10.My
{
    // The part's settings class, read through MySettingsProperty.Settings; the part holds no setting of its own.
    internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = (MySettings)global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings());

        public static MySettings Default
        {
            get { return defaultInstance; }
        }
    }
}
