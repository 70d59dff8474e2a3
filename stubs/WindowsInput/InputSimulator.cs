// Stand-in for the InputSimulator library's InputSimulator: only the calls that Osk makes. Each
// prints on standard output the keystroke it would inject into the focused window, one line a call.
namespace WindowsInput
{
    #region Imports

        using System;

    #endregion

    public static class InputSimulator
    {
        public static void SimulateKeyPress(VirtualKeyCode keyCode)
        {
            Console.WriteLine("KeyPress {0}", keyCode);
        }

        public static void SimulateModifiedKeyStroke(VirtualKeyCode modifierKeyCode, VirtualKeyCode keyCode)
        {
            Console.WriteLine("ModifiedKeyStroke {0}+{1}", modifierKeyCode, keyCode);
        }

        public static void SimulateTextEntry(string text)
        {
            Console.WriteLine("TextEntry {0}", text);
        }
    }
}
