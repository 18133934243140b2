' Stand-in for the host editor's main window: a canvas that the element draws on, the element's
' tabs, and the host's Save and Export actions writing plain files.
Imports KernelManageObject
Imports LMHypKernelWrp10
Imports LMWebCreatorKernelRes10

Namespace HostStandIn
    ''' <summary>The host's tab control; TabImage reads TabPosition from it late-bound.</summary>
    Public Class UcElement
        Inherits TabControl
        Public TabImage As New TabPage("Image")
        Public TabPosition As New TabPage("Position")
        Public TabOptions As New TabPage("Options")
        Public TabActions As New TabPage("Actions")
        Public TabRollOver As New TabPage("Roll-over")
        Public TabLink As New TabPage("Link")
        Public TabProperties As New TabPage("Properties")

        Public Sub New()
            TabPages.AddRange({TabImage, TabPosition, TabOptions, TabActions, TabRollOver, TabLink, TabProperties})
        End Sub
    End Class

    ''' <summary>The host's options, actions and roll-over tabs: each shows what Init gave it.</summary>
    Public Class HostTab
        Inherits Label

        Public Sub Init(ByVal obj As CLMObject, ByVal name As String, Optional ByVal a As Boolean = False, Optional ByVal b As Boolean = False, Optional ByVal actions() As String = Nothing, Optional ByVal descr() As String = Nothing)
            Dock = DockStyle.Fill
            Text = obj.objectname & " " & name & vbCrLf & String.Join(vbCrLf, If(actions, {}).Zip(If(descr, {}), Function(x, y) x & ": " & y))
        End Sub
    End Class

    Public Class MainWindow
        Inherits Form

        Public m_kernel As CLMKernel
        Public m_objwrp As CLMObject
        Public m_element As CLMManageObject
        Public m_UcElement As New UcElement
        Public m_pagefile As String
        Private canvas As New PictureBox
        Private dragging As Boolean

        Public Sub New(ByVal mobile As Boolean, ByVal pagefile As String, ByVal bagfile As String)
            Dim w, h, x, y As Integer
            m_pagefile = IO.Path.GetFullPath(pagefile)
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(m_pagefile))
            m_kernel = New CLMKernel(mobile, IO.Path.GetDirectoryName(m_pagefile))
            m_kernel.PageFilename = m_pagefile
            m_objwrp = New CLMObject(m_kernel, "Img1", "LMIMG.DLL", Nothing)
            ' The host loads the plug-in by name from its own folder.
            m_element = Activator.CreateInstance(Reflection.Assembly.Load("LMImg").GetType("LMImg.OBJImg"))
            m_element.Init(m_objwrp)
            If IO.File.Exists(m_pagefile) Then
                LoadPage()
            Else
                m_element.GetDefaultWH(w, h)
                m_kernel.GetDefaultPosition(x, y, w, h)
                m_objwrp.x = x : m_objwrp.y = y : m_objwrp.w = w : m_objwrp.h = h
            End If
            If bagfile <> "" Then m_element.ApplyPropertyBag(IO.File.ReadAllText(bagfile))
            m_element.OnActivated()

            Text = "Host stand-in - " & m_pagefile & If(mobile, " (mobile)", "")
            Size = New Size(1000, 700)
            m_UcElement.Dock = DockStyle.Right
            m_UcElement.Width = 340
            canvas.Dock = DockStyle.Fill
            canvas.BackColor = Color.White
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}
            Dim butSave As New Button With {.Text = "Save"}
            Dim butExport As New Button With {.Text = "Export"}
            AddHandler butSave.Click, Sub() SavePage()
            AddHandler butExport.Click, Sub() ExportPage()
            bar.Controls.AddRange({butSave, butExport})
            Controls.AddRange({canvas, m_UcElement, bar})
            AddHandler canvas.Paint, AddressOf CanvasPaint
            AddHandler canvas.MouseDown, AddressOf CanvasMouseDown
            AddHandler canvas.MouseMove, AddressOf CanvasMouseMove
            AddHandler canvas.MouseUp, Sub() dragging = False
            AddHandler m_kernel.Changed, AddressOf canvas.Invalidate

            m_element.ShowTabElement(m_UcElement.TabImage)
            Dim position As New LMTabPosition With {.Dock = DockStyle.Fill}
            m_UcElement.TabPosition.Controls.Add(position)
            m_element.SetTabPosition(position)
            ShowHostTab(m_UcElement.TabOptions, AddressOf m_element.SetTabOptions)
            ShowHostTab(m_UcElement.TabActions, AddressOf m_element.SetTabActions)
            ShowHostTab(m_UcElement.TabRollOver, AddressOf m_element.SetTabRollOver)
            If m_element.WantLink() <> 0 Then
                Dim link As TextBox = m_element.GetTabLink(New TextBox With {.Dock = DockStyle.Top, .Text = m_objwrp.Link.LinkTo})
                AddHandler link.TextChanged, Sub() m_objwrp.Link.LinkTo = link.Text
                m_UcElement.TabLink.Controls.Add(link)
            End If
            Dim grid As New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = m_element.GetPropertyClass()}
            m_UcElement.TabProperties.Controls.Add(grid)
            ' As a host does after each change, the position tab and the grid show the element anew.
            AddHandler m_kernel.Changed, Sub() m_element.SetTabPosition(position)
            AddHandler m_kernel.Changed, AddressOf grid.Refresh
        End Sub

        Private Sub ShowHostTab(ByVal page As TabPage, ByVal setTab As Action(Of Object))
            Dim tab As New HostTab
            page.Controls.Add(tab)
            setTab(tab)
        End Sub

        Private Sub CanvasPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            m_element.Draw(e.Graphics, m_objwrp.x, m_objwrp.y, m_objwrp.w, m_objwrp.h)
            Using thumb As New Bitmap(64, 48), g As Graphics = Graphics.FromImage(thumb)
                m_element.DrawThumbnail(g, 64, 48)
                e.Graphics.DrawImage(thumb, canvas.Width - 70, 6)
            End Using
        End Sub

        ' Dragging the bottom-right corner resizes the element through its SizeChange.
        Private Sub CanvasMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            dragging = Math.Abs(e.X - m_objwrp.x - m_objwrp.w) < 10 And Math.Abs(e.Y - m_objwrp.y - m_objwrp.h) < 10
            If dragging Then m_kernel.PushUndoModifyObject(m_objwrp, False)
        End Sub

        Private Sub CanvasMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            If Not dragging Then Exit Sub
            Dim x As Integer = m_objwrp.x, y As Integer = m_objwrp.y, w As Integer = e.X - x, h As Integer = e.Y - y
            If w < 4 Or h < 4 Then Exit Sub
            m_element.SizeChange(x, y, w, h)
            m_objwrp.x = x : m_objwrp.y = y : m_objwrp.w = w : m_objwrp.h = h
            m_kernel.ReflectSizeChange(m_objwrp.objectname)
        End Sub

        ''' <summary>Page file: version, element geometry, the element's block, then the page script.</summary>
        Private Sub LoadPage()
            Dim fio As New KernFileIO.KernFileIO(m_pagefile, False)
            Dim s As String = ""
            fio.LoadStringW(m_kernel.PageVersion)
            fio.LoadStringW(s)
            Dim v() As String = s.Split(" "c)
            m_objwrp.x = v(0) : m_objwrp.y = v(1) : m_objwrp.w = v(2) : m_objwrp.h = v(3)
            fio.LoadStringW(s)
            m_element.Load(fio)
            fio.LoadStringW(s)
            Dim script As New List(Of String)
            fio.LoadStringW(s)
            Do While s IsNot Nothing
                script.Add(s)
                fio.LoadStringW(s)
            Loop
            m_kernel.LMScript = String.Join(vbLf, script)
            fio.Close()
        End Sub

        Public Sub SavePage()
            m_element.PreSave()
            Dim fio As New KernFileIO.KernFileIO(m_pagefile, True)
            fio.WriteString(m_kernel.PageVersion)
            fio.WriteString(m_objwrp.x & " " & m_objwrp.y & " " & m_objwrp.w & " " & m_objwrp.h)
            fio.WriteString(m_element.SetPageMarkerTag())
            m_element.Save(fio)
            fio.WriteString("}")
            fio.WriteString(m_kernel.LMScript)
            fio.Close()
        End Sub

        ''' <summary>Writes WebPath\index.html with the element's CSS, layout and script.</summary>
        Public Sub ExportPage()
            Dim tab As Integer
            Dim userid As String = m_objwrp.objectname
            IO.Directory.CreateDirectory(m_kernel.WebPath)
            Dim fio As New KernFileIO.KernFileIO(IO.Path.Combine(m_kernel.WebPath, "index.html"), True)
            fio.WriteString("<html><head><style>")
            m_element.ExportCSSObject(fio, "#" & userid & " {position:absolute;left:" & m_objwrp.x & "px;top:" & m_objwrp.y & "px;width:" & m_objwrp.w & "px;height:" & m_objwrp.h & "px;}", "", userid, 1, True, m_objwrp.x, m_objwrp.y, m_objwrp.w, m_objwrp.h)
            fio.WriteString("</style></head><body>")
            m_element.ExportHTMLLayoutObjectPre(fio, "", "", userid, userid, tab)
            m_element.ExportHTMLLayoutObjectNext(fio, "", tab)
            fio.WriteString("<script>")
            m_element.ExportToDHTML(fio, userid, If(m_kernel.isjQueryMobileVersion(), "var " & userid & "=document.getElementById('" & userid & "');", "'" & userid & "'"))
            fio.WriteString(m_kernel.LMScript)
            fio.WriteString("</script></body></html>")
            fio.Close()
            m_kernel.CopyExportedFiles()
        End Sub
    End Class
End Namespace
