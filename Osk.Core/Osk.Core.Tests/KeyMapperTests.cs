/*
 * Checks, through xUnit facts, how KeyMapper.MapKey turns a key label into an OskKeyCode: letters,
 * side-specific shift keys, digits, US-layout symbols, a currency symbol and an unknown label.
 * Each fact calls MapKey directly with a string and compares ModifierKey, Key, IsUnicodeKey or
 * UnicodeKey with the expected values, and no state is shared between facts.
 */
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
            // Lower and upper case map to the same virtual key and differ only in the modifier:
            // NONAME for "q", SHIFT for "Q".
            OskKeyCode letter = KeyMapper.MapKey("q");
            OskKeyCode capital = KeyMapper.MapKey("Q");

            Assert.Equal(VirtualKeyCode.NONAME, letter.ModifierKey);
            Assert.Equal(VirtualKeyCode.VK_Q, letter.Key);
            Assert.Equal(VirtualKeyCode.SHIFT, capital.ModifierKey);
            Assert.Equal(VirtualKeyCode.VK_Q, capital.Key);
            // A capital is still sent as a virtual keystroke, not as a Unicode key.
            Assert.False(capital.IsUnicodeKey);
        }

        [Fact]
        public void ShiftKeysAreSentAsTheirOwnShiftKeys()
        {
            // Side-specific shift labels come back as the key itself, not as a modifier.
            Assert.Equal(VirtualKeyCode.LSHIFT, KeyMapper.MapKey("LeftShift").Key);
            Assert.Equal(VirtualKeyCode.RSHIFT, KeyMapper.MapKey("RightShift").Key);
        }

        [Fact]
        public void EveryDigitIsSentAsItsOwnKey()
        {
            for (int digit = 0; digit <= 9; digit++)
            {
                OskKeyCode code = KeyMapper.MapKey(digit.ToString());

                Assert.Equal(VirtualKeyCode.NONAME, code.ModifierKey);
                // Relies on VK_0 to VK_9 being consecutive enum values, so digit 7 gives VK_0 + 7,
                // which is VK_7.
                Assert.Equal(VirtualKeyCode.VK_0 + digit, code.Key);
            }
        }

        [Fact]
        public void EverySymbolIsSentAsItsUsLayoutKeystroke()
        {
            VirtualKeyCode none = VirtualKeyCode.NONAME;
            VirtualKeyCode shift = VirtualKeyCode.SHIFT;
            // Each row holds the label, the expected modifier and the expected key; a shifted
            // symbol reuses its unshifted partner's key, so "_" is SHIFT plus OEM_MINUS and "(" is
            // SHIFT plus VK_9.
            object[,] symbols =
            {
                { "-", none, VirtualKeyCode.OEM_MINUS }, { "_", shift, VirtualKeyCode.OEM_MINUS },
                { "=", none, VirtualKeyCode.OEM_PLUS }, { "+", shift, VirtualKeyCode.OEM_PLUS },
                { ";", none, VirtualKeyCode.OEM_1 }, { ":", shift, VirtualKeyCode.OEM_1 },
                { "/", none, VirtualKeyCode.OEM_2 }, { "~", shift, VirtualKeyCode.OEM_3 },
                { "[", none, VirtualKeyCode.OEM_4 }, { "{", shift, VirtualKeyCode.OEM_4 },
                { @"\", none, VirtualKeyCode.OEM_5 }, { "|", shift, VirtualKeyCode.OEM_5 },
                { "]", none, VirtualKeyCode.OEM_6 }, { "}", shift, VirtualKeyCode.OEM_6 },
                { "'", none, VirtualKeyCode.OEM_7 }, { "\"", shift, VirtualKeyCode.OEM_7 },
                { "<", shift, VirtualKeyCode.OEM_COMMA }, { ">", shift, VirtualKeyCode.OEM_PERIOD },
                { "@", shift, VirtualKeyCode.VK_2 }, { "#", shift, VirtualKeyCode.VK_3 },
                { "%", shift, VirtualKeyCode.VK_5 }, { "^", shift, VirtualKeyCode.VK_6 },
                { "&", shift, VirtualKeyCode.VK_7 }, { "*", shift, VirtualKeyCode.VK_8 },
                { "(", shift, VirtualKeyCode.VK_9 }, { ")", shift, VirtualKeyCode.VK_0 }
            };

            for (int i = 0; i < symbols.GetLength(0); i++)
            {
                OskKeyCode code = KeyMapper.MapKey((string)symbols[i, 0]);

                // The cells hold boxed VirtualKeyCode values, so the comparison goes through
                // object equality, which still compares the enum values.
                Assert.Equal(symbols[i, 1], code.ModifierKey);
                Assert.Equal(symbols[i, 2], code.Key);
            }
        }

        [Fact]
        public void CurrencySymbolAndItsNameAreTheSameUnicodeKey()
        {
            // The symbol and its spelled-out name must resolve to the same UnicodeKeyCode.Euro.
            Assert.True(KeyMapper.MapKey("€").IsUnicodeKey);
            Assert.Equal(UnicodeKeyCode.Euro, KeyMapper.MapKey("€").UnicodeKey);
            Assert.Equal(UnicodeKeyCode.Euro, KeyMapper.MapKey("Euro").UnicodeKey);
        }

        [Fact]
        public void LabelWithNoEntryThrows()
        {
            // A label with no mapping must raise KeyNotFoundException rather than yield a default
            // code.
            Assert.Throws<KeyNotFoundException>(() => KeyMapper.MapKey("NoSuchKey"));
        }
    }
}
