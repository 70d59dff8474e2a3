' Base class for extenders that attach behaviour to one UIElement. Subclasses override the bind
' and unbind hooks, and the Target setter calls them in order.
Imports System.Windows

Public MustInherit Class ExtenderBase
    Implements IExtender

    Protected mTarget As UIElement

    Public Property Target() As UIElement Implements IExtender.Target
        Get
            Return mTarget
        End Get
        Set(ByVal value As UIElement)

            ' The old target is unbound before the field changes, so a subclass releases it while
            ' it is still reachable. Assigning the same element again unbinds and rebinds it.
            ' Assigning Nothing only unbinds.
            If mTarget IsNot Nothing Then
                OnUnbindTarget(mTarget)
            End If

            mTarget = value

            If mTarget IsNot Nothing Then
                OnBindTarget(mTarget)
            End If
        End Set
    End Property

    Protected Overridable Sub OnBindTarget(ByVal target As UIElement)

    End Sub

    Protected Overridable Sub OnUnbindTarget(ByVal target As UIElement)

    End Sub

End Class
