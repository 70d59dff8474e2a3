/*
 * Converts a ThemeMap to and from an XML string. Serialize builds a ThemeMap root holding one
 * KeyboardMap element per state, and each of those holds one KeyMap element per key, with every
 * scalar property stored as an attribute. Deserialize walks the same nesting back into new
 * objects. The mDoc field is replaced on each call and only used within that call.
 */
namespace Osk.Core
{
    #region Imports
        using System;
        using System.Xml.Linq;
        using System.Xml;
        using System.IO;
        using Microsoft.VisualBasic.CompilerServices;
    #endregion

    public class ThemeSerializer
    {
        #region Xml Tags
			/// <summary>
			/// Both directions use these constants, so changing a value changes the written format
			/// and also what is read back. Input that still uses the old name then fails at
			/// Attribute(...).Value.
			/// </summary>
			const string THEME_MAP_TAG = "ThemeMap";
			const string THEME_MAP_NAME_TAG = "ThemeName";

			const string KEYBOARD_MAP_TAG = "KeyboardMap";
			const string KEYBOARD_MAP_LAYOUT_NAME_TAG = "LayoutName";
			const string KEYBOARD_MAP_LAYOUT_MODE_TAG = "LayoutMode";
			const string KEYBOARD_MAP_NORMAL_IMAGE_FILE_TAG = "NormalImageFile";
			const string KEYBOARD_MAP_CAPLOCK_IMAGE_FILE_TAG = "CaplockImageFile";
            const string KEYBOARD_MAP_NORMAL_PRESSED_IMAGE_FILE_TAG = "NormalPressedImageFile";
            const string KEYBOARD_MAP_CAPLOCK_PRESSED_IMAGE_FILE_TAG = "CaplockPressedImageFile";

			const string KEY_MAP_TAG = "KeyMap";
			const string KEY_MAP_NAME_TAG = "KeyName";
			const string KEY_MAP_CODE_TAG = "KeyCode";
			const string KEY_MAP_CUSTOM_IMAGE_FILE_TAG = "CustomImageFile";
			const string KEY_MAP_LEFT_TAG = "Left";
			const string KEY_MAP_TOP_TAG = "Top";
			const string KEY_MAP_WIDTH_TAG = "Width";
			const string KEY_MAP_HEIGHT_TAG = "Height";
			const string KEY_MAP_NORMAL_CHAR_TAG = "NormalChar";
			const string KEY_MAP_SHIFTED_CHAR_TAG = "ShiftedChar";
        #endregion

		/// <summary>
		/// Replaced by every Serialize or Deserialize call and not read between calls.
		/// </summary>
		XDocument mDoc;
		/// <summary>
		/// Built once in the constructor and attached to each new document that Serialize creates.
		/// </summary>
		XDeclaration mDeclaration;
		
        public ThemeSerializer()
        {
			mDeclaration = new XDeclaration("1.0", "utf-8", "yes");
        }

		public String Serialize(ThemeMap themeMap)
		{
			// A fresh document per call keeps elements from an earlier theme out of the output.
			mDoc = new XDocument(mDeclaration);

			mDoc.Add(SerializeThemeMap(themeMap));			

			StringWriter writer = new StringWriter();

			mDoc.Save(writer);

			return writer.GetStringBuilder().ToString();
		}

		XElement SerializeThemeMap(ThemeMap themeMap)
		{
			XElement element = new XElement(THEME_MAP_TAG);

			element.SetAttributeValue(THEME_MAP_NAME_TAG, themeMap.ThemeName);

			// States are written in enumeration order, and Deserialize adds them back to States in
			// that same order.
			foreach (KeyboardMap keyBoardMap in themeMap.States)
			{
				XElement keyBoardElement = SerializeKeyBoardMap(keyBoardMap);
				element.Add(keyBoardElement);
			}

			return element;
		}

		XElement SerializeKeyBoardMap(KeyboardMap keyboardMap)
		{
			XElement element = new XElement(KEYBOARD_MAP_TAG);

			// SetAttributeValue adds no attribute for a null value, so a null property here leaves
			// a gap that makes the matching read in DeserializeKeyboardMap throw.
			element.SetAttributeValue(KEYBOARD_MAP_LAYOUT_NAME_TAG, keyboardMap.LayoutName);
			element.SetAttributeValue(KEYBOARD_MAP_LAYOUT_MODE_TAG, keyboardMap.LayoutMode);
			element.SetAttributeValue(KEYBOARD_MAP_NORMAL_IMAGE_FILE_TAG, keyboardMap.NormalImageFile);
			element.SetAttributeValue(KEYBOARD_MAP_CAPLOCK_IMAGE_FILE_TAG, keyboardMap.CapslockImageFile);
			element.SetAttributeValue(KEYBOARD_MAP_NORMAL_PRESSED_IMAGE_FILE_TAG, keyboardMap.NormalPressedImageFile);
			element.SetAttributeValue(KEYBOARD_MAP_CAPLOCK_PRESSED_IMAGE_FILE_TAG, keyboardMap.CapslockPressedImageFile);

			foreach (KeyMap key in keyboardMap.Keys)
			{
				XElement keyElement = SerializeKeyMap(key);
				element.Add(keyElement);
			}

			return element;
		}

		XElement SerializeKeyMap(KeyMap keyMap)
		{
			XElement element = new XElement(KEY_MAP_TAG);

			// Numbers are written as text, so a Width of 40 becomes Width="40" and is turned back
			// into an int by DeserializeKeyMap.
			element.SetAttributeValue(KEY_MAP_CODE_TAG, keyMap.KeyCode);
			element.SetAttributeValue(KEY_MAP_NAME_TAG, keyMap.KeyName);
			element.SetAttributeValue(KEY_MAP_LEFT_TAG, keyMap.Left);
			element.SetAttributeValue(KEY_MAP_TOP_TAG, keyMap.Top);
			element.SetAttributeValue(KEY_MAP_WIDTH_TAG, keyMap.Width);
			element.SetAttributeValue(KEY_MAP_HEIGHT_TAG, keyMap.Height);
			element.SetAttributeValue(KEY_MAP_NORMAL_CHAR_TAG, keyMap.NormalChar);
			element.SetAttributeValue(KEY_MAP_SHIFTED_CHAR_TAG, keyMap.ShiftedChar);			

			return element;
		}

		public ThemeMap Deserialize(string input)
		{
			// Parse throws on malformed XML. If the root element is not named ThemeMap, Element
			// returns null and DeserializeThememap fails on its first attribute read.
			mDoc = XDocument.Parse(input);
			ThemeMap themeMap = DeserializeThememap(mDoc.Element(THEME_MAP_TAG));

			return themeMap;
		}

		ThemeMap DeserializeThememap(XElement element)
		{
			ThemeMap themeMap = new ThemeMap();

			themeMap.ThemeName = element.Attribute(THEME_MAP_NAME_TAG).Value;

			// Only children named KeyboardMap are taken, so other child elements are skipped
			// without error.
			var elements = element.Elements(KEYBOARD_MAP_TAG);

			foreach (XElement keyBoardMapElement in elements)
			{
				KeyboardMap keyboardMap = DeserializeKeyboardMap(keyBoardMapElement);
				themeMap.States.Add(keyboardMap);
			}

			return themeMap;
		}

		KeyboardMap DeserializeKeyboardMap(XElement element)
		{
			KeyboardMap keyboardMap = new KeyboardMap();

			keyboardMap.LayoutName = element.Attribute(KEYBOARD_MAP_LAYOUT_NAME_TAG).Value;
			keyboardMap.LayoutMode = element.Attribute(KEYBOARD_MAP_LAYOUT_MODE_TAG).Value;
			keyboardMap.NormalImageFile = element.Attribute(KEYBOARD_MAP_NORMAL_IMAGE_FILE_TAG).Value;
			keyboardMap.CapslockImageFile = element.Attribute(KEYBOARD_MAP_CAPLOCK_IMAGE_FILE_TAG).Value;
			keyboardMap.NormalPressedImageFile = element.Attribute(KEYBOARD_MAP_NORMAL_PRESSED_IMAGE_FILE_TAG).Value;
			keyboardMap.CapslockPressedImageFile = element.Attribute(KEYBOARD_MAP_CAPLOCK_PRESSED_IMAGE_FILE_TAG).Value;

			// Each KeyMap child becomes one entry in Keys. A KeyboardMap with no such children
			// yields an empty Keys collection.
			var elements = element.Elements(KEY_MAP_TAG);

			foreach (XElement keyMapElement in elements)
			{
				KeyMap key = DeserializeKeyMap(keyMapElement);
				keyboardMap.Keys.Add(key);
			}

			return keyboardMap;
		}

		KeyMap DeserializeKeyMap(XElement element)
		{
			KeyMap key = new KeyMap();
			// Conversions.ToInteger throws when the attribute text is not numeric, which aborts
			// the whole Deserialize call.
			key.KeyCode = Conversions.ToInteger(element.Attribute(KEY_MAP_CODE_TAG).Value);
			key.KeyName = element.Attribute(KEY_MAP_NAME_TAG).Value;
			key.Left = Conversions.ToInteger(element.Attribute(KEY_MAP_LEFT_TAG).Value);
			key.Top = Conversions.ToInteger(element.Attribute(KEY_MAP_TOP_TAG).Value);
			key.Width = Conversions.ToInteger(element.Attribute(KEY_MAP_WIDTH_TAG).Value);
			key.Height = Conversions.ToInteger(element.Attribute(KEY_MAP_HEIGHT_TAG).Value);
			// Characters are kept as strings and read back exactly as written.
			key.NormalChar = element.Attribute(KEY_MAP_NORMAL_CHAR_TAG).Value;
			key.ShiftedChar = element.Attribute(KEY_MAP_SHIFTED_CHAR_TAG).Value;

			return key;
		}
    }
}
