''' <summary>
''' ScreenOrientation has two layouts; DisplayOrientation pins explicit integer codes for four
''' rotations.
''' </summary>
Public Enum ScreenOrientation
    Landscape
    Portrait
End Enum

Public Enum DisplayOrientation As Integer
    Landscape = 0
    Portrait = 3
    LandscapeFlipped = 2
    PortraitFlipped = 1
End Enum
