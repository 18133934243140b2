' Stand-in for the host editor's COM utility library, and for the box plug-in's rounded rectangle.
Imports System.IO

Namespace LMUtilCOM10

    Public Class CLMUtilClass
        ' 4: UNC share; 2: web address; 1: existing local rooted path; 0: anything else.
        Public Function GetFileLocation(ByVal path As String) As Integer
            If path = "" Then Return 0
            If path.StartsWith("\\") OrElse path.StartsWith("//") Then Return 4
            If path.StartsWith("http:", StringComparison.OrdinalIgnoreCase) OrElse path.StartsWith("https:", StringComparison.OrdinalIgnoreCase) Then Return 2
            If IO.Path.IsPathRooted(path) AndAlso (File.Exists(path) OrElse Directory.Exists(path)) Then Return 1
            Return 0
        End Function
    End Class

End Namespace

Namespace LMBox

    Public Class OBJBox
        ' Four corner arcs joined into one closed figure; no radius gives a plain rectangle.
        Public Sub AddRoundRect(ByVal gp As Drawing2D.GraphicsPath, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double, ByVal radius As Double)
            Dim d As Single = CSng(Math.Min(radius * 2, Math.Min(w, h)))
            If radius <= 0 OrElse d <= 0 Then
                gp.AddRectangle(New RectangleF(CSng(x), CSng(y), CSng(w), CSng(h)))
                Exit Sub
            End If
            Dim l As Single = CSng(x), t As Single = CSng(y)
            Dim r As Single = CSng(x + w) - d, b As Single = CSng(y + h) - d
            gp.StartFigure()
            gp.AddArc(l, t, d, d, 180, 90)
            gp.AddArc(r, t, d, d, 270, 90)
            gp.AddArc(r, b, d, d, 0, 90)
            gp.AddArc(l, b, d, d, 90, 90)
            gp.CloseFigure()
        End Sub
    End Class

End Namespace
