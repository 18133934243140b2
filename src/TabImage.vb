' Edits a picture element's settings in a property tab: its file or web address, aspect ratio,
' border, shadow, click-to-expand popup, mask colours, whether it can be a parent and, on mobile
' pages, its output size. The two-argument constructor binds the control to one OBJImg and its
' CLMObject wrapper and fetches the kernel. Init or Reset then fills the controls and sets
' m_blnInitDone, which the handlers that check it need before they write back. A typical edit
' pushes an undo step through the kernel, writes the new value into the OBJImg or wrapper,
' regenerates the bitmap where colours or masks changed, and asks the kernel to reflect the
' property or size change. Mobile pages keep the aspect ratio through m_imageSizing, classic pages
' through m_keepratio and a best-fit resize.
Imports LMHypKernelWrp10
Imports LMWebCreatorKernelRes10
Imports LMUtilRes10

Public Class TabImage
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Wrapper of the edited element; its position, size, name for kernel notifications and
    ''' floating flag are read and written here.
    ''' </summary>
    Public m_objwrp As CLMObject
    ''' <summary>
    ''' Picture model that the handlers read and write; Reset replaces it together with m_objwrp.
    ''' </summary>
    Public m_img As OBJImg
    ''' <summary>
    ''' Set by the two-argument constructor through GetKernel; Reset keeps the same kernel.
    ''' </summary>
    Public m_kernel As CLMKernel
    ''' <summary>
    ''' False until Init ends; handlers that test it ignore events raised while the controls are
    ''' being filled.
    ''' </summary>
    Dim m_blnInitDone As Boolean
    Public lang As String
    Public slang As String
    Dim OpenFile As ClassOpenFile
    ''' <summary>
    ''' False from a BeginPaletteChanged to its EndPaletteChanged, so that colour changes during a
    ''' palette change do not call ReGenerate.
    ''' </summary>
    Private CanRegenerate As Boolean = True

    ''' <summary>
    ''' These three buttons are wired by AddHandler because their handlers carry no Handles clause;
    ''' the other handlers attach through Handles.
    ''' </summary>
    Public Sub New()
      InitializeComponent()
      AddHandler btnSelFromLib.Click, AddressOf btnSelFromLib_Click
      AddHandler butMask.Click, AddressOf butMask_Click
      AddHandler butUrl.Click, AddressOf butUrl_Click
    End Sub

    Public Sub New(ByVal objmanage As OBJImg, ByVal obj As CLMObject)
      Me.New()
      m_img = objmanage
      m_objwrp = obj
      ' The kernel comes back through GetKernel's argument and serves undo, redraw and path
      ' resolution for the handlers.
      m_objwrp.GetKernel(m_kernel)
    End Sub

    ''' <summary>
    ''' Filling runs while the flag is still false, so handlers start writing back only after the
    ''' last line.
    ''' </summary>
    Public Sub Init()
      FillImageTab()
      UpdateMaskColors()
      m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' Shows the element's values. The ready flag is held off meanwhile, so no handler takes the
    ''' filling for a change.
    ''' </summary>
    Public Sub FillImageTab()
      ' The flag's prior value is saved and restored at the end, so a call inside Init leaves it
      ' false and a later refill returns it to true.
      Dim ready As Boolean = m_blnInitDone
      Dim mobile As Boolean = m_kernel.isjQueryMobileVersion()
      m_blnInitDone = False
      txtFilename.Text = m_img.Filename
      If mobile Then
        ' On mobile pages any sizing mode except STRETCH counts as keeping the aspect; on classic
        ' pages only m_keepratio equal to 1 does.
        chkKeepAspect.Checked = (m_img.m_imageSizing <> OBJImg.IMAGE_SIZING.STRETCH)
      Else
        chkKeepAspect.Checked = (m_img.m_keepratio = 1)
      End If
      ComboBorderLineStyle.SelectedIndex = m_img.m_border_style
      PanelBorder.Enabled = (m_img.m_border_style <> 0)
      TextBorderThickness.Text = m_img.m_border_thickness
      UcLibColorBorder.Couleur = m_img.m_border_color
      CheckBorderRadius.Checked = m_img.m_border_radius_check
      CheckShadow.Checked = m_img.m_shadow_check
      chkExpandOnClick.Checked = m_img.m_expandonclick
      panelExpandOnClick.Enabled = m_img.m_expandonclick
      TextExpWidth.Text = m_img.m_PopupW
      TextExpHeight.Text = m_img.m_PopupH
      chkCanBeParent.Checked = m_objwrp.IsCanBeParent
      ComboBoxOutputSize.SelectedIndex = m_img.m_imgOutputSize
      ' The popup exists only on classic pages, the output sizes only on mobile ones.
      panBorderParamsWC.Visible = Not mobile
      PanelOutputSize.Visible = mobile
      m_blnInitDone = ready
    End Sub

    Private Sub UpdatePreview()
      ' Only notifies the kernel by element name; the bitmap is not regenerated here.
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    ''' <summary>
    ''' Rebinds the tab to another element without rebuilding the control; clearing the flag first
    ''' keeps Init's filling from writing back.
    ''' </summary>
    Public Sub Reset(ByVal objmanage As OBJImg, ByVal obj As CLMObject)
      m_blnInitDone = False
      m_img = objmanage
      m_objwrp = obj
      Init()
    End Sub

    Private Sub UpdateSizeTabGeneral()
      '*** Update size looking at the image content ****
      Dim w As Integer
      Dim h As Integer
      Dim w2 As Integer
      Dim h2 As Integer
      Dim Rect As Rectangle

      ' Starts from the image's default size, passes it with x and y to the kernel's
      ' GetDefaultPosition, writes the four values onto the element, then adopts the bitmap's
      ' best-fit rectangle only if its width or height differs.
      m_img.GetDefaultWH(w, h)
      Dim x, y As Integer

      m_kernel.GetDefaultPosition(x, y, w, h)
      m_objwrp.x = x
      m_objwrp.y = y
      m_objwrp.w = w
      m_objwrp.h = h
      w2 = m_objwrp.w
      h2 = m_objwrp.h

      '*** Fit the rect
      m_img.GetBmpBestFitRect(w2, h2, Rect)
      '*** Test if the rect is changing ***
      If Not (w2 = Rect.Width) Or Not (h2 = Rect.Height) Then
        m_objwrp.w = Rect.Width
        m_objwrp.h = Rect.Height
      End If
      ' The size change is reflected even when the best-fit rectangle matched.
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Function GetTabPage() As TabPage
      Dim frm As Object
      ' frm is typed Object, so m_UcElement and TabPosition are resolved at run time on the first
      ' open form.
      frm = Application.OpenForms(0) 'Windows principale...
      GetTabPage = frm.m_UcElement.TabPosition
    End Function

    Public Sub butFNSelUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butFNSelUp.Click
      ' An empty result from the picker means cancel, which SetImageFile ignores.
      SetImageFile(OpenFile.GetImageFile(Me, txtFilename.Text, True))
    End Sub

    ''' <summary>
    ''' Picks the picture from the host's picture library instead of the disk.
    ''' </summary>
    Private Sub btnSelFromLib_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      SetImageFile(OpenFile.GetImageFile(Me, txtFilename.Text, False))
    End Sub

    Private Sub butUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      ' InputBox returns an empty string when cancelled, which SetImageFile treats as no change.
      SetImageFile(InputBox("Web address of the picture:", "URL", txtFilename.Text))
    End Sub

    ''' <summary>
    ''' Adds a mask from the project's masks folder. The picture shown so far becomes the source
    ''' that the masks are painted over, as ReGenerate draws them when there is no file.
    ''' </summary>
    Private Sub butMask_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      ' The picker opens in the project's masks folder, made absolute by the kernel.
      Dim maskfile As String = OpenFile.GetImageFile(Me, m_kernel.FileToAbsolutePath("./masks/"), True)
      If maskfile = "" Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      Dim c As New CMask
      c.filename = maskfile
      ' Each new mask gets a colour name numbered from the mask count: with one mask already
      ' present, the new one is GlobalColor2.
      c.maskcolor.name = "GlobalColor" & (m_img.m_masks.Count + 1)
      ' Only the first mask moves the current file into m_srcfilename and clears m_filename; later
      ' masks keep that source.
      If m_img.m_masks.Count = 0 Then
        m_img.m_srcfilename = m_img.m_filename
        m_img.m_filename = ""
      End If
      ' Concat then ToArray builds a new array with the mask appended last.
      m_img.m_masks = m_img.m_masks.Concat({c}).ToArray()
      ' Regenerating before the refill lets the filename field and mask pickers show the result.
      m_img.ReGenerate()
      FillImageTab()
      UpdateMaskColors()
      UpdatePreview()
    End Sub

    Private Sub SetImageFile(ByVal filename As String)
      Dim rtmp As Rectangle

      ' Cancelling or picking the name already shown changes nothing and pushes no undo step.
      Select Case filename
        Case "" 'Annulation
          Exit Sub
        Case txtFilename.Text 'Cas ou un même nom a été sélectionné...
          Exit Sub
        Case Else
          m_kernel.PushUndoModifyObject(m_objwrp, False)
          txtFilename.Text = filename
          m_img.Filename = txtFilename.Text

          '*** Fit the rect
          If m_img.m_keepratio = 1 And Not m_kernel.isjQueryMobileVersion() Then
            m_img.GetBmpBestFitRect(m_objwrp.w, m_objwrp.h, rtmp)
            m_objwrp.w = rtmp.Width
            m_objwrp.h = rtmp.Height
            m_kernel.ReflectSizeChange(m_objwrp.objectname)
          End If

          'Update dimension du rectangle  de proportion de l'image
          Dim tabctrl As TabControl = Me.Parent.Parent
          Dim tabPg As TabPage = GetTabPage()
          ' The position tab's first control is taken as its LMTabPosition, and its m_propWsurH
          ' takes the new picture's GetProp value.
          Dim myTab As LMTabPosition = tabPg.Controls(0)
          myTab.m_propWsurH = m_img.GetProp()

          'Pour gérer aperçu nouvelle couleur de masque
          FillImageTab()
          UpdateMaskColors()
          UpdatePreview()
      End Select
    End Sub

    Private Sub chkKeepAspect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepAspect.CheckedChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      Dim rtmp As Rectangle
      ' Mobile pages map the box to MAXWIDTH or STRETCH; classic pages set m_keepratio and may
      ' resize.
      If m_kernel.isjQueryMobileVersion() Then
        If chkKeepAspect.Checked Then
          m_img.m_imageSizing = OBJImg.IMAGE_SIZING.MAXWIDTH
        Else
          m_img.m_imageSizing = OBJImg.IMAGE_SIZING.STRETCH
        End If
      Else
        ' Checked True converts to -1 in VB, so negating it gives 1 when checked and 0 when not.
        m_img.m_keepratio = -chkKeepAspect.Checked  'Force le rapport à m_kernel palce
        If m_img.m_keepratio = 1 Then
          '*** Fit the rect

          Dim w As Integer = m_objwrp.w
          Dim h As Integer = m_objwrp.h
          ' Fits the current size to the bitmap; only a changed width or height is written back.
          m_img.GetBmpBestFitRect(w, h, rtmp)
          '*** Test if the rect is changing ***
          If Not (w = rtmp.Width) Or Not (h = rtmp.Height) Then
            m_objwrp.w = rtmp.Width
            m_objwrp.h = rtmp.Height
          End If
        End If

        'Update dimension du rectangle  de proportion de l'image
        Dim tabctrl As TabControl = Me.Parent.Parent
        Dim tabPg As TabPage = GetTabPage()
        Dim myTab As LMTabPosition = tabPg.Controls(0)
        ' The position tab learns both whether to keep proportions and which ratio to keep.
        myTab.m_proportionnal = chkKeepAspect.Checked
        myTab.m_propWsurH = m_img.GetProp()
      End If

      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
      ' Floating boxes are re-placed only when this element floats, since its size may have
      ' changed.
      If m_objwrp.floating <> 0 Then m_kernel.PlaceFloatingBoxs()
    End Sub

#Region "COMPATIBLE AVEC FILES 10"

    ''' <summary>
    ''' Only two mask pickers exist, so masks past the second get none; one mask shows the first
    ''' picker and hides the second, and no mask hides the whole panel.
    ''' </summary>
    Private Sub UpdateMaskColors()
      Dim i As Integer
      Dim count As Integer = m_img.m_masks.Count
      Dim col As String
      ' Pickers are hidden first; the loop then shows one per existing mask.
      If count = 0 Then Me.UcLibColorCombo1.Visible = False
      If count < 2 Then Me.UcLibColorCombo2.Visible = False
      If count = 0 Then
        panMaskColors.Visible = False
      Else
        panMaskColors.Visible = True
      End If

      For i = 0 To count - 1
        col = m_img.m_masks(i).maskcolor.name
        Select Case i
          Case 0
            Me.UcLibColorCombo1.Couleur = col
            Me.UcLibColorCombo1.Visible = True
          Case 1
            Me.UcLibColorCombo2.Couleur = col
            Me.UcLibColorCombo2.Visible = True
        End Select
      Next
    End Sub

    Private Sub UcLibColorCombo1_SettingChanged() Handles UcLibColorCombo1.SettingChanged
      If Not m_blnInitDone Then Exit Sub
      Dim cols(), fichiers() As String
      Dim i As Integer
      Dim count As Integer
      m_kernel.PushUndoModifyObject(m_objwrp, False)

      ' With no masks there is nothing to recolour.
      count = m_img.m_masks.Count
      If count = 0 Then Exit Sub
      ' Copies each mask's file and colour name, replaces the first colour, then rebuilds the
      ' array with new CMask objects holding those pairs in the same order.
      ReDim fichiers(count - 1)
      ReDim cols(count - 1)
      For i = 0 To count - 1
        fichiers(i) = m_img.m_masks(i).filename
        cols(i) = m_img.m_masks(i).maskcolor.name
      Next
      cols(0) = UcLibColorCombo1.Couleur 'Change ici la couleur 1
      m_img.m_masks = New CMask(count - 1) {}
      For i = 0 To count - 1
        Dim c As New CMask
        c.filename = fichiers(i)
        c.maskcolor.name = cols(i)
        m_img.m_masks(i) = c
      Next
      UpdateMaskColors()
      ' During a palette change, regeneration waits for EndPaletteChanged.
      If CanRegenerate Then m_img.ReGenerate()
      UpdatePreview()
    End Sub

    Private Sub UcLibColorCombo2_SettingChanged() Handles UcLibColorCombo2.SettingChanged
      If Not m_blnInitDone Then Exit Sub
      Dim cols(), fichiers() As String
      Dim i As Integer
      Dim count As Integer
      m_kernel.PushUndoModifyObject(m_objwrp, False)

      count = m_img.m_masks.Count
      ' The second picker needs at least two masks.
      If count < 2 Then Exit Sub
      ReDim fichiers(count - 1)
      ReDim cols(count - 1)
      For i = 0 To count - 1
        fichiers(i) = m_img.m_masks(i).filename
        cols(i) = m_img.m_masks(i).maskcolor.name
      Next
      ' Only index 1 changes; the other masks keep their colours.
      cols(1) = UcLibColorCombo2.Couleur 'Change ici la couleur 2
      m_img.m_masks = New CMask(count - 1) {}
      For i = 0 To count - 1
        Dim c As New CMask
        c.filename = fichiers(i)
        c.maskcolor.name = cols(i)
        m_img.m_masks(i) = c
      Next
      UpdateMaskColors()
      If CanRegenerate Then m_img.ReGenerate()
      UpdatePreview()
    End Sub

    Private Sub UcLibColorBorder_SettingChanged() Handles UcLibColorBorder.SettingChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      ' Border colour regenerates the bitmap, while border style and thickness only notify the
      ' kernel.
      m_img.m_border_color = UcLibColorBorder.Couleur
      If CanRegenerate Then m_img.ReGenerate()
      UpdatePreview()
    End Sub

    Private Sub UcLibColorCombo1_BeginPaletteChanged() Handles UcLibColorCombo1.BeginPaletteChanged
      ' Blocks regeneration until the matching end event and refreshes the other mask picker's
      ' colours.
      CanRegenerate = False
      UcLibColorCombo2.RefreshColors()
    End Sub

    Private Sub UcLibColorCombo2_BeginPaletteChanged() Handles UcLibColorCombo2.BeginPaletteChanged
      CanRegenerate = False
      UcLibColorCombo1.RefreshColors()
    End Sub

    Private Sub UcLibColorBorder_BeginPaletteChanged() Handles UcLibColorBorder.BeginPaletteChanged
      CanRegenerate = False
      ' The border picker refreshes its own colours.
      UcLibColorBorder.RefreshColors()
    End Sub

    Private Sub UcLibColorCombo1_EndPaletteChanged() Handles UcLibColorCombo1.EndPaletteChanged
      CanRegenerate = True
      ' One regeneration covers all colour changes made during the palette change.
      m_img.ReGenerate()
    End Sub

    Private Sub UcLibColorCombo2_EndPaletteChanged() Handles UcLibColorCombo2.EndPaletteChanged
      CanRegenerate = True
      m_img.ReGenerate()
    End Sub

    Private Sub UcLibColorBorder_EndPaletteChanged() Handles UcLibColorBorder.EndPaletteChanged
      CanRegenerate = True
      m_img.ReGenerate()
    End Sub

#End Region

#Region "InitFiles9"

    Private Sub CheckBorderRadius_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBorderRadius.CheckedChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      m_img.m_border_radius_check = CheckBorderRadius.Checked
      UpdatePreview()
    End Sub

    Private Sub CheckShadow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckShadow.CheckedChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      m_img.m_shadow_check = CheckShadow.Checked
      UpdatePreview()
    End Sub

    ''' <summary>
    ''' Enter commits through the LostFocus handler; Escape restores the stored width and puts the
    ''' caret at the end.
    ''' </summary>
    Private Sub TextExpWidth_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextExpWidth.KeyUp
      If e.KeyCode = Keys.Enter Then
        TextExpWidth_LostFocus(Nothing, Nothing)
      End If
      If e.KeyCode = Keys.Escape Then
        TextExpWidth.Text = CType(m_img.m_PopupW, String)
        TextExpWidth.SelectionStart = TextExpWidth.Text.Length
      End If
    End Sub

    Private Sub TextExpWidth_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextExpWidth.LostFocus
      Dim w As Integer
      Try
        ' Text that does not convert to Integer throws, and the empty Catch leaves the stored
        ' width unchanged; an unchanged value returns before any undo step.
        If (m_img.m_PopupW = CType(TextExpWidth.Text, Integer)) Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)

        m_img.m_PopupW = CType(TextExpWidth.Text, Integer)
        If chkKeepAspect.Checked Then
          w = CType(TextExpWidth.Text, Integer)
          ' Height follows the element's ratio: 400 typed on a 200 by 150 element gives Int(400 /
          ' 200 * 150) = 300.
          TextExpHeight.Text = Int(w / m_objwrp.w * m_objwrp.h)
          m_img.m_PopupH = CType(TextExpHeight.Text, Integer)
        End If
      Catch
      End Try
    End Sub

    Private Sub TextExpHeight_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextExpHeight.KeyUp
      If e.KeyCode = Keys.Enter Then
        TextExpHeight_LostFocus(Nothing, Nothing)
      End If
      If e.KeyCode = Keys.Escape Then
        TextExpHeight.Text = CType(m_img.m_PopupH, String)
        TextExpHeight.SelectionStart = TextExpHeight.Text.Length
      End If
    End Sub

    Private Sub TextExpHeight_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextExpHeight.LostFocus
      Dim h As Integer
      Try
        ' Same guard as the width: non-numeric or unchanged text leaves the model and undo stack
        ' alone.
        If (m_img.m_PopupH = CType(TextExpHeight.Text, Integer)) Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_img.m_PopupH = CType(TextExpHeight.Text, Integer)
        If chkKeepAspect.Checked Then
          h = CType(TextExpHeight.Text, Integer)
          ' Width follows the element's ratio: 300 typed on a 200 by 150 element gives Int(300 /
          ' 150 * 200) = 400.
          TextExpWidth.Text = Int(h / m_objwrp.h * m_objwrp.w)
          m_img.m_PopupW = CType(TextExpWidth.Text, Integer)
        End If
      Catch
      End Try

    End Sub

    Private Sub chkExpandOnClick_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExpandOnClick.CheckedChanged
      If Not m_blnInitDone Then Exit Sub
      ' The panel follows the box at once; ExpandPopupSyncroJavascript is then called before the
      ' size is reflected.
      panelExpandOnClick.Enabled = chkExpandOnClick.Checked
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      m_img.m_expandonclick = chkExpandOnClick.Checked
      m_img.ExpandPopupSyncroJavascript()
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Sub ComboBorderStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBorderLineStyle.SelectedIndexChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      ' The list index is stored as the style number, so list order must match the style values.
      m_img.m_border_style = ComboBorderLineStyle.SelectedIndex
      If m_img.m_border_style = 0 Then '1er élement de la liste = pas d'épaisseur
        PanelBorder.Enabled = False
      Else
        PanelBorder.Enabled = True
      End If
      UpdatePreview()
    End Sub

    Private Sub TextBorderThickness_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBorderThickness.KeyUp
      If e.KeyCode = Keys.Enter Then
        TextBorderThickness_LostFocus(Nothing, Nothing)
      End If
      If e.KeyCode = Keys.Escape Then
        TextBorderThickness.Text = CType(m_img.m_border_thickness, String)
        TextBorderThickness.SelectionStart = TextBorderThickness.Text.Length
      End If
    End Sub

    Private Sub TextBorderThickness_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBorderThickness.LostFocus
      Try
        ' Same pattern as the popup fields: unchanged or non-numeric text leaves the model and
        ' undo stack untouched.
        If (m_img.m_border_thickness = CType(TextBorderThickness.Text, Integer)) Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_img.m_border_thickness = CType(TextBorderThickness.Text, Integer)
        UpdatePreview()
      Catch
      End Try
    End Sub

#End Region

#Region "Bouton For Responsive Page"
    ''' <summary>
    ''' Each of these sets one IMAGE_SIZING mode and asks the kernel to redraw both properties and
    ''' size.
    ''' </summary>
    Private Sub radNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      m_img.m_imageSizing = OBJImg.IMAGE_SIZING.NONE
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Sub radBestfit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      m_img.m_imageSizing = OBJImg.IMAGE_SIZING.BESTFIT
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Sub radStretch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      m_img.m_imageSizing = OBJImg.IMAGE_SIZING.STRETCH
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Sub radZoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      m_img.m_imageSizing = OBJImg.IMAGE_SIZING.ZOOM
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub

    Private Sub radMaxWidth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      m_img.m_imageSizing = OBJImg.IMAGE_SIZING.MAXWIDTH
      m_kernel.ReflectPropertyChange(m_objwrp.objectname)
      m_kernel.ReflectSizeChange(m_objwrp.objectname)
    End Sub
#End Region

    Private Sub chkCanBeParent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCanBeParent.CheckedChanged
      If Not m_blnInitDone Then Exit Sub
      ' The model changes only while the element has no children; with any, the click leaves
      ' IsCanBeParent as it was.
      If (m_img.m_objectwrp.ChildCount <> 0) Then
        'Never change IsCanBeParent for Box with at least one Child...
      Else
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_img.m_objectwrp.IsCanBeParent = chkCanBeParent.Checked
        UpdatePreview()
      End If
    End Sub

    Private Sub ComboBoxOutputSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxOutputSize.SelectedIndexChanged
      If Not m_blnInitDone Then Exit Sub
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      ' The combo index is cast straight to IMAGE_OUTPUT_SIZE, so the list order must match the
      ' enum order; no preview update follows.
      m_img.m_imgOutputSize = CType(ComboBoxOutputSize.SelectedIndex, LMImg.OBJImg.IMAGE_OUTPUT_SIZE)
    End Sub
End Class
