/*
 * Checks that ThemeSerializer writes a ThemeMap to text and reads it back with every layout and
 * key field intact, and that text lacking a layout's attributes makes Deserialize throw. Layout
 * builds a one-key KeyboardMap whose strings all derive from its two arguments, so each value read
 * back can be traced to where it came from.
 */
namespace Osk.Core.Tests
{
    #region Imports

        using System;
        using Xunit;

    #endregion

    public class ThemeSerializerTests
    {
        /// <summary>
        /// For example, Layout("Number", "1") gives LayoutName "Number layout", pictures
        /// "Number.png", "NumberCaps.png", "NumberPressed.png" and "NumberCapsPressed.png", and one
        /// key with code 7 at (10, 20), sized 30 by 40.
        /// </summary>
        static KeyboardMap Layout(string mode, string label)
        {
            KeyboardMap layout = new KeyboardMap();
            layout.LayoutName = mode + " layout";
            layout.LayoutMode = mode;
            layout.NormalImageFile = mode + ".png";
            layout.CapslockImageFile = mode + "Caps.png";
            layout.NormalPressedImageFile = mode + "Pressed.png";
            layout.CapslockPressedImageFile = mode + "CapsPressed.png";

            KeyMap key = new KeyMap();
            key.KeyCode = 7;
            key.KeyName = label;
            key.Left = 10;
            key.Top = 20;
            key.Width = 30;
            key.Height = 40;
            key.NormalChar = label;
            key.ShiftedChar = label.ToUpper();
            layout.Keys.Add(key);

            return layout;
        }

        [Fact]
        public void TwoLayoutThemeRoundTrips()
        {
            ThemeMap theme = new ThemeMap();
            theme.ThemeName = "Blue";
            theme.States.Add(Layout("Letter", "q"));
            theme.States.Add(Layout("Number", "1"));

            // Serializing and deserializing with two separate instances shows the round trip needs
            // no state kept inside one serializer.
            ThemeMap loaded = new ThemeSerializer().Deserialize(new ThemeSerializer().Serialize(theme));

            Assert.Equal("Blue", loaded.ThemeName);
            Assert.Equal(2, loaded.States.Count);
            // Reading index 1 also checks that States come back in the order they were added.
            KeyboardMap number = loaded.States[1];
            Assert.Equal("Number layout", number.LayoutName);
            Assert.Equal("Number", number.LayoutMode);
            Assert.Equal("Number.png", number.NormalImageFile);
            Assert.Equal("NumberCaps.png", number.CapslockImageFile);
            Assert.Equal("NumberPressed.png", number.NormalPressedImageFile);
            Assert.Equal("NumberCapsPressed.png", number.CapslockPressedImageFile);
            KeyMap key = Assert.Single(number.Keys);
            Assert.Equal(7, key.KeyCode);
            Assert.Equal("1", key.KeyName);
            Assert.Equal(new[] { 10, 20, 30, 40 }, new[] { key.Left, key.Top, key.Width, key.Height });
            Assert.Equal("1", key.NormalChar);
            // ToUpper leaves a digit unchanged, so ShiftedChar is "1" here, the same as
            // NormalChar.
            Assert.Equal("1", key.ShiftedChar);
            // Confirms that the first layout's key survived as well, not only the second layout's.
            Assert.Equal("q", loaded.States[0].Keys[0].NormalChar);
        }

        [Fact]
        public void TextMissingAnAttributeThrows()
        {
            // The KeyboardMap element carries only LayoutName and LayoutMode, with no picture
            // attributes and no keys.
            string text = "<ThemeMap ThemeName=\"Blue\"><KeyboardMap LayoutName=\"Letter\" LayoutMode=\"Letter\" /></ThemeMap>";

            Assert.Throws<NullReferenceException>(() => new ThemeSerializer().Deserialize(text));
        }
    }
}
