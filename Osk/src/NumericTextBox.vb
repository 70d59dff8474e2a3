Imports System.Windows.Controls
Imports System.Windows.Input

Public Class NumericTextBox
    Inherits TextBox

#Region "Properties"

    Private mMinValue As Integer = 0
    Public Property MinValue() As Integer
        Get
            Return mMinValue
        End Get
        Set(ByVal value As Integer)
            mMinValue = value
        End Set
    End Property

    Private mMaxValue As Integer = 1000
    Public Property MaxValue() As Integer
        Get
            Return mMaxValue
        End Get
        Set(ByVal value As Integer)
            mMaxValue = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Handles all text changes within the textbox.
    ''' </summary>
    ''' <param name="e">An instance of the <see cref="TextChangedEventArgs"/>.</param>
    ''' <remarks>
    ''' There are many ways to imeplement text validation within 
    ''' wpf: PreviewTextChanged, PreviewTextInput, etc. In this instance
    ''' I chose to override the OnTextChanged method.
    ''' </remarks>
    Protected Overrides Sub OnTextChanged(ByVal e As TextChangedEventArgs)
        ' An empty box counts as 0, which is then clamped, so clearing the box with MinValue 5
        ' puts "5" back.
        Dim lastValue As Double = If(String.IsNullOrEmpty(Text), 0, Text)

        ' Max is applied before Min, so if MinValue exceeds MaxValue the result is always
        ' MinValue. With the defaults, typing 1234 gives 1000.
        lastValue = If(lastValue > MaxValue, MaxValue, lastValue)
        lastValue = If(lastValue < MinValue, MinValue, lastValue)

        ' Writing Text back can re-enter this handler. A clamped value maps to itself, so the
        ' second pass changes nothing.
        Text = lastValue
        MyBase.OnTextChanged(e)
    End Sub

    ''' <summary>
    ''' Overrides the OnPreviewTextInput method and disallows
    ''' all non-numeric input into the NumericTextBox.
    ''' </summary>
    ''' <param name="e">An instance of the <see cref="TextCompositionEventArgs"/>.</param>
    Protected Overrides Sub OnPreviewTextInput(ByVal e As TextCompositionEventArgs)
        ' Marking the event handled drops the whole composition if any character is not numeric.
        ' Empty input is allowed through.
        e.Handled = Not AreAllValidNumericChars(e.Text)
        MyBase.OnPreviewTextInput(e)
    End Sub

    ''' <summary>
    ''' Determines if a character input is numeric.
    ''' </summary>
    ''' <param name="str">The input string.</param>
    ''' <returns>A boolean indicating if the input is numeric.</returns>
    Private Function AreAllValidNumericChars(ByVal str As String) As Boolean
        For Each c As Char In str
            If Not Char.IsNumber(c) Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region

End Class
