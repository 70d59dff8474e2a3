''' <summary>
''' Currency choices, saved and parsed by name in Settings, which defaults to Pound.
''' </summary>
Public Enum CurrencyChar
    Pound
    Euro
    Dollar
    Yen
End Enum
