namespace Osk.Core.My
{
    #region Imports

        using System.Configuration;

    #endregion

    /// <summary>
    /// The library's application settings; it holds no setting yet. MySettingsProperty returns Default.
    /// </summary>
    internal sealed class MySettings : ApplicationSettingsBase
    {
        static MySettings mDefault = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get
            {
                return mDefault;
            }
        }
    }
}
