''' <summary>
''' Panel that paints through an off-screen buffer and fully redraws whenever resized.
''' </summary>
Public Class DoubleBufferPanel
	Inherits Panel

	Public Sub New()
		' Painting all in WM_PAINT skips separate background erasing, reducing flicker.
		SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer, True)
	End Sub
End Class
