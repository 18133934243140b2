Imports System.ComponentModel
Imports LMHypKernelWrp10
Imports LMUtilRes10
Imports LMImg

Public Class ElementTests
    ''' <summary>
    ''' Builds a non-mobile image and checks its fixed answers to the host: preset name, page
    ''' marker, default 240x180 size, link support and all six anchor flags. The `And` and `Or` in
    ''' the boolean checks do not short-circuit, so every queried member runs even when an earlier
    ''' one already decides the result.
    ''' </summary>
    <Fact>
    Public Sub CreateClassic()
        Dim img As OBJImg = NewImage(False)
        Dim m, p, l, t, r, b As Boolean
        Assert.Equal("Img", img.GetPresetName())
        Assert.Equal("IMAGE {", img.SetPageMarkerTag())
        Assert.Equal("Img1", img.ObjectName)
        Assert.Equal({240, 180}, {img.m_objectwrp.w, img.m_objectwrp.h})
        Assert.Equal(1, img.WantLink())
        Assert.True(img.WantDefaultMouseEvents() And img.WantDefaultVisualActions() And img.SupportsFrame)
        ' Both values must be False for the `Or` to be False, so a classic image must neither want
        ' the control-bar actions nor be able to hold children.
        Assert.False(img.WantDefaultControlBarActions() Or img.m_objectwrp.IsCanBeParent)
        img.GetAnchorFlags(m, p, l, t, r, b)
        Assert.True(m And p And l And t And r And b)
    End Sub

    ''' <summary>
    ''' The mobile image starts at 200x150, floating, with the ratio not kept, and it can hold
    ''' children. Its left, top, right and bottom anchor flags then follow m_imageSizing from one
    ''' call to the next.
    ''' </summary>
    <Fact>
    Public Sub CreateMobileAndItsAnchorFlags()
        Dim img As OBJImg = NewImage(True)
        Dim m, p, l, t, r, b As Boolean
        Assert.Equal({200, 150, 1, 0}, {img.m_objectwrp.w, img.m_objectwrp.h, img.m_objectwrp.floating, img.m_keepratio})
        Assert.True(img.m_objectwrp.IsCanBeParent)
        Assert.Equal(CONSTLM.EN_BOOLEAN.LM_TRUE, img.m_objectwrp.NeedPaddingToolbar)
        img.GetAnchorFlags(m, p, l, t, r, b)
        ' With the starting sizing mode, every flag except p is set.
        Assert.Equal({True, False, True, True, True, True}, {m, p, l, t, r, b})
        img.m_imageSizing = OBJImg.IMAGE_SIZING.MAXWIDTH
        img.GetAnchorFlags(m, p, l, t, r, b)
        ' m is not asserted here, and neither is p, which was False in the default mode and is
        ' expected True now. In MAXWIDTH only the horizontal anchors stay set.
        Assert.Equal({True, True, False, False}, {l, r, t, b})
        img.m_imageSizing = OBJImg.IMAGE_SIZING.NONE
        img.GetAnchorFlags(m, p, l, t, r, b)
        Assert.Equal({False, False, False, False}, {l, r, t, b})
    End Sub

    ''' <summary>
    ''' Giving the image a file drops any masks and source file, and takes the popup size from the
    ''' picture.
    ''' </summary>
    <Fact>
    Public Sub SetFileClassic()
        Dim img As OBJImg = NewImage(False)
        Dim folder As String = Kernel(img).ProjectFolder
        img.m_masks = {New CMask()}
        img.m_srcfilename = "src.png"
        img.Filename = Picture(folder, "pic.png", 400, 200)
        Assert.Empty(img.m_masks)
        Assert.Equal("", img.m_srcfilename)
        Assert.Equal({400, 200}, {img.m_PopupW, img.m_PopupH})
        Assert.Equal("pic.png", img.GetInfo())
        img.Filename = Picture(folder, "big.png", 2000, 1000)
        ' A 2000x1000 picture gives an 800x400 popup, the same 2:1 ratio scaled by 0.4, while
        ' 400x200 above was kept as is.
        Assert.Equal({800, 400}, {img.m_PopupW, img.m_PopupH})
        img.Filename = "http://example.org/a.png"
        ' A URL is accepted as a file name but reports no info.
        Assert.Equal("", img.GetInfo())
        ' The extension check ignores case, as "a.JPG" passes.
        Assert.True(img.SupportFileDropped("a.JPG"))
        Assert.False(img.SupportFileDropped("a.txt"))
    End Sub

    ''' <summary>
    ''' On mobile a file switches sizing to MAXWIDTH, gives the object the picture's own 400x200 and
    ''' marks it full width.
    ''' </summary>
    <Fact>
    Public Sub SetFileMobileSizesIntoTheParent()
        Dim img As OBJImg = NewImage(True)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 400, 200)
        Assert.Equal(OBJImg.IMAGE_SIZING.MAXWIDTH, img.m_imageSizing)
        Assert.Equal({400, 200}, {img.m_objectwrp.w, img.m_objectwrp.h})
        Assert.NotEqual(0, img.m_objectwrp.IsFullWidth)

        ' The parent is 111x90 with a left padding of 10. An image created under it fits to 50x45
        ' instead of taking the picture size, and as a child it cannot itself be a parent.
        Dim parent As New CLMObject(Kernel(img), "Img0", "LMIMG.DLL", Nothing) With {.w = 111, .h = 90, .padding_left = 10}
        Dim child As OBJImg = NewImage(True, Kernel(img).ProjectFolder, parent)
        child.Filename = img.Filename
        Assert.Equal({50, 45}, {child.m_objectwrp.w, child.m_objectwrp.h})
        Assert.False(child.m_objectwrp.IsCanBeParent)
    End Sub

    ''' <summary>
    ''' With no file the element draws a placeholder: a black first pixel, a mid-grey fill and a
    ''' light thumbnail centre. With a 2:1 red picture the drawing is letterboxed.
    ''' </summary>
    <Fact>
    Public Sub DrawPlaceholderPictureAndThumbnail()
        Dim img As OBJImg = NewImage(False)
        Dim bmp As Bitmap = Drawn(img, 200, 200)
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(0, 0).ToArgb())
        Assert.InRange(CInt(bmp.GetPixel(5, 5).R), 150, 200)
        Dim thumb As New Bitmap(40, 40)
        img.DrawThumbnail(Graphics.FromImage(thumb), 40, 40)
        Assert.Equal(&HE0, CInt(thumb.GetPixel(20, 20).R))

        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 400, 200)
        ' 400x200 into 200x200 scales to 200x100 placed at rows 50 to 149. Row 20 therefore stays
        ' white and row 100 is picture. The 40x40 thumbnail shows the same layout at 40x20 over
        ' rows 10 to 29.
        bmp = Drawn(img, 200, 200)
        Assert.True(IsWhite(bmp.GetPixel(100, 20)))
        Assert.True(IsRed(bmp.GetPixel(100, 100)))
        img.DrawThumbnail(Graphics.FromImage(thumb), 40, 40)
        Assert.True(IsWhite(thumb.GetPixel(20, 2)))
        Assert.True(IsRed(thumb.GetPixel(20, 20)))
    End Sub

    ''' <summary>
    ''' Styles 0 to 8 are tried with a 6-pixel border in palette colour GlobalColor1. Only columns 0
    ''' to 5, within the border's thickness, are scanned.
    ''' </summary>
    <Fact>
    Public Sub DrawBorderStylesInThePaletteColour()
        Dim img As OBJImg = NewImage(False)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 200, 100)
        img.m_border_thickness = 6
        img.m_border_color = "GlobalColor1"
        For style As Integer = 0 To 8
            img.m_border_style = style
            Dim bmp As Bitmap = Drawn(img, 200, 100)
            Dim blue As Integer = 0
            For y As Integer = 10 To 90
                For x As Integer = 0 To 5
                    Dim c As Color = bmp.GetPixel(x, y)
                    ' A pixel counts as border when blue exceeds red by more than 40, so this test
                    ' relies on GlobalColor1 being bluish against the red picture. Style 0 must
                    ' draw none of it, and every other style must draw some.
                    If c.B > c.R + 40 Then blue += 1
                Next
            Next
            If style = 0 Then Assert.Equal(0, blue) Else Assert.True(blue > 0, "style " & style)
        Next
    End Sub

    ''' <summary>
    ''' With rounded corners the pixel at (1,1) falls outside the curve and stays white while the
    ''' centre is picture.
    ''' </summary>
    <Fact>
    Public Sub DrawRoundedCornersAndShadow()
        Dim img As OBJImg = NewImage(False)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 200, 100)
        img.m_border_radius_check = True
        Dim bmp As Bitmap = Drawn(img, 200, 100)
        Assert.True(IsWhite(bmp.GetPixel(1, 1)))
        Assert.True(IsRed(bmp.GetPixel(100, 50)))
        img.m_border_radius_check = False
        img.m_shadow_check = True
        ' With a shadow the picture still reaches (2,2) at the top left. The bottom-right corner
        ' holds a grey, less bright than 200 with equal red and blue, where the shadow is drawn.
        bmp = Drawn(img, 200, 100)
        Assert.True(IsRed(bmp.GetPixel(2, 2)))
        Dim shade As Color = bmp.GetPixel(195, 95)
        Assert.True(shade.R < 200 And shade.R = shade.B, "shadow " & shade.ToString())
    End Sub

    ''' <summary>
    ''' A 2:1 picture is drawn in a 200x200 box with full width turned off. Row 5 is picture when
    ''' the image fills the box (STRETCH, ZOOM) and white when it is letterboxed (BESTFIT). Drawing
    ''' also sets m_keepratio to match the mode.
    ''' </summary>
    <Fact>
    Public Sub DrawMobileSizingModes()
        Dim img As OBJImg = NewImage(True)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 400, 200)
        img.m_objectwrp.IsFullWidth = 0
        img.m_imageSizing = OBJImg.IMAGE_SIZING.STRETCH
        Assert.True(IsRed(Drawn(img, 200, 200).GetPixel(100, 5)))
        Assert.Equal(0, img.m_keepratio)
        img.m_imageSizing = OBJImg.IMAGE_SIZING.BESTFIT
        Assert.True(IsWhite(Drawn(img, 200, 200).GetPixel(100, 5)))
        Assert.Equal(1, img.m_keepratio)
        img.m_imageSizing = OBJImg.IMAGE_SIZING.ZOOM
        Assert.True(IsRed(Drawn(img, 200, 200).GetPixel(100, 5)))
        img.m_imageSizing = OBJImg.IMAGE_SIZING.MAXWIDTH
        Drawn(img, 200, 200)
        ' MAXWIDTH makes drawing resize the object itself: height 200 x 200 / 400 = 100.
        Assert.Equal(100, img.m_objectwrp.h)
        img.m_imageSizing = OBJImg.IMAGE_SIZING.NONE
        Drawn(img, 200, 200)
        ' NONE resizes the object back to the picture's own 400x200.
        Assert.Equal({400, 200}, {img.m_objectwrp.w, img.m_objectwrp.h})
    End Sub

    ''' <summary>
    ''' A 2000x1000 picture best-fits into 800x800 as 800x400, centred at y = (800 - 400) / 2 = 200.
    ''' </summary>
    <Fact>
    Public Sub ResizeKeepsTheRatio()
        Dim img As OBJImg = NewImage(False)
        Dim rect As Rectangle
        Dim x, y As Integer, w As Integer = 300, h As Integer = 300
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 2000, 1000)
        img.GetBmpBestFitRect(800, 800, rect)
        Assert.Equal(New Rectangle(0, 200, 800, 400), rect)
        img.SizeChange(x, y, w, h)
        ' Keeping the ratio, a 300x300 resize request becomes 300 x 1000 / 2000 = 150 high. The
        ' position tab is told to link width and height at ratio 2.0.
        Assert.Equal({300, 150}, {w, h})
        Dim tab As New LMWebCreatorKernelRes10.LMTabPosition
        img.SetTabPosition(tab)
        Assert.True(tab.m_proportionnal)
        Assert.Equal(2.0, tab.m_propWsurH)
        img.m_keepratio = 0
        h = 300
        img.SizeChange(x, y, w, h)
        ' With the ratio not kept the requested height survives, the tab is no longer proportional
        ' and best fit fills the whole box.
        Assert.Equal(300, h)
        img.SetTabPosition(tab)
        Assert.False(tab.m_proportionnal)
        img.GetBmpBestFitRect(800, 800, rect)
        Assert.Equal(New Rectangle(0, 0, 800, 800), rect)

        Dim mobile As OBJImg = NewImage(True)
        mobile.Filename = img.Filename
        mobile.m_keepratio = 1
        h = 300
        mobile.SizeChange(x, y, w, h)
        ' On mobile, SizeChange leaves the requested height even when m_keepratio is 1.
        Assert.Equal(300, h)
    End Sub

    <Fact>
    Public Sub FitRulesOnTheCommentsExamples()
        Dim img As OBJImg = NewImage(True)
        Dim x, y, w, h As Integer
        img.GetBestFitRectMobile(600, 400, 300, 300, x, y, w, h)
        Assert.Equal({0, 50, 300, 200}, {x, y, w, h})
        x = 0 : y = 0
        ' Zoom uses the larger factor, max(300/600, 300/400) = 0.75, giving 450x300 centred at x =
        ' (300 - 450) / 2 = -75. x and y are reset first, so the values asserted are the ones the
        ' call writes.
        img.GetZoomMobile(600, 400, 300, 300, x, y, w, h)
        Assert.Equal({-75, 0, 450, 300}, {x, y, w, h})
        x = 7 : w = 9
        ' A picture width of 0 leaves the outputs untouched; the 7 and 9 put in beforehand come
        ' back unchanged.
        img.GetBestFitRectMobile(0, 400, 300, 300, x, y, w, h)
        Assert.Equal({7, 9}, {x, w})
    End Sub

    ''' <summary>
    ''' Each mode saves then loads with page version 9.0.0.24. The first saved line is the file path
    ''' relative to the project folder, written with "/".
    ''' </summary>
    <Fact>
    Public Sub SaveAndLoadBackInBothModes()
        For Each mobile As Boolean In {False, True}
            Dim img As OBJImg = NewImage(mobile)
            Dim folder As String = Kernel(img).ProjectFolder
            img.Filename = Picture(folder, "images/pic.png", 400, 200)
            img.m_imageSizing = OBJImg.IMAGE_SIZING.ZOOM
            img.m_border_style = 3
            img.m_border_thickness = 2
            img.m_border_color = "GlobalColor2"
            img.m_border_radius_check = True
            img.m_shadow_check = True
            img.m_shadowcolor = Color.FromArgb(100, 1, 2, 3)
            img.m_expandonclick = True
            img.m_imgOutputSize = OBJImg.IMAGE_OUTPUT_SIZE.LOW_QUALITY
            Dim lines() As String = Written(Sub(f) img.Save(f))
            Assert.Equal("images/pic.png", lines(0))

            Dim back As OBJImg = NewImage(mobile, folder)
            Assert.True(LoadLines(back, "9.0.0.24", lines))
            Assert.Equal(img.m_filename, back.m_filename)
            Assert.Equal({3, 2, 400, 200}, {back.m_border_style, back.m_border_thickness, back.m_PopupW, back.m_PopupH})
            Assert.Equal("GlobalColor2", back.m_border_color)
            Assert.True(back.m_border_radius_check And back.m_shadow_check And back.m_expandonclick)
            Assert.Equal(img.m_shadowcolor, back.m_shadowcolor)
            Assert.Equal(OBJImg.IMAGE_OUTPUT_SIZE.LOW_QUALITY, back.m_imgOutputSize)
            ' The sizing mode survives only on mobile; a classic image always comes back as
            ' BESTFIT.
            Assert.Equal(If(mobile, OBJImg.IMAGE_SIZING.ZOOM, OBJImg.IMAGE_SIZING.BESTFIT), back.m_imageSizing)
            back.OnActivated()
            ' Loading alone is not checked for a bitmap; OnActivated is what must make it active.
            Assert.True(back.m_bmp.Active())
        Next
    End Sub

    ''' <summary>
    ''' Older page versions are fed line by line. The height of 150 is the kept 300 width over the
    ''' 2:1 ratio of pic.png, and the earlier border style of 4 is reset to 0.
    ''' </summary>
    <Fact>
    Public Sub LoadOlderPageVersions()
        Dim img As OBJImg = NewImage(False)
        Dim pic As String = Picture(Kernel(img).ProjectFolder, "pic.png", 400, 200)
        img.m_border_style = 4
        img.m_objectwrp.w = 300 : img.m_objectwrp.h = 300
        Assert.True(LoadLines(img, "6.0.0.1", "pic.png", "True 1 50 60", "NULL", "0", "0", "0"))
        Assert.Equal({0, 300, 150, 0}, {img.m_border_style, img.m_objectwrp.w, img.m_objectwrp.h, img.m_masks.Count})
        Assert.False(img.m_expandonclick)

        Assert.True(LoadLines(img, "6.0.0.2", "pic.png", "x 1", "NULL", "0", "0", "0", "1", "masks/m.png", "GlobalColor3", "src.png"))
        Assert.Equal(0, img.m_keepratio)
        Assert.Equal("GlobalColor3", img.m_masks(0).maskcolor.name)
        Assert.Equal(IO.Path.Combine(Kernel(img).ProjectFolder, "src.png"), img.m_srcfilename)
        Assert.Contains(img.m_srcfilename, Kernel(img).MissingFiles)

        img.m_imgOutputSize = OBJImg.IMAGE_OUTPUT_SIZE.HIGH_QUALITY
        Assert.True(LoadLines(img, "9.0.0.0", "pic.png", "false 0 5 6", "NULL", "0", "0", "0", "0", "1 4 1 2 3", "1 128 0 0 0"))
        Assert.Equal({4, 0, 0}, {img.m_border_radius, img.m_border_style, img.m_keepratio})
        Assert.Equal(OBJImg.IMAGE_OUTPUT_SIZE.HIGH_QUALITY, img.m_imgOutputSize)
    End Sub

    <Fact>
    Public Sub LoadNullGenAndFailures()
        Dim img As OBJImg = NewImage(False)
        Dim gen As String = Picture(Kernel(img).ProjectFolder, "a_gen_1.png", 10, 10)
        Dim tail() As String = {"false 0 0 0", "NULL", "0", "0", "0", "0", "0 10 10 10 5 2 3 ARGB:FF00FF00", "0 128 0 0 0", "ORIGINAL"}
        Assert.True(LoadLines(img, "9.0.0.24", {"NULL"}.Concat(tail).ToArray()))
        Assert.Equal("", img.m_filename)
        Assert.Equal({2, 3}, {img.m_border_style, img.m_border_thickness})
        ' A file named like a generated one (a_gen_1.png) is not kept: the name is cleared and the
        ' file is deleted from disk.
        Assert.True(LoadLines(img, "9.0.0.24", {"a_gen_1.png"}.Concat(tail).ToArray()))
        Assert.Equal("", img.m_filename)
        Assert.False(IO.File.Exists(gen))
        ' Load reports False when the lines run out early, and False for an output size it does
        ' not know.
        Assert.False(LoadLines(img, "9.0.0.24", "NULL", "false 0 0 0"))
        tail(tail.Length - 1) = "BEST"
        Assert.False(LoadLines(img, "9.0.0.24", {"NULL"}.Concat(tail).ToArray()))
    End Sub

    ''' <summary>
    ''' PreSave copies a picture from outside the project into its IMAGES folder, and Save then
    ''' writes the relative path.
    ''' </summary>
    <Fact>
    Public Sub PreSaveImportsAndShrinksTheMobileCopy()
        Dim outside As String = Picture(NewFolder(), "far.png", 300, 200)
        Dim img As OBJImg = NewImage(False)
        img.Filename = outside
        img.PreSave()
        Assert.True(IO.File.Exists(IO.Path.Combine(Kernel(img).ProjectFolder, "IMAGES", "far.png")))
        Assert.Equal("IMAGES/far.png", Written(Sub(f) img.Save(f))(0))

        Dim mobile As OBJImg = NewImage(True)
        mobile.Filename = Picture(Kernel(mobile).ProjectFolder, "big.jpg", 3000, 2000)
        mobile.m_imgOutputSize = OBJImg.IMAGE_OUTPUT_SIZE.LOW_QUALITY
        mobile.PreSave()
        Using copy As New Bitmap(IO.Path.Combine(Kernel(mobile).WebPath, "images", "big.jpg"))
            ' The low-quality mobile copy of a 3000x2000 picture is 532 wide, and 532 x 2000 /
            ' 3000 = 354.7 rounds to 355, so the ratio is kept.
            Assert.Equal({532, 355}, {copy.Width, copy.Height})
        End Using
        mobile.Filename = Picture(Kernel(mobile).ProjectFolder, "BIG.BMP", 3000, 2000)
        mobile.PreSave()
        ' A BMP source is written out as a PNG of the same size.
        Using copy As New Bitmap(IO.Path.Combine(Kernel(mobile).WebPath, "images", "BIG.png"))
            Assert.Equal({532, 355}, {copy.Width, copy.Height})
        End Using
    End Sub

    ''' <summary>
    ''' Classic export appends min-width to the given selector. It writes an absolutely placed inner
    ''' image of the element's size and a relative src. A URL file name goes into the HTML
    ''' unchanged.
    ''' </summary>
    <Fact>
    Public Sub ExportClassicCssLayoutScriptAndPath()
        Dim img As OBJImg = NewImage(False)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 400, 200)
        img.m_objectwrp.w = 200 : img.m_objectwrp.h = 100
        Dim css() As String = Written(Sub(f) img.ExportCSSObject(f, "#Img1 {left:0px;}", "", "Img1", 1, True, 0, 0, 200, 100))
        Assert.Equal({"#Img1 {left:0px;min-width:200px;}", "#Img1Inner {position: absolute;width:200px;height:100px;border:0px;}"}, css)
        Dim tab As Integer
        Dim html() As String = Written(Sub(f) img.ExportHTMLLayoutObjectPre(f, "", "", "alt", "Img1", tab))
        Assert.Equal({"<div id='Img1'>", "   <img id='Img1Inner' src='images/pic.png' alt=""alt"" />"}, html)
        Assert.Equal({"LMObjects[objindex++] = LMImage('Img1');", "if(is.ns) Img1=FindTagFromId('Img1');"}, Written(Sub(f) img.ExportToDHTML(f, "Img1", "'Img1'")))
        img.m_filename = "http://example.org/a.png"
        Assert.Equal(img.m_filename, img.GetImageFilenameForHTML())
    End Sub

    ''' <summary>
    ''' Border styles 1 to 8 map in order to the CSS names listed. A 2px border shrinks the inner
    ''' box to 100 - 2 x 2 = 96 by 50 - 2 x 2 = 46. Alpha 0x80 is 128 / 255, about 0.502, written as
    ''' 0.5.
    ''' </summary>
    <Fact>
    Public Sub ExportCssBorderRadiusAndShadow()
        Dim img As OBJImg = NewImage(False)
        Dim styles() As String = {"solid", "dotted", "dashed", "double", "groove", "ridge", "inset", "outset"}
        img.m_border_thickness = 2
        img.m_border_color = "ARGB:800000FF"
        For i As Integer = 1 To 8
            img.m_border_style = i
            Dim inner As String = Written(Sub(f) img.ExportCSSObject(f, "", "", "I", 1, True, 0, 0, 100, 50))(1)
            Assert.Equal("#IInner {position: absolute;width:96px;height:46px;border: 2px " & styles(i - 1) & " rgba(0,0,255,0.5);}", inner)
        Next
        img.m_border_style = 0
        img.m_border_radius_check = True
        img.m_shadow_check = True
        ' With no border, radius and shadow shrink the inner box by 10 each way, to 90x40.
        Dim css As String = Written(Sub(f) img.ExportCSSObject(f, "", "", "I", 1, True, 0, 0, 100, 50))(1)
        Assert.Equal("#IInner {position: absolute;width:90px;height:40px;border:0px;border-radius:10px;-webkit-border-radius:10px;-moz-border-radius:10px;box-shadow:10px 10px 5px rgba(0,0,0,0.5);-webkit-box-shadow:10px 10px 5px rgba(0,0,0,0.5);-moz-box-shadow:10px 10px 5px rgba(0,0,0,0.5);}", css)
    End Sub

    ''' <summary>
    ''' For a 600x400 picture in a 300x300 mobile box, the outer rule is the same in every mode. The
    ''' inner rule uses the fit numbers traced in FitRulesOnTheCommentsExamples: BESTFIT and
    ''' MAXWIDTH give 300x200 at top 50, ZOOM gives 450x300 at left -75, and NONE keeps 600x400.
    ''' </summary>
    <Fact>
    Public Sub ExportCssMobileSizingModes()
        Dim img As OBJImg = NewImage(True)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 600, 400)
        img.m_objectwrp.w = 300 : img.m_objectwrp.h = 300
        img.m_objectwrp.IsFullWidth = 0
        Dim expected As New Dictionary(Of OBJImg.IMAGE_SIZING, String) From {
            {OBJImg.IMAGE_SIZING.NONE, "width:600px;height:400px;position: absolute;top:0px;left:0px;"},
            {OBJImg.IMAGE_SIZING.BESTFIT, "margin:0 auto;display:block;width:300px;height:200px;position: absolute;top:50px;left:0px;"},
            {OBJImg.IMAGE_SIZING.STRETCH, "width:300px;height:300px;position: absolute;top:0px;left:0px;"},
            {OBJImg.IMAGE_SIZING.ZOOM, "margin:0 auto;display:block;width:450px;height:300px;position: absolute;top:0px;left:-75px;"},
            {OBJImg.IMAGE_SIZING.MAXWIDTH, "margin:0 auto;display:block;width:300px;height:200px;position: absolute;top:50px;left:0px;"}}
        For Each kv In expected
            img.m_imageSizing = kv.Key
            Dim css() As String = Written(Sub(f) img.ExportCSSObject(f, "#I {}", "", "I", 1, True, 0, 0, 300, 300))
            Assert.Equal("#I {text-align: center;min-width:300px;padding-top:0px;padding-bottom:0px;height:300px;min-height:300px;}", css(0))
            Assert.Equal("#IInner {" & kv.Value & "border:0px; box-sizing: border-box; -moz-box-sizing: border-box; -webkit-box-sizing: border-box; }", css(1))
        Next
    End Sub

    ''' <summary>
    ''' With ORIGINAL output, PreSave of a 1200x800 picture in a 300x200 mobile box writes a resized
    ''' copy to the web images folder. The tag points at that copy but states the original size in
    ''' data attributes, and a link wraps it with a slide transition.
    ''' </summary>
    <Fact>
    Public Sub ExportMobileLayoutNamesTheResizedCopyAndTheLink()
        Dim img As OBJImg = NewImage(True)
        Dim k As CLMKernel = Kernel(img)
        img.Filename = Picture(k.ProjectFolder, "big.png", 1200, 800)
        img.m_objectwrp.w = 300 : img.m_objectwrp.h = 200
        img.m_imgOutputSize = OBJImg.IMAGE_OUTPUT_SIZE.ORIGINAL
        img.PreSave()
        img.m_objectwrp.Link.LinkTo = "page2.html"
        Dim tab As Integer
        Dim html() As String = Written(Sub(f) img.ExportHTMLLayoutObjectPre(f, "", "", "alt", "Img1", tab))
        Assert.Equal("   <a href=""page2.html"" data-transition=""slide"" ><img id='Img1Inner' src='images/big_LMResized_1.png' data-img-width='1200px' data-img-height='800px' alt=""alt"" /></a>", html(1))
        Assert.True(IO.File.Exists(IO.Path.Combine(k.WebPath, "images", "big_LMResized_1.png")))
        ' On mobile the script export writes only the declaration it is given.
        Assert.Equal({"var Img1;"}, Written(Sub(f) img.ExportToDHTML(f, "Img1", "var Img1;")))
    End Sub

    ''' <summary>
    ''' A 1200x800 picture for a 300x200 box is shrunk to 360x240, 1.2 times the box. The Using
    ''' disposes the bitmap so the file is not held open for the calls that follow.
    ''' </summary>
    <Fact>
    Public Sub GenerateSmallerImageSteps()
        Dim img As OBJImg = NewImage(True)
        Dim folder As String = Kernel(img).ProjectFolder
        img.m_objectwrp.w = 300 : img.m_objectwrp.h = 200
        Dim landscape As String = Picture(folder, "l.bmp", 1200, 800)
        Using b As New Bitmap(img.GenerateSmallerImage(landscape))
            Assert.Equal({360, 240}, {b.Width, b.Height})
        End Using
        ' Asking again for the same source gives the same _LMResized_1 name. A new source takes
        ' the next number and keeps its own extension.
        Assert.Equal(IO.Path.Combine(folder, "l_LMResized_1.png"), img.GenerateSmallerImage(landscape))
        Assert.Equal(IO.Path.Combine(folder, "p_LMResized_2.jpg"), img.GenerateSmallerImage(Picture(folder, "p.jpg", 800, 1200)))
        ' A GIF, the 500x400 picture, and a non-image file all come back unchanged, as does any
        ' file once the box width is 0.
        For Each same As String In {Picture(folder, "g.gif", 1200, 800), Picture(folder, "s.png", 500, 400), "a.txt"}
            Assert.Equal(same, img.GenerateSmallerImage(same))
        Next
        img.m_objectwrp.w = 0
        Assert.Equal(landscape, img.GenerateSmallerImage(landscape))
    End Sub

    ''' <summary>
    ''' Syncing twice must leave a single "Img1.PopUp();" in the click handler and keep the
    ''' handler's other code.
    ''' </summary>
    <Fact>
    Public Sub ExpandOnClickKeepsOneActionAndExportsThePopup()
        Dim img As OBJImg = NewImage(False)
        Dim k As CLMKernel = Kernel(img)
        k.LMScript = "function Img1_OnClick()" & vbLf & "{" & vbLf & "other();" & vbLf & "}" & vbLf
        img.m_expandonclick = True
        img.ExpandPopupSyncroJavascript()
        img.ExpandPopupSyncroJavascript()
        Assert.Equal(1, k.LMScript.Split({"Img1.PopUp();"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("other();", k.LMScript)
        img.m_PopupW = 80 : img.m_PopupH = 60
        ' While expand-on-click is on, the export's first CSS line, first HTML line and third
        ' script line belong to a hidden popup sized from m_PopupW and m_PopupH.
        Assert.Equal("#Img1PopUp {display:none;overflow:hidden;z-index:999}", Written(Sub(f) img.ExportCSSObject(f, "", "", "Img1", 1, True, 0, 0, 100, 50))(0))
        Dim tab As Integer
        Assert.Equal("<div id='Img1PopUp'>", Written(Sub(f) img.ExportHTMLLayoutObjectPre(f, "", "", "", "Img1", tab))(0))
        Assert.Equal("Img1.PopUp=new Function(""LMImageOpenPopUp('Img1',80,60);"");", Written(Sub(f) img.ExportToDHTML(f, "Img1", "'Img1'"))(2))
        ' Turning the option off and syncing removes every trace of PopUp but still keeps
        ' other();.
        img.m_expandonclick = False
        img.ExpandPopupSyncroJavascript()
        Assert.DoesNotContain("PopUp", k.LMScript)
        Assert.Contains("other();", k.LMScript)
    End Sub

    ''' <summary>
    ''' The mask is black on its left half only. On activation the bitmap is rebuilt from the source
    ''' with masked pixels painted in the mask's palette colour. Column 20 takes GlobalColor1 and
    ''' column 80 keeps the red source.
    ''' </summary>
    <Fact>
    Public Sub MasksRebuildTheBitmapOverTheSource()
        Dim img As OBJImg = NewImage(False)
        Dim folder As String = Kernel(img).ProjectFolder
        Dim maskfile As String = IO.Path.Combine(folder, "masks", "half.png")
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(maskfile))
        Using m As New Bitmap(100, 100)
            Graphics.FromImage(m).FillRectangle(Brushes.Black, 0, 0, 50, 100)
            m.Save(maskfile, Imaging.ImageFormat.Png)
        End Using
        img.m_objectwrp.w = 100 : img.m_objectwrp.h = 100
        img.m_srcfilename = Picture(folder, "src.png", 100, 100)
        img.m_masks = {New CMask With {.filename = maskfile}}
        img.m_masks(0).maskcolor.name = "GlobalColor1"
        img.OnActivated()
        Assert.True(img.m_bmp.Active())
        Dim bmp As Bitmap = img.m_bmp.GetCopyBitmap()
        Assert.Equal(CLMKernel.Palette("GlobalColor1").ToArgb(), bmp.GetPixel(20, 50).ToArgb())
        Assert.True(IsRed(bmp.GetPixel(80, 50)))
    End Sub

    <Fact>
    Public Sub PropertyBagSetsThePictureAndItsMasks()
        Dim img As OBJImg = NewImage(False)
        Dim folder As String = Kernel(img).ProjectFolder
        Picture(folder, "pic.png", 40, 20)
        img.ApplyPropertyBag("{""w"":40,""imgFile"":""pic.png"",""masks"":[{""mskFile"":""/x/y/gear.png"",""color"":""ARGB:FF00FF00""}]}")
        Assert.True(IO.File.Exists(img.m_filename))
        Assert.Equal(40, img.m_objectwrp.w)
        Assert.Equal(IO.Path.Combine(folder, "masks", "gear.png"), img.m_masks(0).filename)
        Assert.Equal({0, 255, 0}, {img.m_masks(0).maskcolor.r, img.m_masks(0).maskcolor.g, img.m_masks(0).maskcolor.b})
        Dim before As String = img.m_filename
        ' "NULL" as imgFile leaves the current file, and the masks, as they were.
        img.ApplyPropertyBag("{""imgFile"":""NULL""}")
        Assert.Equal(before, img.m_filename)
        Assert.Single(img.m_masks)
    End Sub

    ''' <summary>
    ''' CopyFrom copies the file, the styles and the output size, and activates the copy's bitmap.
    ''' The masks array is shared, not copied, so changing one element's masks changes the other's.
    ''' </summary>
    <Fact>
    Public Sub CopyFromDuplicatesTheElement()
        Dim img As OBJImg = NewImage(False)
        img.Filename = Picture(Kernel(img).ProjectFolder, "pic.png", 40, 20)
        img.m_border_style = 5
        img.m_shadow_check = True
        img.m_expandonclick = True
        img.m_masks = {New CMask()}
        img.m_imgOutputSize = OBJImg.IMAGE_OUTPUT_SIZE.HIGH_QUALITY
        Dim copy As OBJImg = NewImage(False, Kernel(img).ProjectFolder)
        copy.CopyFrom(img)
        Assert.Equal(img.m_filename, copy.m_filename)
        Assert.Equal(5, copy.m_border_style)
        Assert.Equal(OBJImg.IMAGE_OUTPUT_SIZE.HIGH_QUALITY, copy.m_imgOutputSize)
        Assert.True(copy.m_shadow_check And copy.m_expandonclick And copy.m_bmp.Active())
        Assert.Same(img.m_masks, copy.m_masks)
    End Sub

    ''' <summary>
    ''' AspectRatio is read-only while the ratio is kept. After KeepRatio is set to DoNotKeep it
    ''' becomes editable, and setting it to 2.0 recomputes the height from the default width of 240:
    ''' 240 / 2 = 120.
    ''' </summary>
    <Fact>
    Public Sub PropertyGridLocksAspectRatioWhileTheRatioIsKept()
        Dim img As OBJImg = NewImage(False)
        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(img.GetPropertyClass())
        Assert.True(props("AspectRatio").IsReadOnly)
        Assert.False(props("KeepRatio").IsReadOnly)
        props("KeepRatio").SetValue(img.GetPropertyClass(), enumImgKeepRatio.DoNotKeep)
        Assert.Equal(0, img.m_keepratio)
        Assert.False(props("AspectRatio").IsReadOnly)
        props("AspectRatio").SetValue(img.GetPropertyClass(), 2.0)
        Assert.Equal(120, img.m_objectwrp.h)
    End Sub
End Class
