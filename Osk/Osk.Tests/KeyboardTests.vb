Imports System.IO
Imports Osk.Core
Imports Xunit

Public Class KeyboardTests

    ''' <summary>
    ''' Runs the presses and returns the lines that the InputSimulator stand-in printed for them.
    ''' </summary>
    Private Shared Function Typed(ByVal presses As Action) As String()
        ' Console.Out is process-wide, so this capture works only because the assembly turns off
        ' parallel test runs (see SettingsTests).
        Dim writer As New StringWriter()
        Dim original As TextWriter = Console.Out
        Console.SetOut(writer)
        Try
            presses()
        Finally
            ' Restored in Finally so that a press that throws doesn't leave Console redirected for
            ' the tests that follow.
            Console.SetOut(original)
        End Try
        ' RemoveEmptyEntries drops the empty piece after the last newline, so a run that prints
        ' nothing gives an empty array, which Assert.Empty accepts.
        Return writer.ToString().Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' The shipped Default theme's key labelled label in the mode's layout.
    ''' </summary>
    Private Shared Function Key(ByVal mode As KeyboardMode, ByVal label As String) As KeyMap
        ' CurrentLayout picks the theme's layout by KeyboardMode's name, so the mode is set first
        ' and the theme reloaded to start each test from the Default theme.
        UIModel.ThemeName = "Default"
        UIModel.KeyboardMode = mode
        UIModel.Instance.LoadTheme()
        ' First throws when no key carries the label, which fails the test.
        Return UIModel.Instance.CurrentLayout().Keys.First(Function(k) k.NormalChar = label)
    End Function

    <Fact>
    Public Sub LetterTypesItsKeyAndTheClickSoundIsTheChosenFile()
        Dim q As KeyMap = Key(KeyboardMode.Letter, "q")

        ' Unshifted, the label is NormalChar "q", whose mapped code has no modifier, so PressKey's
        ' single RepeatKey call prints one KeyPress line.
        Assert.Equal({"KeyPress VK_Q"}, Typed(Sub() UIModel.Instance.PressKey(q)))

        UIModel.ClickSoundEnabled = True
        UIModel.ClickSoundFile = "Click.wav"
        ' The path is Resources\Audios\Click.wav under the base directory, so this needs the sound
        ' deployed beside the test binaries.
        Assert.True(File.Exists(UIModel.ClickSoundPath()))
        UIModel.ClickSoundEnabled = False
        Assert.Null(UIModel.ClickSoundPath())
    End Sub

    <Fact>
    Public Sub ShiftShiftsOneKeyAndCapsLockEveryKeyUntilTurnedOff()
        Dim q As KeyMap = Key(KeyboardMode.Letter, "q")
        Dim model As UIModel = UIModel.Instance

        ' ClickShift only sets the one-key shift, and IsShifted makes KeyboardImageFile return the
        ' layout's caps-lock picture.
        model.ClickShift()
        Assert.EndsWith("KeyboardCapslock.png", model.KeyboardImageFile())
        ' The first press maps ShiftedChar and then clears the shift, so the second press is
        ' plain.
        Assert.Equal({"ModifiedKeyStroke SHIFT+VK_Q", "KeyPress VK_Q"}, Typed(Sub()
                                                                                model.PressKey(q)
                                                                                model.PressKey(q)
                                                                            End Sub))

        ' DoubleClickShift toggles caps lock, which, unlike the one-key shift, no press clears.
        model.DoubleClickShift()
        Assert.EndsWith("KeyboardCapslockPressed.png", model.PressedImageFile())
        Assert.Equal({"ModifiedKeyStroke SHIFT+VK_Q", "ModifiedKeyStroke SHIFT+VK_Q"}, Typed(Sub()
                                                                                                 model.PressKey(q)
                                                                                                 model.PressKey(q)
                                                                                             End Sub))

        ' The second toggle turns caps lock off again, so the shared Instance is left unshifted
        ' for the other tests.
        model.DoubleClickShift()
        Assert.Equal({"KeyPress VK_Q"}, Typed(Sub() model.PressKey(q)))
        Assert.EndsWith("Keyboard.png", model.KeyboardImageFile())
    End Sub

    <Fact>
    Public Sub UnicodeKeyTypesItsCharacter()
        Dim euro As KeyMap = Key(KeyboardMode.Symbol, "€")

        ' A key that maps to a Unicode character is sent as text entry, not as a key press.
        Assert.Equal({"TextEntry €"}, Typed(Sub() UIModel.Instance.PressKey(euro)))
    End Sub

    <Fact>
    Public Sub ModeKeySwitchesTheLayoutAndTypesNothing()
        Dim number As KeyMap = Key(KeyboardMode.Letter, "Number")

        ' PressKey switches KeyboardMode and returns before MapKey, so nothing is sent; Key resets
        ' the mode for later tests.
        Assert.Empty(Typed(Sub() UIModel.Instance.PressKey(number)))
        Assert.Equal(KeyboardMode.Number, UIModel.KeyboardMode)
        ' No LoadTheme is needed here: the loaded theme holds every layout, and CurrentLayout
        ' reads the new mode.
        Assert.Equal("Number", UIModel.Instance.CurrentLayout().LayoutMode)
    End Sub

    <Fact>
    Public Sub CurrencyKeyTypesTheChosenCurrency()
        Dim currency As KeyMap = Key(KeyboardMode.Letter, "Currency")
        ' PressKey replaces the label "Currency" with CurrencyChar.ToString(), here "Yen", before
        ' mapping it.
        UIModel.CurrencyChar = CurrencyChar.Yen

        Assert.Equal({"TextEntry ¥"}, Typed(Sub() UIModel.Instance.PressKey(currency)))
    End Sub

    <Fact>
    Public Sub RepeatSendsTheLastKeystrokeAgainButNotAfterAModeKey()
        Dim a As KeyMap = Key(KeyboardMode.Letter, "a")
        Dim symbol As KeyMap = Key(KeyboardMode.Letter, "Symbol")
        Dim model As UIModel = UIModel.Instance

        model.ClickShift()
        ' RepeatKey resends the stored code, SHIFT included, even though the press has already
        ' cleared the one-key shift.
        Assert.Equal({"ModifiedKeyStroke SHIFT+VK_A", "ModifiedKeyStroke SHIFT+VK_A"}, Typed(Sub()
                                                                                                 model.PressKey(a)
                                                                                                 model.RepeatKey()
                                                                                             End Sub))
        ' PressKey clears the last code before it handles a mode key, so RepeatKey finds Nothing
        ' and sends nothing.
        Assert.Empty(Typed(Sub()
                               model.PressKey(symbol)
                               model.RepeatKey()
                           End Sub))
    End Sub

    <Fact>
    Public Sub DefaultThemeHasEveryLayoutAndOnlyKnownLabels()
        For Each mode As KeyboardMode In System.Enum.GetValues(GetType(KeyboardMode))
            ' Loading each layout this way also requires every layout to have a SpaceBar key.
            Key(mode, "SpaceBar")
            Assert.Equal(mode.ToString(), UIModel.Instance.CurrentLayout().LayoutMode)

            For Each k As KeyMap In UIModel.Instance.CurrentLayout().Keys
                For Each label As String In {k.NormalChar, k.ShiftedChar}
                    ' These labels are skipped because PressKey never maps them: shift keys change
                    ' state, Currency is replaced, and mode names switch layouts.
                    If Not (UIModel.IsShiftKey(k) OrElse label = "Currency" OrElse System.Enum.IsDefined(GetType(KeyboardMode), label)) Then
                        ' Every other label, shifted or not, goes through MapKey just as PressKey
                        ' would send it; an exception here fails the test.
                        KeyMapper.MapKey(label)
                    End If
                Next
            Next
        Next
    End Sub

End Class
