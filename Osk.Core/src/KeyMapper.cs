/*
 * Translates the text label of an on-screen key into the keystroke that types it. A static table,
 * keyed by label and built once when KeyMapper is first used, holds one OskKeyCode per label, and
 * MapKey hands back that stored object. Most entries pair a modifier (NONAME or SHIFT) with a
 * virtual key, so a shifted character reuses the virtual key of its unshifted partner. The Pound,
 * Euro and Yen entries carry a Unicode code instead. A sender reads IsUnicodeKey to learn which of
 * the two forms an OskKeyCode holds before it picks the fields to use.
 */
namespace Osk.Core
{
    #region Imports

        using System.Collections.Generic;
        using WindowsInput;

    #endregion

    /// <summary>
    /// Maps each on-screen key label to the keystroke that produces it. Labels are matched by
    /// exact, case-sensitive string, so "q" and "Q" are separate entries.
    /// </summary>
    public sealed class KeyMapper
    {
        /// <summary>
        /// Filled once in the static constructor and only read afterwards.
        /// </summary>
        static Dictionary<string, OskKeyCode> mKeyMapper;

        /// <summary>
        /// Every label must be unique. A duplicate Add throws here, and the first use of KeyMapper
        /// then fails with a TypeInitializationException.
        /// </summary>
        static KeyMapper()
        {
            // The dictionary is built without a comparer, so it uses the default ordinal string
            // comparison. That is why "q" and "Q" can sit side by side as two keys.
            mKeyMapper = new Dictionary<string, OskKeyCode>();
            // A NONAME modifier means the key is sent on its own. SHIFT means the key is sent
            // while Shift is held.
            mKeyMapper.Add("q",  new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_Q));			
            // A capital letter has no key code of its own. "Q" and "q" both carry VK_Q, and only
            // the SHIFT modifier tells them apart.
            mKeyMapper.Add("Q", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_Q));
            mKeyMapper.Add("w", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_W));			
            mKeyMapper.Add("W", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_W));
            mKeyMapper.Add("e", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_E));			
            mKeyMapper.Add("E", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_E));
            mKeyMapper.Add("r", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_R));			
            mKeyMapper.Add("R", new OskKeyCode( VirtualKeyCode.SHIFT, VirtualKeyCode.VK_R));
            mKeyMapper.Add("t", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_T));			
            mKeyMapper.Add("T", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_T));
            mKeyMapper.Add("y", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_Y));			
            mKeyMapper.Add("Y", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_Y));
            mKeyMapper.Add("u", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_U));			
            mKeyMapper.Add("U", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_U));
            mKeyMapper.Add("i", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_I));			
            mKeyMapper.Add("I", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_I));
            mKeyMapper.Add("o", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_O));			
            mKeyMapper.Add("O", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_O));
            mKeyMapper.Add("p", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_P));			
            mKeyMapper.Add("P", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_P));
            // Named keys such as BackSpace, Enter and SpaceBar are looked up by the label text,
            // not by a character.
            mKeyMapper.Add("BackSpace", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.BACK));
            // The order of the Add calls has no effect on lookups. Entries are grouped here by
            // keyboard row only to keep the table readable.
            mKeyMapper.Add("a", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_A));			
            mKeyMapper.Add("A", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_A));
            mKeyMapper.Add("s", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_S));			
            mKeyMapper.Add("S", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_S));
            mKeyMapper.Add("d", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_D));			
            mKeyMapper.Add("D", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_D));
            mKeyMapper.Add("f", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_F));			
            mKeyMapper.Add("F", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_F));
            mKeyMapper.Add("g", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_G));			
            mKeyMapper.Add("G", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_G));
            mKeyMapper.Add("h", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_H));			
            mKeyMapper.Add("H", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_H));
            mKeyMapper.Add("j", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_J));			
            mKeyMapper.Add("J", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_J));
            mKeyMapper.Add("k", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_K));			
            mKeyMapper.Add("K", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_K));
            mKeyMapper.Add("l", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_L));			
            mKeyMapper.Add("L", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_L));
            mKeyMapper.Add("Enter", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.RETURN));
            // LeftShift and RightShift are mapped like any other key, with a NONAME modifier and
            // the shift key itself as Key. Nothing in this class keeps a shift state between
            // lookups.
            mKeyMapper.Add("LeftShift", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.LSHIFT));
            mKeyMapper.Add("RightShift", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.RSHIFT));
            mKeyMapper.Add("z", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_Z));			
            mKeyMapper.Add("Z", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_Z));
            mKeyMapper.Add("x", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_X));			
            mKeyMapper.Add("X", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_X));
            mKeyMapper.Add("c", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_C));			
            mKeyMapper.Add("C", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_C));
            mKeyMapper.Add("v", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_V));			
            mKeyMapper.Add("V", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_V));
            mKeyMapper.Add("b", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_B));			
            mKeyMapper.Add("B", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_B));
            mKeyMapper.Add("n", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_N));			
            mKeyMapper.Add("N", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_N));
            mKeyMapper.Add("m", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_M));			
            mKeyMapper.Add("M", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_M));
            // Punctuation is sent through the OEM virtual keys. Each of the comma and period keys
            // yields a second character under SHIFT, "<" and ">" further down.
            mKeyMapper.Add(",", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_COMMA));			            
            // "!" is SHIFT plus VK_1, the same key that "1" uses with NONAME further down. The
            // digit row's other shifted symbols, such as "@", "#" and "(", follow the same
            // pattern.
            mKeyMapper.Add("!", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.VK_1));
            mKeyMapper.Add(".", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_PERIOD));
            // "?" and "/" share OEM_2. Only the modifier tells them apart.
            mKeyMapper.Add("?", new OskKeyCode(VirtualKeyCode.SHIFT,VirtualKeyCode.OEM_2));
            // Digits are always sent without a modifier. Their shifted symbols are separate
            // labels, so "9" gives VK_9 alone and "(" gives SHIFT plus VK_9.
            mKeyMapper.Add("0", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_0));
            mKeyMapper.Add("1", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_1));
            mKeyMapper.Add("2", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_2));
            mKeyMapper.Add("3", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_3));
            mKeyMapper.Add("4", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_4));
            mKeyMapper.Add("5", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_5));
            mKeyMapper.Add("6", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_6));
            mKeyMapper.Add("7", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_7));
            mKeyMapper.Add("8", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_8));
            mKeyMapper.Add("9", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.VK_9));
            mKeyMapper.Add("-", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_MINUS));
            mKeyMapper.Add("/", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_2));
            // ":" and ";" share OEM_1, with SHIFT choosing the colon.
            mKeyMapper.Add(":", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_1));
            mKeyMapper.Add(";", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_1));
            mKeyMapper.Add("(", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_9));
            mKeyMapper.Add(")", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_0));
            mKeyMapper.Add("&", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_7));
            mKeyMapper.Add("@", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_2));
            // The single quote and the double quote on the next line share OEM_7. The double quote
            // label is written as an escaped quote inside a normal string literal.
            mKeyMapper.Add("'", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_7));
            mKeyMapper.Add("\"", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_7));
            // OEM_4 and OEM_6 give "[" and "]" without a modifier. With SHIFT, the same two keys
            // give "{" and "}".
            mKeyMapper.Add("[", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_4));
            mKeyMapper.Add("]", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_6));
            mKeyMapper.Add("{", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_4));
            mKeyMapper.Add("}", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_6));
            mKeyMapper.Add("#", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_3));
            mKeyMapper.Add("%", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_5));
            mKeyMapper.Add("^", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_6));
            mKeyMapper.Add("*", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_8));
            // "+" and "=" share OEM_PLUS, so "+" needs SHIFT even though the key code name
            // suggests plus.
            mKeyMapper.Add("+", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_PLUS));
            mKeyMapper.Add("=", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_PLUS));
            mKeyMapper.Add("_", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_MINUS));
            // The verbatim literal @"\" is a label of one backslash character. "|" on the next
            // line is the same OEM_5 key with SHIFT.
            mKeyMapper.Add(@"\", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.OEM_5));			
            mKeyMapper.Add("|", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_5));			
            // "~" is OEM_3 with SHIFT.
            mKeyMapper.Add("~", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_3));
            // "<" and ">" reuse OEM_COMMA and OEM_PERIOD, the keys that "," and "." map to without
            // a modifier.
            mKeyMapper.Add("<", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_COMMA));			
            mKeyMapper.Add(">", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.OEM_PERIOD));			

            // Pound, Euro and Yen are sent as Unicode characters rather than virtual keys. Both
            // the symbol and its spelled-out name map to the same code, so either label works.
            mKeyMapper.Add("£", new OskKeyCode(UnicodeKeyCode.Pound));			
            // The spelled-out labels let a key show or carry a word instead of the symbol. Adding
            // a further alias is just another Add with a new, unique label.
            mKeyMapper.Add("Pound", new OskKeyCode(UnicodeKeyCode.Pound));			
            mKeyMapper.Add("€", new OskKeyCode(UnicodeKeyCode.Euro));			
            mKeyMapper.Add("Euro", new OskKeyCode(UnicodeKeyCode.Euro));			
            // Dollar is typed as Shift+4 rather than as a Unicode character, so the result follows
            // the active keyboard layout.
            mKeyMapper.Add("$", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_4));			
            mKeyMapper.Add("Dollar", new OskKeyCode(VirtualKeyCode.SHIFT, VirtualKeyCode.VK_4));			
            // Yen follows the same symbol-and-name pattern as Pound and Euro.
            mKeyMapper.Add("¥", new OskKeyCode(UnicodeKeyCode.Yen));			
            mKeyMapper.Add("Yen", new OskKeyCode(UnicodeKeyCode.Yen));			

            // The space key is reachable only through the label "SpaceBar". MapKey(" ") with a
            // literal space finds no entry and throws KeyNotFoundException.
            mKeyMapper.Add("SpaceBar", new OskKeyCode(VirtualKeyCode.NONAME, VirtualKeyCode.SPACE));
		}

		/// <summary>
		/// Throws KeyNotFoundException for a label that has no entry, and ArgumentNullException for
		/// null. Callers must pass only labels listed above.
		/// </summary>
		public static OskKeyCode MapKey(string character)
		{
			// Lookup goes through the dictionary indexer, so the result is the very OskKeyCode
			// instance stored in the table. Two calls of MapKey("Q") return one object, and
			// setting ModifierKey or Key on it changes what every later lookup of "Q" returns.
			return mKeyMapper[character];
		}
    }

	/// <summary>
	/// Holds either a modifier plus key pair or a single Unicode character. Check IsUnicodeKey to
	/// see which fields apply.
	/// </summary>
	public class OskKeyCode
	{
		/// <summary>
		/// The defaults mean a new instance starts as "no key". Each constructor overwrites only
		/// the fields of its own form.
		/// </summary>
		VirtualKeyCode mModifierKey = VirtualKeyCode.NONAME;
		VirtualKeyCode mKey = VirtualKeyCode.NONAME;
		/// <summary>
		/// This stays None for every instance made by the virtual-key constructor. IsUnicodeKey
		/// depends on that.
		/// </summary>
		UnicodeKeyCode mUnicodeKey = UnicodeKeyCode.None;

		/// <summary>
		/// This property has a public setter while UnicodeKey has none. A virtual-key entry can
		/// therefore be retargeted after construction, but whether an instance is a Unicode entry
		/// is fixed when it is created.
		/// </summary>
		public VirtualKeyCode ModifierKey
		{
			get
			{
				return mModifierKey;
			}
			set
			{
				mModifierKey = value;
			}
		}

		/// <summary>
		/// Key holds the main virtual key to press. For example, "?" stores OEM_2 here and SHIFT in
		/// ModifierKey.
		/// </summary>
		public VirtualKeyCode Key
		{
			get
			{
				return mKey;
			}
			set
			{
				mKey = value;
			}
		}

		/// <summary>
		/// IsUnicodeKey is derived on every read from mUnicodeKey rather than stored, so it can
		/// never disagree with UnicodeKey.
		/// </summary>
		public bool IsUnicodeKey
		{
			get
			{
				// Only the Unicode constructor sets a value other than None, so this is true only
				// for the currency entries.
				return mUnicodeKey == UnicodeKeyCode.None ? false : true;
			}
		}

		/// <summary>
		/// The value is read-only and meaningful only when IsUnicodeKey is true. Otherwise it
		/// returns None.
		/// </summary>
		public UnicodeKeyCode UnicodeKey
		{
			get
			{
				return mUnicodeKey;
			}
		}

		/// <summary>
		/// The arguments are stored as given, with no check. NONAME is accepted as the modifier and
		/// is how the table marks a key that is pressed alone.
		/// </summary>
		public OskKeyCode(VirtualKeyCode modifierKey, VirtualKeyCode key)
		{
			mModifierKey = modifierKey;
			mKey = key;
		}

		/// <summary>
		/// ModifierKey and Key stay NONAME, so a sender must branch on IsUnicodeKey before using
		/// them.
		/// </summary>
		public OskKeyCode(UnicodeKeyCode unicodeKey)
		{
			// Only mUnicodeKey is set here, so ModifierKey and Key keep their NONAME defaults from
			// the field initialisers.
			mUnicodeKey = unicodeKey;
		}
	}
}
