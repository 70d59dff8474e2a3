/*
 * Describes one layout as plain get/set strings plus a list of keys, and a ThemeMap holds these in
 * its States list. The setters store whatever they are given without checks.
 */
namespace Osk.Core
{
    #region Imports

        using System.Collections.Generic;

    #endregion

    /// <summary>
    /// One layout of a theme: its mode name, its pictures (file names inside the theme's folder)
    /// and its keys.
    /// </summary>
    public class KeyboardMap
    {
        string mLayoutName;
        string mLayoutMode;
        /// <summary>
        /// The four picture names cover normal and caps-lock states, each plain or pressed; they
        /// are independent of one another and start null.
        /// </summary>
        string mNormalImageFile;
        string mCapslockImageFile;
        string mNormalPressedImageFile;
        string mCapslockPressedImageFile;
        /// <summary>
        /// Created together with the object, so Keys is never null and callers can add to it right
        /// away.
        /// </summary>
        List<KeyMap> mKeys = new List<KeyMap>();

        public string LayoutName
        {
            get
            {
                return mLayoutName;
            }
            set
            {
                mLayoutName = value;
            }
        }

        public string LayoutMode
        {
            get
            {
                return mLayoutMode;
            }
            set
            {
                mLayoutMode = value;
            }
        }

        public string NormalImageFile
        {
            get
            {
                return mNormalImageFile;
            }
            set
            {
                mNormalImageFile = value;
            }
        }

        public string CapslockImageFile
        {
            get
            {
                return mCapslockImageFile;
            }
            set
            {
                mCapslockImageFile = value;
            }
        }

        public string NormalPressedImageFile
        {
            get
            {
                return mNormalPressedImageFile;
            }
            set
            {
                mNormalPressedImageFile = value;
            }
        }

        public string CapslockPressedImageFile
        {
            get
            {
                return mCapslockPressedImageFile;
            }
            set
            {
                mCapslockPressedImageFile = value;
            }
        }

        /// <summary>
        /// There is only a getter, so the list can be changed in place but not replaced, and every
        /// holder of the reference sees the same keys.
        /// </summary>
        public List<KeyMap> Keys
        {
            get
            {
                return mKeys;
            }
        }
    }
}
