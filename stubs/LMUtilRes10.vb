' Stand-in for the host editor's utility library: bitmaps, masks, file helpers and two small controls.
Imports System.IO

Namespace LMUtilRes10

    Public Class CBmp

        Private m_bmp As Bitmap

        Sub New()
        End Sub

        Sub New(ByVal filename As String)
            m_bmp = LoadBitmap(filename)
        End Sub

        Sub New(ByVal w As Integer, ByVal h As Integer, ByVal format As Imaging.PixelFormat)
            m_bmp = New Bitmap(w, h, format)
        End Sub

        ' Reads the file through a stream and copies it, so the file is not kept open.
        ' Nothing when the name is empty, a web address, missing or not a readable picture.
        Private Shared Function LoadBitmap(ByVal filename As String) As Bitmap
            If filename = "" OrElse filename.StartsWith("http:", StringComparison.OrdinalIgnoreCase) OrElse filename.StartsWith("https:", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Try
                Using fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using img As Image = Image.FromStream(fs)
                        Return New Bitmap(img)
                    End Using
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        Public Function Active() As Boolean
            Return m_bmp IsNot Nothing
        End Function

        Public ReadOnly Property Width() As Integer
            Get
                Return If(m_bmp Is Nothing, 0, m_bmp.Width)
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return If(m_bmp Is Nothing, 0, m_bmp.Height)
            End Get
        End Property

        Public Sub Draw(ByVal graf As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
            If m_bmp IsNot Nothing Then graf.DrawImage(m_bmp, x, y, w, h)
        End Sub

        Public Function GetGraphics() As Graphics
            Return Graphics.FromImage(m_bmp)
        End Function

        Public Function GetCopyBitmap() As Bitmap
            If m_bmp Is Nothing Then Return Nothing
            Return New Bitmap(m_bmp)
        End Function

        Public Sub BitmapResize(ByVal w As Integer, ByVal h As Integer)
            If m_bmp Is Nothing OrElse w <= 0 OrElse h <= 0 Then Exit Sub
            Dim resized As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(resized)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(m_bmp, 0, 0, w, h)
            End Using
            m_bmp = resized
        End Sub

        Public Sub Clear()
            m_bmp = Nothing
        End Sub

        Public Sub Dispose()
            If m_bmp IsNot Nothing Then m_bmp.Dispose()
        End Sub

        ' A w x h picture: the source scaled to the size, then for each mask the shape of its
        ' picture (pixels neither transparent nor white) painted in the mask colour at its alpha.
        Public Sub ApplyMaskColor(ByVal w As Integer, ByVal h As Integer, ByVal masks() As CMask, ByVal srcfilename As String)
            If w <= 0 OrElse h <= 0 Then Exit Sub
            Dim result As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
            Using g As Graphics = Graphics.FromImage(result)
                Dim src As Bitmap = LoadBitmap(srcfilename)
                If src IsNot Nothing Then g.DrawImage(src, 0, 0, w, h) : src.Dispose()
                If masks IsNot Nothing Then
                    For Each m As CMask In masks
                        Dim pic As Bitmap = LoadBitmap(m.filename)
                        If pic Is Nothing Then Continue For
                        Dim shape As New Bitmap(pic, w, h)
                        Dim a As Integer = CInt(Math.Max(0, Math.Min(1, m.maskcolor.transparence)) * 255)
                        Dim paint As Color = Color.FromArgb(a, m.maskcolor.r, m.maskcolor.g, m.maskcolor.b)
                        Dim layer As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
                        For py As Integer = 0 To h - 1
                            For px As Integer = 0 To w - 1
                                Dim p As Color = shape.GetPixel(px, py)
                                If p.A > 0 AndAlso Not (p.R = 255 AndAlso p.G = 255 AndAlso p.B = 255) Then layer.SetPixel(px, py, paint)
                            Next
                        Next
                        g.DrawImage(layer, 0, 0, w, h)
                        layer.Dispose() : shape.Dispose() : pic.Dispose()
                    Next
                End If
            End Using
            m_bmp = result
        End Sub

    End Class

    Public Class maskcolor
        Public name As String = ""
        Public r, g, b As Integer
        Public transparence As Double
    End Class

    Public Class CMask
        Public filename As String = ""
        Public maskcolor As New maskcolor
    End Class

    Public Class VBHelpers
        ' True when both files hold the same bytes.
        Public Function CompareBinary(ByVal a As String, ByVal b As String) As Boolean
            Try
                Dim x() As Byte = File.ReadAllBytes(a)
                Dim y() As Byte = File.ReadAllBytes(b)
                If x.Length <> y.Length Then Return False
                For i As Integer = 0 To x.Length - 1
                    If x(i) <> y(i) Then Return False
                Next
                Return True
            Catch
                Return False
            End Try
        End Function
    End Class

    Public Class ClassOpenFile

        ' When set, the next GetImageFile returns it instead of showing the dialog.
        Public Shared Answer As String

        ' The chosen picture's path, or "" when cancelled.
        Public Shared Function GetImageFile(ByVal owner As IWin32Window, ByVal current As String, ByVal fromDisk As Boolean) As String
            If Answer IsNot Nothing Then
                Dim a As String = Answer
                Answer = Nothing
                Return a
            End If
            Using dlg As New OpenFileDialog()
                dlg.Filter = "Images|*.png;*.jpg;*.jpeg;*.gif;*.bmp;*.tif;*.tiff;*.ico|All files|*.*"
                If Not fromDisk Then
                    Dim libDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "library")
                    Directory.CreateDirectory(libDir)
                    dlg.InitialDirectory = libDir
                ElseIf Directory.Exists(current) Then
                    dlg.InitialDirectory = current
                ElseIf File.Exists(current) Then
                    dlg.InitialDirectory = Path.GetDirectoryName(current)
                    dlg.FileName = Path.GetFileName(current)
                End If
                If dlg.ShowDialog(owner) = DialogResult.OK Then Return dlg.FileName
            End Using
            Return ""
        End Function

    End Class

    Public Class LMPathBox
        Inherits TextBox
    End Class

    ' A label drawn as a thin horizontal line.
    Public Class LMShadowLine
        Inherits Label
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, Height \ 2, Width, Height \ 2)
        End Sub
    End Class

End Namespace
