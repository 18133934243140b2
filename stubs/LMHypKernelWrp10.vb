' Stand-in for the host editor's kernel wrapper: the kernel, the element wrapper and its link branch.
Imports System.IO

Namespace LMHypKernelWrp10

    Public Class CONSTLM
        Public Enum EN_BOOLEAN
            LM_FALSE = 0
            LM_TRUE = -1
        End Enum
    End Class

    Public Class CLMKernel

        Public ProjectFolder As String
        Public WebPath As String
        Public PageFilename As String = ""
        Public PageVersion As String = "9.0.0.24"
        Public LMScript As String = ""
        Public UndoCount As Integer
        Public MissingFiles As New List(Of String)

        ' Raised by every change notice; the host window repaints on it.
        Public Event Changed()

        Public Shared Palette As New Dictionary(Of String, Color) From {
            {"GlobalColor1", Color.FromArgb(255, 0, 102, 204)},
            {"GlobalColor2", Color.FromArgb(255, 204, 51, 51)},
            {"GlobalColor3", Color.FromArgb(255, 51, 153, 51)},
            {"GlobalColor4", Color.FromArgb(255, 255, 204, 0)}}

        Private m_mobile As Boolean
        ' Export path -> source file, from GetExportName, for CopyExportedFiles.
        Private m_exports As New Dictionary(Of String, String)
        ' The page body, parent of the elements that have no other parent.
        Friend Body As CLMObject

        Sub New(ByVal mobile As Boolean, ByVal projectFolder As String)
            m_mobile = mobile
            Me.ProjectFolder = projectFolder
            WebPath = Path.Combine(projectFolder, "web")
            Body = New CLMObject(Me, "body", "", Nothing)
            If mobile Then
                Body.w = 320 : Body.h = 480
            Else
                Body.w = 980 : Body.h = 800
            End If
        End Sub

        Public Function isjQueryMobileVersion() As Boolean
            Return m_mobile
        End Function

        Private Shared Function IsWeb(ByVal s As String) As Boolean
            Return s.StartsWith("http:", StringComparison.OrdinalIgnoreCase) OrElse s.StartsWith("https:", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function IsAbsolute(ByVal s As String) As Boolean
            Return Path.IsPathRooted(s) OrElse (s.Length > 1 AndAlso s(1) = ":"c)
        End Function

        ' True when the absolute path s lies inside folder.
        Private Shared Function IsUnder(ByVal s As String, ByVal folder As String) As Boolean
            If s = "" OrElse folder = "" OrElse Not IsAbsolute(s) Then Return False
            Dim f As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(s).StartsWith(f, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function FileToAbsolutePath(ByVal s As String) As String
            If s = "" OrElse IsWeb(s) OrElse IsAbsolute(s) Then Return s
            Return Path.GetFullPath(Path.Combine(ProjectFolder, s))
        End Function

        Public Function FileToRelatifPath(ByVal s As String) As String
            If Not IsUnder(s, ProjectFolder) Then Return s
            Dim f As String = Path.GetFullPath(ProjectFolder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
            Return Path.GetFullPath(s).Substring(f.Length + 1).Replace("\"c, "/"c)
        End Function

        Public Sub CheckFile(ByVal filename As String, ByVal a As Integer, ByVal b As Integer, ByVal page As String, ByVal objname As String, ByVal message As String)
            If filename = "" OrElse IsWeb(filename) OrElse File.Exists(filename) Then Exit Sub
            MissingFiles.Add(filename)
        End Sub

        Public Function GetCurrentPageFilename() As String
            Return PageFilename
        End Function

        Public Function GetCurPageVersion() As Double
            Return VersionStringToDouble(PageVersion)
        End Function

        ' "a.b.c.d" as a*1e9 + b*1e6 + c*1e3 + d, so versions compare as numbers.
        Public Function VersionStringToDouble(ByVal s As String) As Double
            Dim parts() As String = s.Split("."c)
            Dim v As Double = 0
            For i As Integer = 0 To 3
                v = v * 1000
                If i < parts.Length Then v += Val(parts(i))
            Next
            Return v
        End Function

        ' Resolves a palette name or a literal "ARGB:AARRGGBB"; anything else is opaque black.
        Public Sub FindColorInPalette(ByVal name As String, ByRef alpha As Double, ByRef r As Integer, ByRef g As Integer, ByRef b As Integer, ByRef alpha_i As Integer, ByVal flag As Integer)
            Dim c As Color = Color.Black
            Dim argb As Integer
            If name Is Nothing Then name = ""
            If name.StartsWith("ARGB:", StringComparison.OrdinalIgnoreCase) AndAlso
               Integer.TryParse(name.Substring(5), Globalization.NumberStyles.HexNumber, Nothing, argb) Then
                c = Color.FromArgb(argb)
            ElseIf Palette.ContainsKey(name) Then
                c = Palette(name)
            End If
            alpha_i = c.A
            alpha = c.A / 255
            r = c.R
            g = c.G
            b = c.B
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal b As Boolean)
            UndoCount += 1
        End Sub

        Public Sub ReflectPropertyChange(ByVal name As String)
            RaiseEvent Changed()
        End Sub

        Public Sub ReflectSizeChange(ByVal name As String)
            RaiseEvent Changed()
        End Sub

        Public Sub PlaceFloatingBoxs()
            RaiseEvent Changed()
        End Sub

        Public Sub GetDefaultPosition(ByRef x As Integer, ByRef y As Integer, ByRef w As Integer, ByRef h As Integer)
            x = 10
            y = 10
            If w = 0 Then w = 100
            If h = 0 Then h = 100
        End Sub

        ' Copies a local file from outside the project into ProjectFolder\folder, keeping its name,
        ' and points filename at the copy.
        Public Sub ImportFileToProject(ByRef filename As String, ByVal folder As String)
            If filename = "" OrElse IsWeb(filename) OrElse Not File.Exists(filename) OrElse IsUnder(filename, ProjectFolder) Then Exit Sub
            Dim dir As String = Path.Combine(ProjectFolder, folder)
            Dim copy As String = Path.Combine(dir, Path.GetFileName(filename))
            Directory.CreateDirectory(dir)
            File.Copy(filename, copy, True)
            filename = copy
        End Sub

        ' 1: web address (newpath = filename); 0: already under WebPath (newpath = filename);
        ' 2: local file to copy to newpath = WebPath\images\<name>.
        Public Function GetExportName(ByVal filename As String, ByRef newpath As String) As Integer
            If IsWeb(filename) Then
                newpath = filename
                Return 1
            End If
            If IsUnder(filename, WebPath) Then
                newpath = filename
                Return 0
            End If
            newpath = Path.Combine(Path.Combine(WebPath, "images"), Path.GetFileName(filename))
            m_exports(newpath) = filename
            Return 2
        End Function

        ' Copies the files GetExportName named for export, when the copy is missing or older.
        Public Sub CopyExportedFiles()
            For Each kv In m_exports
                If Not File.Exists(kv.Value) Then Continue For
                If File.Exists(kv.Key) AndAlso File.GetLastWriteTimeUtc(kv.Key) >= File.GetLastWriteTimeUtc(kv.Value) Then Continue For
                Directory.CreateDirectory(Path.GetDirectoryName(kv.Key))
                File.Copy(kv.Value, kv.Key, True)
            Next
            m_exports.Clear()
        End Sub

    End Class

    Public Class CLMObject

        Public objectname As String
        Public dllname As String
        Public x, y, w, h As Integer
        Public floating, IsChildsAlign, IsFullWidth, ChildCount As Integer
        Public margin_top, margin_bottom, margin_left, margin_right As Integer
        Public padding_top, padding_bottom, padding_left, padding_right As Integer
        Public IsCanBeParent As Boolean
        Public NeedContentAlignmentToolbar As CONSTLM.EN_BOOLEAN
        Public NeedPaddingToolbar As CONSTLM.EN_BOOLEAN
        Public Link As New CLMBranch

        Private m_kernel As CLMKernel
        Private m_parent As CLMObject

        Sub New(ByVal kernel As CLMKernel, ByVal name As String, ByVal dllname As String, ByVal parent As CLMObject)
            m_kernel = kernel
            objectname = name
            Me.dllname = dllname
            m_parent = parent
        End Sub

        Public Sub GetKernel(ByRef k As CLMKernel)
            k = m_kernel
        End Sub

        Public Function GetParentObject() As CLMObject
            If m_parent IsNot Nothing Then Return m_parent
            Return m_kernel.Body
        End Function

        Public Sub GetPadding(ByRef top As Integer, ByRef right As Integer, ByRef bottom As Integer, ByRef left As Integer)
            top = padding_top
            right = padding_right
            bottom = padding_bottom
            left = padding_left
        End Sub

        ' The element's rectangle grown by its margins, plus the given deltas.
        Public Sub CalculElementToFullSize(ByVal dx As Integer, ByVal dy As Integer, ByVal dw As Integer, ByVal dh As Integer, ByRef x As Integer, ByRef y As Integer, ByRef w As Integer, ByRef h As Integer)
            x = Me.x - margin_left + dx
            y = Me.y - margin_top + dy
            w = Me.w + margin_left + margin_right + dw
            h = Me.h + margin_top + margin_bottom + dh
        End Sub

        ' The inverse: a full rectangle with the margins taken off.
        Public Sub CalculFullSizeToElement(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef w2 As Integer, ByRef h2 As Integer)
            x2 = x + margin_left
            y2 = y + margin_top
            w2 = w - margin_left - margin_right
            h2 = h - margin_top - margin_bottom
        End Sub

        Public Sub GetEventsName(ByRef names() As String)
            names = New String() {"OnClick", "OnMouseOver", "OnMouseOut"}
        End Sub

        Public Sub GetEventsDescription(ByRef descr() As String)
            descr = New String() {"When the element is clicked", "When the mouse enters the element", "When the mouse leaves the element"}
        End Sub

        Public Sub GetBranch(ByVal index As Integer, ByRef b As CLMBranch)
            If index = 0 Then b = Link Else b = Nothing
        End Sub

    End Class

    Public Class CLMBranch

        Public LinkTo As String = ""
        Public jQEffect As String = "slide"

        Public Function IsBranchingSomewhere() As Boolean
            Return LinkTo <> ""
        End Function

        Public Function GetLinkToForjQuery() As String
            Return LinkTo
        End Function

    End Class

End Namespace
