' Grid text column that paints its cells on one configurable background colour, light green unless
' NewColor is set, and leaves the rest of the drawing to the base column.
Imports System.Windows.Forms
Imports System.Drawing

Public Class dgcolfarbe
    Inherits DataGridTextBoxColumn
    Dim m_Color As Color = Color.LightGreen
    Property NewColor() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal Value As Color)
            m_Color = Value
        End Set
    End Property
    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        ' The caller's brush is replaced, not disposed. A new brush is made for each paint call
        ' and freed in Finally, even if the base paint throws.
        backBrush = New SolidBrush(m_Color)
        Try
            MyBase.Paint(g, bounds, source, rowNum, backBrush, foreBrush, alignToRight)
        Finally
            backBrush.Dispose()
        End Try
    End Sub
End Class
