/*
 * Names a few key codes by integer value, with None as zero.
 */
namespace Osk.Core
{
    public enum UnicodeKeyCode : int
    {
        None = 0,
        Pound = 163,
        Yen = 165,
        Euro = 8364
    }
}
