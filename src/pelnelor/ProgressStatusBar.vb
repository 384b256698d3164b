Option Explicit On

Imports System.ComponentModel

''' <summary>
''' Panels of type ProgressPanel are painted here as a filled bar. Any other panel, and a
''' ProgressPanel at or below Minimum, falls back to the base drawing.
''' </summary>
Public Class ProgressStatusBar : Inherits StatusBar
    ''' <summary>
    ''' 146 OnDrawItem
    ''' 146    Access type:         Protected
    ''' 146    Description:	        This method draws the progress part of the progress status bar
    ''' 146                          panel.
    ''' 146    Private Variables:   none
    ''' 146    Returns:             Nothing
    ''' 146    Parameters:          e As StatusBarDrawItemEventArgs - The status bar item to be
    ''' 146                                                            drawn.
    ''' 
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnDrawItem(
            ByVal e As System.Windows.Forms.StatusBarDrawItemEventArgs)
        If TypeOf e.Panel Is ProgressPanel Then
            Dim panel As ProgressPanel = CType(e.Panel, ProgressPanel)
            If panel.Value > panel.Minimum Then
                ' Value is taken as a percentage of the panel width. For example, Value 50 on
                ' a 200-pixel panel gives 100 pixels.
                Dim progress As Integer = CType(panel.Value / 100 * e.Bounds.Width, Integer)
                Dim rect As New Rectangle
                ' The bar is inset by a tenth of the height on every side. For example, a
                ' 20-pixel height gives a 2-pixel margin, a 16-pixel bar and width progress -
                ' 4.
                rect.X = e.Bounds.Left + 0.1 * e.Bounds.Height
                rect.Y = e.Bounds.Top + 0.1 * e.Bounds.Height
                rect.Height = 0.8 * e.Bounds.Height
                rect.Width = progress - 0.2 * e.Bounds.Height
                Dim sb As New SolidBrush(panel.ForeColor)
                e.Graphics.FillRectangle(sb, rect)
                sb.Dispose()
            Else
                MyBase.OnDrawItem(e)
            End If
        Else
            MyBase.OnDrawItem(e)
        End If
    End Sub
    ''' <summary>
    ''' 175 UpdateValue
    ''' 175    Access type:         Public
    ''' 175    Description:	        This method updates the current value of the progress
    ''' 175                          status bar panel.
    ''' 175    Private Variables:   none
    ''' 175    Returns:             Nothing
    ''' 175    Parameters:          ProgressPanel - The panel that needs its value updated.
    ''' 175                         NewValue - The new value of the progress status bar panel.
    ''' 
    ''' </summary>
    ''' <param name="ProgressPanel"></param>
    ''' <param name="NewValue"></param>
    ''' <remarks></remarks>
    Public Sub UpdateValue(ByVal ProgressPanel As ProgressPanel, ByVal NewValue As Integer)
        ProgressPanel.Value = NewValue
    End Sub

    Public Sub New()
        MyBase.New()
        ' Panels, and so this owner drawing, appear only while ShowPanels is True.
        Me.ShowPanels = True
    End Sub
End Class
