' Holds the state of one drag: the input element being moved, an X/Y position and a flag for
' whether a drag is in progress. The class only stores these values for callers to set and read,
' and X starts at zero like Y.
Imports System.Windows

Namespace Behaviors
    Public Class DragabbleElement
        Private m_isDragging As Boolean = False
        Private m_inputElement As IInputElement = Nothing


        Private m_x As Double
        Private m_y As Double = 0.0

        Public Property InputElement() As IInputElement
            Get
                Return m_inputElement
            End Get
            Set(ByVal value As IInputElement)
                m_inputElement = value
                ' Assigning any element, even the same one again, ends a drag in progress so it
                ' never carries over.
                m_isDragging = False
            End Set
        End Property

        Public Property X() As Double
            Get
                Return m_x
            End Get
            Set(ByVal value As Double)
                m_x = value
            End Set
        End Property

        Public Property Y() As Double
            Get
                Return m_y
            End Get
            Set(ByVal value As Double)
                m_y = value
            End Set
        End Property

        Public Property IsDragging() As Boolean
            Get
                Return m_isDragging
            End Get
            Set(ByVal value As Boolean)
                m_isDragging = value
            End Set
        End Property


    End Class

End Namespace
