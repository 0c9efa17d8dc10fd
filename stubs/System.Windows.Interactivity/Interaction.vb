' STAND-IN for the Blend behaviors assembly (System.Windows.Interactivity), which is not served:
' just enough for XAML to attach behaviors to an element through Interaction.Behaviors.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.microsoft.com/expression/2010/interactivity", "System.Windows.Interactivity")>

''' <summary>
''' A piece of behavior attached to one element.
''' </summary>
Public MustInherit Class Behavior
    Inherits DependencyObject

    Public ReadOnly Property AssociatedObject As DependencyObject

    Friend Sub Attach(ByVal element As DependencyObject)
        _AssociatedObject = element
        OnAttached()
    End Sub

    Friend Sub Detach()
        OnDetaching()
        _AssociatedObject = Nothing
    End Sub

    Protected Overridable Sub OnAttached()
    End Sub

    Protected Overridable Sub OnDetaching()
    End Sub
End Class

Public MustInherit Class Behavior(Of T As DependencyObject)
    Inherits Behavior

    Public Shadows ReadOnly Property AssociatedObject As T
        Get
            Return CType(MyBase.AssociatedObject, T)
        End Get
    End Property
End Class

''' <summary>
''' The behaviors of one element; each is attached when added and detached when removed.
''' </summary>
Public Class BehaviorCollection
    Inherits Collection(Of Behavior)

    Private ReadOnly _owner As DependencyObject

    Friend Sub New(ByVal owner As DependencyObject)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Behavior)
        MyBase.InsertItem(index, item)
        item.Attach(_owner)
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Me(index).Detach()
        MyBase.RemoveItem(index)
    End Sub
End Class

Public NotInheritable Class Interaction
    Private Sub New()
    End Sub

    ' Registered under another name, so that XAML always goes through GetBehaviors.
    Private Shared ReadOnly BehaviorsProperty As DependencyProperty = DependencyProperty.RegisterAttached("ShadowBehaviors", GetType(BehaviorCollection), GetType(Interaction))

    Public Shared Function GetBehaviors(ByVal element As DependencyObject) As BehaviorCollection
        Dim behaviors = CType(element.GetValue(BehaviorsProperty), BehaviorCollection)
        If behaviors Is Nothing Then
            behaviors = New BehaviorCollection(element)
            element.SetValue(BehaviorsProperty, behaviors)
        End If
        Return behaviors
    End Function
End Class
