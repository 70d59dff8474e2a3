namespace Osk.Core
{
    #region Imports

        using System.Collections.Generic;

    #endregion

    /// <summary>
    /// A theme: its name and one KeyboardMap per layout, in the order they were added.
    /// </summary>
    public class ThemeMap
    {
        string mThemeName;
        List<KeyboardMap> mStates = new List<KeyboardMap>();

        public string ThemeName
        {
            get
            {
                return mThemeName;
            }
            set
            {
                mThemeName = value;
            }
        }

        public List<KeyboardMap> States
        {
            get
            {
                return mStates;
            }
        }
    }
}
