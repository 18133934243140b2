Imports HostStandIn
Imports LMHypKernelWrp10
Imports LMUtilRes10
Imports LMWebCreatorKernelRes10
Imports LMImg

''' <summary>The image tab and the host's tabs, in a shown host window as the start opens them.</summary>
Public Class TabImageTests
    ''' <summary>
    ''' Builds a host window over a fresh project folder and shows it, so the image tab and the
    ''' host's tabs are created as they are at the start; each test disposes it through Using.
    ''' </summary>
    Private Shared Function Open(ByVal mobile As Boolean) As MainWindow
        Dim win As New MainWindow(mobile, IO.Path.Combine(NewFolder(), "page.lmp"), "")
        win.Show()
        Return win
    End Function

    Private Shared Function Ctl(Of T As Control)(ByVal win As MainWindow, ByVal name As String) As T
        ' Searches the image tab and all its children for the control name and takes the first
        ' match, so a missing name throws on the index and a wrong type throws on the cast.
        Return CType(win.m_UcElement.TabImage.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Types text into a box and presses a key in it.</summary>
    Private Shared Sub Press(ByVal box As TextBox, ByVal text As String, ByVal key As Keys)
        ' Passing Nothing keeps the box's current text, so a key can be pressed on what an earlier
        ' call typed.
        If text IsNot Nothing Then box.Text = text
        ' OnKeyUp is protected on Control, so it is called through reflection to run the box's
        ' key-up handling as if the key had been released in it.
        GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {New KeyEventArgs(key)})
    End Sub

    <Fact>
    Public Sub PictureFromDiskLibraryAndMask()
        Using win As MainWindow = Open(False)
            Dim img As OBJImg = win.m_element
            Dim folder As String = win.m_kernel.ProjectFolder
            Dim pic As String = Picture(folder, "pic.png", 400, 200)
            ' Each button below that asks for a file takes ClassOpenFile.Answer as the chosen
            ' path.
            ClassOpenFile.Answer = pic
            Ctl(Of Button)(win, "butFNSelUp").PerformClick()
            Assert.Equal(pic, img.m_filename)
            Assert.Equal(pic, Ctl(Of TextBox)(win, "txtFilename").Text)
            ' The element keeps the picture's aspect at a width of 240: a 400 x 200 picture gives
            ' 240 x 120, and the position tab gets the ratio 400 / 200 = 2.0.
            Assert.Equal({240, 120}, {win.m_objwrp.w, win.m_objwrp.h})
            Assert.Equal(2.0, CType(win.m_UcElement.TabPosition.Controls(0), LMTabPosition).m_propWsurH)
            ' Choosing the same picture again and then an empty answer must add no undo step, so
            ' the count stays at the first choice's 1.
            For Each again As String In {pic, ""}
                ClassOpenFile.Answer = again
                Ctl(Of Button)(win, "butFNSelUp").PerformClick()
            Next
            Assert.Equal(1, win.m_kernel.UndoCount)

            Dim two As String = Picture(folder, "two.png", 100, 100)
            ClassOpenFile.Answer = two
            Ctl(Of Button)(win, "btnSelFromLib").PerformClick()
            Assert.Equal(two, img.m_filename)
            Assert.False(Ctl(Of Panel)(win, "panMaskColors").Visible)

            ' Choosing a mask moves the picture into m_srcfilename, empties m_filename and gives
            ' the mask GlobalColor1. The library pick and the mask each add a step, so the count
            ' goes from 1 to 3.
            ClassOpenFile.Answer = Picture(folder, "masks/m.png", 10, 10)
            Ctl(Of Button)(win, "butMask").PerformClick()
            Assert.Equal({"", two}, {img.m_filename, img.m_srcfilename})
            Assert.Equal("GlobalColor1", img.m_masks(0).maskcolor.name)
            Assert.True(img.m_bmp.Active())
            Assert.True(Ctl(Of Panel)(win, "panMaskColors").Visible)
            Assert.Equal(3, win.m_kernel.UndoCount)

            ' Selecting in the colour combo's inner ComboBox recolours the mask, so the pixel at
            ' (5, 5) of the built bitmap must equal the palette colour.
            Ctl(Of UCLibColorCombo)(win, "UcLibColorCombo1").Controls.OfType(Of ComboBox)().First().SelectedItem = "GlobalColor3"
            Assert.Equal("GlobalColor3", img.m_masks(0).maskcolor.name)
            Assert.Equal(CLMKernel.Palette("GlobalColor3").ToArgb(), img.m_bmp.GetCopyBitmap().GetPixel(5, 5).ToArgb())
            win.ExportPage()
            ' The first src='...' value in the exported index.html names the exported picture
            ' relative to WebPath. Its centre pixel must also carry the mask colour.
            Dim src As String = IO.File.ReadAllText(IO.Path.Combine(win.m_kernel.WebPath, "index.html")).Split({"src='"}, StringSplitOptions.None)(1).Split("'"c)(0)
            Using exported As New Bitmap(IO.Path.Combine(win.m_kernel.WebPath, src))
                Assert.Equal(CLMKernel.Palette("GlobalColor3").ToArgb(), exported.GetPixel(exported.Width \ 2, exported.Height \ 2).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ControlsChangeTheElementInClassicMode()
        Using win As MainWindow = Open(False)
            Dim img As OBJImg = win.m_element
            Assert.False(Ctl(Of Panel)(win, "PanelOutputSize").Visible)
            ' The border style index is stored as given. Index 0 then disables the border panel.
            Ctl(Of ComboBox)(win, "ComboBorderLineStyle").SelectedIndex = 3
            Assert.Equal(3, img.m_border_style)
            Assert.True(Ctl(Of Panel)(win, "PanelBorder").Enabled)
            Ctl(Of ComboBox)(win, "ComboBorderLineStyle").SelectedIndex = 0
            Assert.False(Ctl(Of Panel)(win, "PanelBorder").Enabled)
            Ctl(Of UCLibColorCombo)(win, "UcLibColorBorder").Controls.OfType(Of ComboBox)().First().SelectedItem = "GlobalColor2"
            Assert.Equal("GlobalColor2", img.m_border_color)
            Ctl(Of CheckBox)(win, "CheckShadow").Checked = True
            Ctl(Of CheckBox)(win, "CheckBorderRadius").Checked = True
            Ctl(Of CheckBox)(win, "chkCanBeParent").Checked = True
            Assert.True(img.m_shadow_check And img.m_border_radius_check And win.m_objwrp.IsCanBeParent)
            Ctl(Of CheckBox)(win, "chkExpandOnClick").Checked = True
            Assert.True(img.m_expandonclick And Ctl(Of Panel)(win, "panelExpandOnClick").Enabled)
            ' Turning on expand-on-click adds the element's PopUp call to the kernel script.
            Assert.Contains("Img1.PopUp();", win.m_kernel.LMScript)
            Ctl(Of CheckBox)(win, "chkKeepAspect").Checked = False
            Assert.Equal(0, img.m_keepratio)
            Assert.False(CType(win.m_UcElement.TabPosition.Controls(0), LMTabPosition).m_proportionnal)
            Ctl(Of ComboBox)(win, "ComboBoxOutputSize").SelectedIndex = 3
            Assert.Equal(OBJImg.IMAGE_OUTPUT_SIZE.LOW_QUALITY, img.m_imgOutputSize)
            ' Each of the nine control changes above adds one undo step.
            Assert.Equal(9, win.m_kernel.UndoCount)
        End Using
    End Sub

    <Fact>
    Public Sub KeepAspectPicksTheSizingInMobileMode()
        ' In mobile mode the output-size panel shows and the classic border panel hides. Keep
        ' aspect switches between STRETCH and MAXWIDTH sizing and leaves m_keepratio at 0.
        Using win As MainWindow = Open(True)
            Dim img As OBJImg = win.m_element
            Assert.True(Ctl(Of Panel)(win, "PanelOutputSize").Visible)
            Assert.False(Ctl(Of Panel)(win, "panBorderParamsWC").Visible)
            Ctl(Of CheckBox)(win, "chkKeepAspect").Checked = False
            Assert.Equal(OBJImg.IMAGE_SIZING.STRETCH, img.m_imageSizing)
            Ctl(Of CheckBox)(win, "chkKeepAspect").Checked = True
            Assert.Equal(OBJImg.IMAGE_SIZING.MAXWIDTH, img.m_imageSizing)
            Assert.Equal(0, img.m_keepratio)
        End Using
    End Sub

    <Fact>
    Public Sub NumberBoxesEnterEscapeAndBadText()
        Using win As MainWindow = Open(False)
            Dim img As OBJImg = win.m_element
            Dim width As TextBox = Ctl(Of TextBox)(win, "TextExpWidth")
            Dim height As TextBox = Ctl(Of TextBox)(win, "TextExpHeight")
            ' With a 200 x 100 element and keep aspect on, a width of 301 gives a height of 301 *
            ' 100 / 200 = 150.5, shown as 150. A height of 90 gives a width of 180.
            win.m_objwrp.w = 200 : win.m_objwrp.h = 100
            Press(width, "301", Keys.Enter)
            Assert.Equal({301, 150}, {img.m_PopupW, img.m_PopupH})
            Assert.Equal("150", height.Text)
            ' Entering the same width again adds no undo step. Text that is not a number leaves
            ' the value unchanged, and Escape puts the last accepted value back in the box.
            Press(width, "301", Keys.Enter)
            Assert.Equal(1, win.m_kernel.UndoCount)
            Press(width, "abc", Keys.Enter)
            Assert.Equal(301, img.m_PopupW)
            Press(width, Nothing, Keys.Escape)
            Assert.Equal("301", width.Text)
            Press(height, "90", Keys.Enter)
            Assert.Equal({180, 90}, {img.m_PopupW, img.m_PopupH})
            Ctl(Of CheckBox)(win, "chkKeepAspect").Checked = False
            ' With keep aspect off, a new height leaves the width at 180.
            Press(height, "70", Keys.Enter)
            Assert.Equal({180, 70}, {img.m_PopupW, img.m_PopupH})
            Dim thickness As TextBox = Ctl(Of TextBox)(win, "TextBorderThickness")
            Press(thickness, "7", Keys.Enter)
            ' Escape after typing "x" restores the box to the committed 7 and leaves the element
            ' unchanged.
            Press(thickness, "x", Keys.Escape)
            Assert.Equal(7, img.m_border_thickness)
            Assert.Equal("7", thickness.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HostTabsShowWhatTheElementGives()
        Using win As MainWindow = Open(False)
            ' The first control of each host tab shows what the element gives: its name and type,
            ' its OnClick action, its roll-over name, and a text box for the link.
            Assert.Contains("Img1 Img", win.m_UcElement.TabOptions.Controls(0).Text)
            Assert.Contains("OnClick: When the element is clicked", win.m_UcElement.TabActions.Controls(0).Text)
            Assert.StartsWith("Img1 ", win.m_UcElement.TabRollOver.Controls(0).Text)
            Assert.IsType(Of TextBox)(win.m_UcElement.TabLink.Controls(0))
            Dim position As LMTabPosition = win.m_UcElement.TabPosition.Controls(0)
            Assert.True(position.m_proportionnal)
            ' The element's default size is 240 x 180, so the position tab starts proportional
            ' with the ratio 240 / 180.
            Assert.Equal(240 / 180, position.m_propWsurH)
        End Using
    End Sub
End Class
