' Exposes a keyboard control with a bindable CustomImage dependency property, an Extender that is
' pointed back at this control when assigned, and Clicked and DoubleClicked events raised through
' overridable methods.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media

Partial Public Class KeyboardControl



    ''' <summary>
    ''' Registered with empty metadata, so CustomImage is Nothing until it is set or bound.
    ''' </summary>
    Public Shared ReadOnly CustomImageProperty As DependencyProperty = _
            DependencyProperty.Register("CustomImage", _
                                        GetType(ImageSource), _
                                        GetType(Osk.KeyboardControl), New PropertyMetadata())

    Public Sub New()
        InitializeComponent()
    End Sub

    Private mExtender As IExtender

    Public Property Extender() As IExtender
        Get
            Return mExtender
        End Get
        Set(ByVal value As IExtender)
            mExtender = value
            ' Assigning hands this control to the extender as its Target; a Nothing value is
            ' stored first and then throws a NullReferenceException here.
            mExtender.Target = Me
        End Set
    End Property


    Public Property CustomImage() As ImageSource
        Get
            Return CType(GetValue(CustomImageProperty), ImageSource)
        End Get
        Set(ByVal value As ImageSource)
            SetValue(CustomImageProperty, value)
        End Set
    End Property

    Public Event Clicked As EventHandler

    Protected Overridable Sub RaiseClicked()
        RaiseEvent Clicked(Me, EventArgs.Empty)
    End Sub


    Public Event DoubleClicked As EventHandler


    Protected Overridable Sub RaiseDoubleClicked()
        RaiseEvent DoubleClicked(Me, EventArgs.Empty)
    End Sub

End Class
