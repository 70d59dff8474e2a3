''' <summary>
''' Contract exposing a settable WPF UIElement as the target.
''' </summary>
Public Interface IExtender
    Property Target() As System.Windows.UIElement
End Interface
