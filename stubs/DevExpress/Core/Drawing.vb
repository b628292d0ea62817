' Stand-in for the DevExpress controls: drawing helpers (GraphicsCache) and the grid navigator's button settings.
Imports System.Drawing

Namespace DevExpress.Utils.Drawing

    ''' <summary>Drawing surface handed to custom-draw events; draws straight on the Graphics.</summary>
    Public Class GraphicsCache
        Implements IDisposable

        Public ReadOnly Property Graphics As Graphics

        Public Sub New(graphics As Graphics)
            Me.Graphics = graphics
        End Sub

        Public Sub New(e As PaintEventArgs)
            Me.New(e.Graphics)
        End Sub

        Public Sub DrawImage(image As Image, x As Integer, y As Integer, width As Integer, height As Integer)
            If image IsNot Nothing Then Graphics.DrawImage(image, x, y, width, height)
        End Sub

        Public Sub DrawImage(image As Image, bounds As Rectangle)
            If image IsNot Nothing Then Graphics.DrawImage(image, bounds)
        End Sub

        Public Sub DrawImage(image As Image, location As Point)
            If image IsNot Nothing Then Graphics.DrawImage(image, location)
        End Sub

        Public Sub DrawString(text As String, font As Font, brush As Brush, bounds As Rectangle)
            Graphics.DrawString(text, font, brush, bounds)
        End Sub

        Public Sub DrawString(text As String, font As Font, brush As Brush, bounds As Rectangle, format As StringFormat)
            Graphics.DrawString(text, font, brush, bounds, format)
        End Sub

        Public Sub FillRectangle(brush As Brush, bounds As Rectangle)
            Graphics.FillRectangle(brush, bounds)
        End Sub

        Public Sub FillRectangle(color As Color, bounds As Rectangle)
            Using b As New SolidBrush(color)
                Graphics.FillRectangle(b, bounds)
            End Using
        End Sub

        Public Sub DrawRectangle(pen As Pen, bounds As Rectangle)
            Graphics.DrawRectangle(pen, bounds)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Class NavigatorButton
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Hint As String = ""
    End Class

    ''' <summary>Buttons of a data navigator (settings only).</summary>
    Public Class ControlNavigatorButtons
        Public ReadOnly Property First As New NavigatorButton
        Public ReadOnly Property [Next] As New NavigatorButton
        Public ReadOnly Property Last As New NavigatorButton
        Public ReadOnly Property Append As New NavigatorButton
        Public ReadOnly Property Remove As New NavigatorButton
        Public ReadOnly Property Edit As New NavigatorButton
        Public ReadOnly Property EndEdit As New NavigatorButton
        Public ReadOnly Property CancelEdit As New NavigatorButton
    End Class

End Namespace
