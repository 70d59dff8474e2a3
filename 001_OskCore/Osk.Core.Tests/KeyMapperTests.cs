namespace Osk.Core.Tests
{
    #region Imports

        using System.Collections.Generic;
        using WindowsInput;
        using Xunit;

    #endregion

    public class KeyMapperTests
    {
        [Fact]
        public void LetterIsSentAloneAndItsCapitalWithShift()
        {
            OskKeyCode letter = KeyMapper.MapKey("q");
            OskKeyCode capital = KeyMapper.MapKey("Q");

            Assert.Equal(VirtualKeyCode.NONAME, letter.ModifierKey);
            Assert.Equal(VirtualKeyCode.VK_Q, letter.Key);
            Assert.Equal(VirtualKeyCode.SHIFT, capital.ModifierKey);
            Assert.Equal(VirtualKeyCode.VK_Q, capital.Key);
            Assert.False(capital.IsUnicodeKey);
        }

        [Fact]
        public void CurrencySymbolAndItsNameAreTheSameUnicodeKey()
        {
            Assert.True(KeyMapper.MapKey("€").IsUnicodeKey);
            Assert.Equal(UnicodeKeyCode.Euro, KeyMapper.MapKey("€").UnicodeKey);
            Assert.Equal(UnicodeKeyCode.Euro, KeyMapper.MapKey("Euro").UnicodeKey);
        }

        [Fact]
        public void LabelWithNoEntryThrows()
        {
            Assert.Throws<KeyNotFoundException>(() => KeyMapper.MapKey("NoSuchKey"));
        }
    }
}
