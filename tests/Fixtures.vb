Imports LMHypKernelWrp10
Imports LMImg

' TabImage finds the host window as the first open form, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Builds elements, pictures and pages the way the host stand-in does.</summary>
Public Module Fixtures
    Public Function NewFolder() As String
        Dim d As String = IO.Path.Combine(IO.Path.GetTempPath(), "lmimg-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>A w x h picture in one colour; the file's extension picks its format.</summary>
    Public Function Picture(ByVal folder As String, ByVal name As String, ByVal w As Integer, ByVal h As Integer) As String
        Dim path As String = IO.Path.Combine(folder, name)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        Using b As New Bitmap(w, h)
            Using g As Graphics = Graphics.FromImage(b)
                g.Clear(Color.Red)
            End Using
            Dim format As Imaging.ImageFormat = Imaging.ImageFormat.Png
            If name.EndsWith(".jpg") Then format = Imaging.ImageFormat.Jpeg
            If name.EndsWith(".gif") Then format = Imaging.ImageFormat.Gif
            If name.EndsWith(".bmp") Then format = Imaging.ImageFormat.Bmp
            b.Save(path, format)
        End Using
        Return path
    End Function

    ''' <summary>An element as the host creates it: wrapper, OBJImg, Init, default size.</summary>
    Public Function NewImage(ByVal mobile As Boolean, Optional ByVal folder As String = Nothing, Optional ByVal parent As CLMObject = Nothing) As OBJImg
        Dim img As New OBJImg
        img.Init(New CLMObject(New CLMKernel(mobile, If(folder, NewFolder())), "Img1", "LMIMG.DLL", parent))
        img.GetDefaultWH(img.m_objectwrp.w, img.m_objectwrp.h)
        Return img
    End Function

    Public Function Kernel(ByVal img As OBJImg) As CLMKernel
        Dim k As CLMKernel = Nothing
        img.m_objectwrp.GetKernel(k)
        Return k
    End Function

    ''' <summary>The lines that write puts through a page file.</summary>
    Public Function Written(ByVal write As Action(Of KernFileIO.KernFileIO)) As String()
        Dim path As String = IO.Path.GetTempFileName()
        Dim fio As New KernFileIO.KernFileIO(path, True)
        write(fio)
        fio.Close()
        Return IO.File.ReadAllLines(path)
    End Function

    ''' <summary>Loads the lines as a page of the given version.</summary>
    Public Function LoadLines(ByVal img As OBJImg, ByVal version As String, ByVal ParamArray lines() As String) As Boolean
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, lines)
        Kernel(img).PageVersion = version
        Dim fio As New KernFileIO.KernFileIO(path, False)
        LoadLines = img.Load(fio)
        fio.Close()
    End Function

    Public Function Drawn(ByVal img As OBJImg, ByVal w As Integer, ByVal h As Integer) As Bitmap
        Drawn = New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(Drawn)
            g.Clear(Color.White)
            img.Draw(g, 0, 0, w, h)
        End Using
    End Function

    Public Function IsRed(ByVal c As Color) As Boolean
        Return c.R > 200 And c.G < 60 And c.B < 60
    End Function

    Public Function IsWhite(ByVal c As Color) As Boolean
        Return c.R > 240 And c.G > 240 And c.B > 240
    End Function
End Module
