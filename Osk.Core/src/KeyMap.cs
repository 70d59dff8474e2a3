/*
 * Holds one key's data as plain fields behind get/set properties, with no checks and no derived
 * values. A KeyboardMap owns a list of these. The serializer tests show that all eight values
 * survive a round trip through text.
 */
namespace Osk.Core
{
    /// <summary>
    /// One key of a layout: its region of the layout's pictures and the labels it types, NormalChar
    /// without shift and ShiftedChar with shift or caps lock.
    /// </summary>
    public class KeyMap
    {
        /// <summary>
        /// A plain int with no link to any key enum here; zero, negative or duplicate codes are all
        /// accepted.
        /// </summary>
        int mKeyCode;
        string mKeyName;
        /// <summary>
        /// The region values are unchecked, so nothing keeps Width or Height positive or keeps the
        /// rectangle inside the picture.
        /// </summary>
        int mLeft;
        int mTop;
        int mWidth;
        int mHeight;
        /// <summary>
        /// Both labels stay null until set, and ShiftedChar is never derived from NormalChar, so a
        /// key whose shifted label matches must set both.
        /// </summary>
        string mNormalChar;
        string mShiftedChar;

        public int KeyCode
        {
            get
            {
                return mKeyCode;
            }
            set
            {
                mKeyCode = value;
            }
        }

        public string KeyName
        {
            get
            {
                return mKeyName;
            }
            set
            {
                mKeyName = value;
            }
        }

        public int Left
        {
            get
            {
                return mLeft;
            }
            set
            {
                mLeft = value;
            }
        }

        public int Top
        {
            get
            {
                return mTop;
            }
            set
            {
                mTop = value;
            }
        }

        public int Width
        {
            get
            {
                return mWidth;
            }
            set
            {
                mWidth = value;
            }
        }

        public int Height
        {
            get
            {
                return mHeight;
            }
            set
            {
                mHeight = value;
            }
        }

        public string NormalChar
        {
            get
            {
                return mNormalChar;
            }
            set
            {
                mNormalChar = value;
            }
        }

        public string ShiftedChar
        {
            get
            {
                return mShiftedChar;
            }
            set
            {
                mShiftedChar = value;
            }
        }
    }
}
