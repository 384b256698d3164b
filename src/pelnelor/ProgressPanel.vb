Option Explicit On

''' <summary>
''' A status bar panel that ProgressStatusBar paints as a bar filled to Value percent in
''' ForeColor. At or below Minimum it shows as a plain panel.
''' </summary>
Public Class ProgressPanel : Inherits StatusBarPanel
    Private m_Value As Integer
    Private m_Minimum As Integer
    Private m_ForeColor As Color = SystemColors.Highlight

    Public Sub New()
        MyBase.New()
        Me.Style = StatusBarPanelStyle.OwnerDraw
    End Sub

    Public Property Value() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal NewValue As Integer)
            m_Value = NewValue
            If Me.Parent IsNot Nothing Then Me.Parent.Invalidate()
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return m_Minimum
        End Get
        Set(ByVal NewValue As Integer)
            m_Minimum = NewValue
        End Set
    End Property

    Public Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal NewValue As Color)
            m_ForeColor = NewValue
        End Set
    End Property
End Class
